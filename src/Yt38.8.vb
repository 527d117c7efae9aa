' Scans the lines of `document` with regular expressions and writes reports to the console. It
' groups lines that share an "hls.js"-style match, counts "++;" lines under a key, and prints each
' line with chained assignments trimmed. Each method reads `document.Lines` separately, and no
' state is shared between them.
Imports System.Text.RegularExpressions

Partial Public Class Yt38

    Private Sub FindMatchingPairs()

        Dim pairs As New Dictionary(Of String, List(Of String))
        Dim pairPattern = New Regex("(hls.js)", RegexOptions.IgnoreCase)


        ' The pattern's dot matches any character, but the inner scan uses a literal `Contains` on
        ' the matched text.
        For Each line In document.Lines

            Dim lineMatches = pairPattern.Matches(line)

            For Each match In lineMatches
                Dim DeltTime = If(match.Groups(1).Success, match.Groups(1).Value, match.Groups(2).Value)

                ' Each new occurrence of the same key replaces its list, so only the last
                ' occurrence's partners are kept.
                pairs(CStr(DeltTime)) = New List(Of String)
                For Each line2 In document.Lines
                    If line2.Contains(CStr(DeltTime)) AndAlso Not CStr(line2).Equals(line) Then

                        ' Only the first match on a partner line is added, and lines whose text
                        ' equals the source line are skipped.
                        Dim OutVal = pairPattern.Match(line2).Groups(1).Value
                        If Not String.IsNullOrEmpty(OutVal) Then
                            pairs(CStr(DeltTime)).Add(TryCast(OutVal, String))
                        End If
                    End If
                Next
            Next
        Next


        Console.WriteLine("Matching Pairs: ")

        For Each KeyValue In pairs
            Console.WriteLine($"{KeyValue.Key}: {String.Join(";", KeyValue.Value)}")
        Next

    End Sub

    Private Function GetAverageCount() As Double

        Dim codeCounts = New Dictionary(Of String, Integer)
        Dim TempCode As String = ""
        Dim ThisPos = 0

        Dim codePattern = New Regex("\)", RegexOptions.IgnoreCase)
        For Each line In document.Lines

            Dim nMatch1 = codePattern.Match(line)
            Dim decmmVar = nMatch1.Success

            ' Only lines that contain ")" take part in the counting.
            If decmmVar Then

                If line.Contains(" ") OrElse line.Contains("<") Then

                    TempCode = If(nMatch1.Groups(1).Success, nMatch1.Groups(1).Value, nMatch1.Groups(2).Value)

                    If Not codeCounts.ContainsKey(TempCode) Then codeCounts(TempCode) = 0

                ElseIf line.Contains("++;") OrElse line.Contains("++;") Then

                    ' `ThisPos` counts "++;" lines minus "--;" lines; a count is added only while
                    ' it is above 1. For example, two "++;" lines give 1 and then 2, so only the
                    ' second adds to the current `TempCode`.
                    ThisPos += 1
                    If ThisPos > 1 Then codeCounts(CStr(TempCode)) += 1

                ElseIf line.Contains("--;") OrElse line.Contains("--;") Then

                    ThisPos -= 1

                End If

            End If


        Next

        ' If no keys were recorded, 0 is returned instead of averaging an empty set.
        Dim AverageReturnc = If(codeCounts.Values.Count > 0, codeCounts.Values.Average(), 0)

        Console.WriteLine($"Storing average of {AverageReturnc}")
        Return AverageReturnc


    End Function

    Private Sub ListAssignments()


        Dim assignO = New List(Of String)
        Dim assignPattern = New Regex("= [^\n\r]+?= [^\n\r]+?;", RegexOptions.IgnoreCase)
        For Each i In document.Lines
            Dim assignMatch = assignPattern.Match(i)
            If assignMatch.Success Then

                ' On lines with chained assignments, digits followed by a comma are removed, so "a
                ' = b = 1, 2;" becomes "a = b =  2;". " element.x" and "this..." runs are then cut
                ' up to the next delimiter. Other lines are kept unchanged.
                Dim nSubLine As String = Regex.Replace(i, "\d+,", "", RegexOptions.IgnoreCase)
                nSubLine = Regex.Replace(nSubLine, " element.\w+?(?=[;,=\-\+\/!' ])", "", RegexOptions.IgnoreCase)
                nSubLine = Regex.Replace(nSubLine, "this.+?(?=[;,=\-\+\/!' ])", "", RegexOptions.IgnoreCase)
                assignO.Add(nSubLine)

            Else
                assignO.Add(i)
            End If
        Next

        Console.WriteLine("assignO: ")
        For Each a In assignO
            Console.WriteLine(a)
        Next

    End Sub
End Class
