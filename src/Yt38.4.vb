' Computes text statistics over document.Lines and prints them to the console: lines repeated
' verbatim, the share of lines matching a pattern, line counts per heading, outline starts that
' never occur as bullets, and an averaged per-line score. Each routine reads document.Lines on its
' own and keeps only local tallies, so they share no state and can be called in any order. The
' percentage and average routines return or print zero for an empty document instead of dividing
' by zero.
Imports System.Text.RegularExpressions

Partial Public Class Yt38

#Region "Sentence Dictionary Operations"

    Private Sub ListRepeatedSentences()
        ' Maps each trimmed, non-blank line to the 1-based numbers of the lines holding it.
        ' Matching is exact and case-sensitive, so "Hi" on indexes 0 and 3 prints "'Hi' at lines:
        ' 1, 4".
        Dim sentenceMap As New Dictionary(Of String, List(Of Integer))

        For i As Integer = 0 To document.Lines.Count - 1
            Dim sentence As String = document.Lines(i).Trim()
            If Not String.IsNullOrEmpty(sentence) Then
                If Not sentenceMap.ContainsKey(sentence) Then
                    sentenceMap(sentence) = New List(Of Integer)
                End If
                sentenceMap(sentence).Add(i + 1)
            End If
        Next

        Console.WriteLine("Multiple occurrences:")
        For Each entry In sentenceMap
            If entry.Value.Count > 1 Then
                ' The placeholders are swapped: {1} is the line text and {0} is the joined list of
                ' line numbers.
                Console.WriteLine(String.Format("'{1}' at lines: {0}", String.Join(", ", entry.Value), entry.Key))
            End If
        Next
    End Sub

    Private Function GetMetaphorPercentage() As Double
        Dim p As Integer = 0
        For Each sentence In document.Lines
            If Regex.IsMatch(sentence, m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(4, 1171307485, Nothing, 14), RegexOptions.IgnoreCase) Then
                p += 1
            End If
        Next
        Dim percent As Double
        If document.Lines.Count > 0 Then
            ' VB's "/" always yields a Double, so 3 matches in 8 lines gives 37.5 rather than
            ' truncating to 0.
            percent = p / document.Lines.Count * 100
        Else
            percent = 0
        End If
        Console.WriteLine(String.Format("Percent of metaphorical sentences: {0:F2}%", percent))
        Return percent
    End Function

    Private Sub CountLinesPerHeading()
        Dim wordFreq As New Dictionary(Of String, Integer)
        Dim currentKey As String = m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 8, 432816633, 4)
        Dim wordPattern As String = m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(4, 1171307498, Nothing, 5)
        Dim wordRegex As New Regex(wordPattern, RegexOptions.IgnoreCase)

        For Each sentence In document.Lines
            ' A line matching wordRegex never adds to a count. It may switch the current key, and
            ' a first-kind marker also resets that key's count to 0. Every non-matching line adds
            ' one to the current key.
            Dim found As Match = wordRegex.Match(sentence)
            If found.Success Then
                If sentence.Contains(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(5, 1171307397, Nothing, 15)) Then
                    currentKey = found.Groups(1).Value
                    wordFreq(currentKey) = 0
                ElseIf sentence.Contains(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(4, 1171307453, Nothing, 12)) Then
                    currentKey = m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 10, 432816632, 5)
                End If
            Else
                ' Lines are skipped while currentKey is null or empty.
                If Not String.IsNullOrEmpty(currentKey) Then
                    wordFreq(currentKey) += 1
                End If
            End If
        Next

        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300134517, Nothing, 1))
        For Each entry In wordFreq
            Console.WriteLine($"{entry.Key}: {entry.Value}")
        Next
    End Sub

    Private Function FindUnbulletedStarts() As List(Of String)
        Dim sentenceStarts As New HashSet(Of String)
        Dim bulletPoints As New HashSet(Of String)
        Dim sectionOutlinePattern As String = m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300134559, Nothing, 1)
        Dim bulletPattern As String = m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(6, 1171307237, Nothing, 2)

        Dim sectionRegex As New Regex(sectionOutlinePattern, RegexOptions.IgnoreCase)
        Dim bulletRegex As New Regex(bulletPattern, RegexOptions.IgnoreCase)

        For Each sentence In document.Lines
            For Each found In sectionRegex.Matches(sentence)
                sentenceStarts.Add(found.Groups(1).Value)
            Next

            For Each found In bulletRegex.Matches(sentence)
                bulletPoints.Add(found.Groups(1).Value)
            Next
        Next

        ' Except keeps the captured outline starts that never appear among bullet captures
        ' anywhere in the document. Comparison uses the HashSet's default comparer, so it is
        ' case-sensitive even though the regexes ignore case.
        Dim unbulletedStarts = sentenceStarts.Except(bulletPoints).ToList()

        Console.WriteLine($"Sentence starts without bullet points: {unbulletedStarts.Count}")
        For Each start In unbulletedStarts
            Console.WriteLine($"- {start}")
        Next

        Return unbulletedStarts
    End Function

    Private Sub PrintGrammaticalScore()
        Dim grammaticalScore As Double = 0
        For Each sentence In document.Lines
            ' Length is capped at 80 and scaled to 0..1: a 40-character line scores 0.5, and a
            ' 120-character line scores 1.
            Dim wordCount = Math.Min(sentence.Length, 80) / 80
            Dim startsWithLetter = If(Regex.IsMatch(sentence, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 13, 432818307, 1), RegexOptions.IgnoreCase), 1, 0)
            ' A line without the matching ending still earns 0.5. The lowest possible per-line
            ' score is therefore (0 + 0 + 0.5) / 3, about 0.17.
            Dim endsWithPunctuation = If(Regex.IsMatch(sentence, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ci76Wcy.Pt0o5X3), 7, 833582337)), 1, 0.5)
            ' Each line adds the mean of its three parts. A 40-character line that starts with a
            ' match but lacks the ending adds (0.5 + 1 + 0.5) / 3, about 0.67.
            grammaticalScore += (wordCount + startsWithLetter + endsWithPunctuation) / 3
        Next
        Dim avgGrammaticalScore As Double
        If document.Lines.Count > 0 Then
            avgGrammaticalScore = grammaticalScore / document.Lines.Count
        Else
            avgGrammaticalScore = 0
        End If
        Console.WriteLine($"Average Grammatical Score: {avgGrammaticalScore:F2}")
    End Sub

    Private Function GetPatternPercentage() As Double
        Dim q As Integer = 0
        For Each sentence In document.Lines
            If Regex.IsMatch(sentence, m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(4, 1171307163, Nothing, 5), RegexOptions.IgnoreCase) Then
                q += 1
            End If
        Next
        Dim percent As Double
        If document.Lines.Count > 0 Then
            ' The explicit CDbl calls give the same result as the plain division in
            ' GetMetaphorPercentage.
            percent = CDbl(q) / CDbl(document.Lines.Count) * 100
        Else
            percent = 0
        End If
        ' The unrounded percentage goes into a format string built at runtime, and the same value
        ' is returned to the caller.
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yt38), 6, 833581518), percent))
        Return percent
    End Function

#End Region

End Class
