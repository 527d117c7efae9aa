' Three private methods scan the shared document's lines with case-insensitive regular expressions
' and use the first capture group of each match. One method counts captured words and returns
' their base-2 Shannon entropy. One rewrites each capture in place and stores the rewritten lines
' back into the document. One returns the words captured by one pattern but never by a second.
' ReplaceCaptures replaces document.Lines, so the other two see the rewritten text when they run
' after it, and the original text when they run before it.
Imports System.Text.RegularExpressions
Imports m8JYy64.q9JTs1y

Partial Public Class Yt38
    ''' <summary>
    ''' Shared state for all three methods: each reads Lines, and ReplaceCaptures also assigns it.
    ''' </summary>
    Dim document As m8JYy64.TextStatistics


    Private Function GetWordEntropy() As Double
        ' The dictionary uses the default case-sensitive key comparison, so the same word in
        ' different casing gets separate counts even though the regex ignores case.
        Dim counts As New Dictionary(Of String, Integer)
        Dim wordRegex As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.TermCounter), 1, 833584501), RegexOptions.IgnoreCase)

        For Each element As String In document.Lines
            Dim matches As MatchCollection = wordRegex.Matches(element)

            For Each match As Object In matches
                Dim word As Object = match.Groups(1).Value

                If (counts.ContainsKey(word)) Then
                    counts(word) += 1
                Else
                    counts(word) = 1
                End If
            Next
        Next

        ' The total is 0 when no line matches.
        Dim total As Integer = counts.Values.Sum()

        Dim entropy As Double = 0

        For Each count As Integer In counts.Values
            ' Each count is at least 1, so total is never zero inside this loop. With no matches
            ' the loop is skipped and the result is 0. Example: counts {2, 2} give q = 0.5 each,
            ' for an entropy of 1 bit.
            Dim q As Double = count / total
            ' The base-2 logarithm gives the result in bits; since q lies in (0, 1], every term
            ' adds a non-negative amount.
            entropy -= q * Math.Log(q, 2)
        Next

        Console.WriteLine(String.Format(e2M8WyJ.Sf06Ria(Nothing, 12, 432816548, 6), entropy))

        GetWordEntropy = entropy
    End Function




    Private Sub ReplaceCaptures()
        Dim replaced As New List(Of String)
        Dim pattern As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.n5X3EwM), 8, 833584508), RegexOptions.IgnoreCase)

        For Each element As String In document.Lines
            Dim matches As MatchCollection = pattern.Matches(element)

            ' Cast is needed because MatchCollection is non-generic, and Reverse requires a typed
            ' sequence.
            For Each match As Object In matches.Cast(Of Match)().Reverse()
                Dim firstname As Object = match.Groups(1).Value

                Dim replace As String = String.Format(e2M8WyJ.Sf06Ria(Nothing, 14, 432816452, 6), firstname)
                ' Each capture is replaced at its own position, last first, so no replacement moves
                ' or wraps a capture still to come.
                element = element.Remove(match.Groups(1).Index, match.Groups(1).Length).Insert(match.Groups(1).Index, replace)
            Next

            ' A line with no match is added unchanged, so the new list keeps the line count and
            ' order.
            replaced.Add(element)
        Next

        ' The whole list is swapped, not edited in place.
        document.Lines = replaced

        Console.WriteLine(e2M8WyJ.d7L5Qsm.Fw43Xis(8, 1171306005, Nothing, 2))

    End Sub

    Private Function FindWordsOnlyInFirstPattern() As List(Of String)

        Dim firstWords As New HashSet(Of String)
        ' The sets drop duplicates, so each differing word is reported once however often it
        ' occurs.
        Dim secondWords As New HashSet(Of String)
        Dim pattern As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Lw26F.r5KFd(Of )), 0, 833584500), RegexOptions.IgnoreCase)
        Dim secondPattern As New Regex(e2M8WyJ.d7L5Qsm.Fw43Xis(6, 1171306024, Nothing, 3), RegexOptions.IgnoreCase)

        For Each element As String In document.Lines
            Dim matches As MatchCollection = pattern.Matches(element)

            For Each match As Object In matches
                Dim firstname As Object = match.Groups(1).Value

                firstWords.Add(firstname)
            Next

            Dim secondMatches As MatchCollection = secondPattern.Matches(element)

            For Each match As Object In secondMatches
                Dim lastname As Object = match.Groups(1).Value

                secondWords.Add(lastname)
            Next

        Next

        ' This keeps the words from firstWords that are absent from secondWords. The comparison is
        ' case-sensitive.
        Dim difference = firstWords.Except(secondWords).ToList()

        ' The count is printed first, then each word on its own line.
        Console.WriteLine(String.Format(e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yt38.Ma23Ab), 6, 833582847), difference.Count))

        For Each element In difference
            Console.WriteLine(String.Format(e2M8WyJ.Sf06Ria(Nothing, 0, 432818958, 2), element))
        Next


        ' The returned list holds the same words that were printed.
        FindWordsOnlyInFirstPattern = difference
    End Function
End Class
