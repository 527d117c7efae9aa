' Reads document.Lines without changing it and prints reports to the console. Four of the five
' methods key on lines containing "Living in": one groups other lines by the text after that
' phrase, two compute averages from line counts, and one prints those lines with some words
' respaced. The fifth prints a random subset of all lines.
Imports System.Text.RegularExpressions

Partial Public Class Yt38


    Private Sub ListPeopleByLocation()
        Dim dict = New Dictionary(Of String, List(Of String))
        Dim livingInRegEx As Regex = New Regex("Living in (.*)", RegexOptions.IgnoreCase)

        For Each line In document.Lines
            Dim matches = livingInRegEx.Matches(line)

            For Each match In matches
                ' The key is the text captured after "Living in", which the inner loop then
                ' searches for in the other lines.
                Dim personName = If(match.Groups(1).Value, match.Groups(2).Value)

                ' Assigning replaces any list already stored, so a repeated key keeps only the
                ' locations found for its last occurrence.
                dict(personName) = New List(Of String)

                For Each otherLine In document.Lines
                    If otherLine.Contains(personName) AndAlso Not otherLine.Equals(line) Then
                        ' With key "Paris", a line "Living in Paris, France" adds "Paris, France";
                        ' a line containing the key but not the phrase gives an empty capture and
                        ' is skipped.
                        Dim location = livingInRegEx.Match(otherLine).Groups(1).Value

                        If Not String.IsNullOrEmpty(location) Then
                            dict(personName).Add(location)
                        End If
                    End If
                Next
            Next
        Next
        Console.WriteLine("Found {0} people:", dict.Count)

        For Each kvp In dict
            Console.WriteLine(String.Format("{0} - {1}",
                kvp.Key,
                String.Join(", ", kvp.Value)))
        Next
    End Sub
    Private Function CalculateFoodAverage() As Double
        Dim total = 0
        Dim totalWithFood = 0
        Dim numberOfPeopleWithFoods = 0

        ' The counter rises on each "Living in" line and falls on each "eats" line, both matched
        ' case-sensitively; total adds the counter after every line, so lines "Living in X", "eats
        ' a", "eats b" give 1, 0, -1, a total of 0 and an average of 0.
        For Each line In document.Lines
            If Regex.IsMatch(line, "Living in") Then
                totalWithFood += 1
                numberOfPeopleWithFoods += 1
            ElseIf Regex.IsMatch(line, "eats") Then
                totalWithFood -= 1
            End If

            total += totalWithFood
        Next

        Dim average As Double

        average = If(numberOfPeopleWithFoods > 0, CDbl(total) / numberOfPeopleWithFoods, 0)

        Console.WriteLine(String.Format("Average number of foods eaten by person: {0}", average))

        Return average
    End Function
    Private Sub PrintFilteredLines()
        Dim filteredLines = New List(Of String)
        Dim footToStrip = {"ox", "jones", "rambo", "wallace"}
        For Each line In document.Lines
            If Not Regex.IsMatch(line, "Living in") Then
                Continue For
            End If

            Dim strippedLine As String = line

            For Each food In footToStrip
                ' \W needs a character on each side, so "(ox)" becomes " ox ", but a word at the
                ' line's start or end, or in another case, is left unchanged.
                strippedLine = Regex.Replace(strippedLine, $"\W{food}\W", $" {food} ")
            Next
            filteredLines.Add(strippedLine)
        Next
        Console.WriteLine(String.Format("Filtered to {0}", filteredLines.Count))

        For Each line In filteredLines
            Console.WriteLine(String.Format("Filtered as {0}", line))
        Next
    End Sub
    Private Function CalculateAverageLineCount() As Double
        Dim total = 0

        Dim totalWithFood = 0

        For Each line In document.Lines
            If Regex.IsMatch(line, "Living in", RegexOptions.IgnoreCase) Then
                total += 1
            ElseIf Not String.IsNullOrWhiteSpace(line) Then
                totalWithFood += 1
            End If

        Next

        Dim average As Double

        ' With 2 "Living in" lines and 4 other non-blank lines this gives 0.5.
        average = If(totalWithFood > 0, CDbl(total) / totalWithFood, 0)

        Console.WriteLine(String.Format("Average line count: {0}", average))

        Return average
    End Function
    Private Sub PrintRandomSelection()
        Dim randomPeople = New HashSet(Of Integer)

        Dim r = New Random()
        Dim maxIndex = document.Lines.Count - 1

        Dim idx = 0
        Do While idx <= maxIndex
            ' Each line is kept with a probability of about 0.7, and the unseeded Random selects
            ' differently on each run.
            If r.NextDouble() > 0.3 Then
                ' Stores one-based positions, so line output subtracts 1 to index back into document.Lines.
                randomPeople.Add(idx + 1)
            End If
            idx += 1
        Loop
        Console.WriteLine(String.Format("Selected {0} out of {1}", randomPeople.Count, document.Lines.Count))
        For Each i In randomPeople
            Console.WriteLine(String.Format("Selected: {0} - {1}", i, document.Lines(i - 1)))
        Next
    End Sub
End Class
