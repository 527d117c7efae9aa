' Finds near-identical lines, lines containing the word "Typ", and codes of two letters followed
' by four digits in the shared document, printing each result to the console. Every method reads
' document.Lines directly and keeps nothing between calls, so they can run in any order. The
' description comparison scores each pair of lines with CalculateLevenshteinDistance.
Imports System.Text.RegularExpressions

Partial Public Class Yt38

    Private Sub CompareDescriptionsForDuplicates()
        Dim duplicateInfo As New List(Of Tuple(Of String, String))

        ' Each unordered pair is compared once because j starts after i, so the work grows with
        ' the square of the line count; blank lines are skipped by the check below.
        For i As Integer = 0 To document.Lines.Count - 1
            For j As Integer = i + 1 To document.Lines.Count - 1
                Dim description1 As String = document.Lines(i).Trim()
                Dim description2 As String = document.Lines(j).Trim()
                If Not String.IsNullOrEmpty(description1) AndAlso Not String.IsNullOrEmpty(description2) Then
                    Dim distance As Integer = CalculateLevenshteinDistance(description1, description2)
                    ' A pair counts when its score exceeds 80 percent of the longer length:
                    ' "abcde" against itself scores 5, which is above 4.0, while "abcde" against
                    ' "abcdf" scores 4 and is not counted.
                    Dim isDuplicate As Boolean = distance > Math.Max(description1.Length, description2.Length) * 0.8
                    If isDuplicate Then
                        duplicateInfo.Add(Tuple.Create(description1, description2))
                    End If
                End If
            Next
        Next

        Console.WriteLine(String.Format("Anzahl Duplikate: {0}", duplicateInfo.Count))
        For Each duplicate In duplicateInfo
            Console.WriteLine($"Beschreibung 1: {duplicate.Item1}, Beschreibung 2: {duplicate.Item2}")
        Next
    End Sub

    ''' <summary>
    ''' dp(i, j) holds the longest common subsequence length of the first i characters of a and the
    ''' first j of b. Row and column zero stay 0 from array initialization, so the result ranges
    ''' from 0 to the shorter length.
    ''' </summary>
    Private Function CalculateLevenshteinDistance(a As String, b As String) As Integer
        Dim lenA As Integer = a.Length
        Dim lenB As Integer = b.Length
        Dim dp As Integer(,) = New Integer(lenA, lenB) {}

        For i As Integer = 1 To lenA
            For j As Integer = 1 To lenB
                If a(i - 1) = b(j - 1) Then
                    dp(i, j) = dp(i - 1, j - 1) + 1
                Else
                    dp(i, j) = Math.Max(dp(i - 1, j), dp(i, j - 1))
                End If
            Next
        Next

        Return dp(lenA, lenB)
    End Function

    Private Function FindTypePatterns() As Double
        Dim matchingProducts As Integer = 0
        ' Word boundaries let a standalone "Typ" or "TYP" match, but not "Type" or "Typen".
        Dim pattern As New Regex("\bTyp\b", RegexOptions.IgnoreCase)
        For Each line In document.Lines
            If pattern.IsMatch(line) Then
                matchingProducts += 1
            End If
        Next

        ' An empty document yields 0 instead of dividing by zero; 3 matching lines out of 12 give
        ' 25.
        Dim percentage As Double = If(document.Lines.Count > 0, (CDbl(matchingProducts) / document.Lines.Count) * 100, 0)
        Console.WriteLine($"Prozentualer Anteil der Produktkategorien Ã…Â¸ Typen: {percentage}%")
        Return percentage
    End Function

    Private Sub SearchForDuplicateProductNumbers()
        Dim productNumberCount As New Dictionary(Of String, Integer)
        Dim pattern As New Regex("\b([A-Z]{2}\d{4})\b", RegexOptions.IgnoreCase)

        For Each line In document.Lines
            Dim matches = pattern.Matches(line)
            For Each match In matches
                Dim productNumber As Object = If(match.Groups(1).Value, match.Groups(2).Value)
                ' The count is reset on every match, so a code found on several lines keeps the
                ' count from its last occurrence.
                productNumberCount(CStr(productNumber)) = 0

                ' Zählen der Produktnummern
                For Each otherLine In document.Lines
                    ' Only other lines containing the code are counted; lines whose text equals
                    ' the current line, including the line itself, are excluded.
                    If otherLine.Contains(CStr(productNumber)) AndAlso Not otherLine.Equals(line) Then
                        productNumberCount(CStr(productNumber)) += 1
                    End If
                Next
            Next
        Next

        ' Anzeigen der Ergebnisse
        Console.WriteLine("Doppelte Produktnummern:")
        For Each entry In productNumberCount
            Console.WriteLine($"{entry.Key}: {entry.Value} Mal")
        Next
    End Sub


    Private Function ExtractProductNumbersFromNames() As List(Of String)
        Dim productNumbersList As New List(Of String)
        Dim productNumberPattern As New Regex("\b[A-Z]{2}\d{4}\b", RegexOptions.IgnoreCase) ' Annahme des Musters für Produktnummern
        Dim namePattern As New Regex(".*", RegexOptions.IgnoreCase)

        For Each line In document.Lines
            If productNumberPattern.IsMatch(line) AndAlso namePattern.IsMatch(line) Then
                ' The whole trimmed line is stored, not only the matched code.
                productNumbersList.Add(line.Trim()) ' Hier "Trim()" verwenden, um Leerzeichen zu entfernen
            End If
        Next

        Console.WriteLine($"Extracted {productNumbersList.Count} product numbers.")
        For Each productNumber In productNumbersList
            Console.WriteLine(String.Format("{0}", productNumber))
        Next
        Return productNumbersList
    End Function

End Class
