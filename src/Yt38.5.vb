Imports System.Text.RegularExpressions

Partial Public Class Yt38

    'Collect all sell types with their descriptions, print those with more than 3
    Private Sub PrintSellTypes()
        Dim sellTypes As New Dictionary(Of String, List(Of String))()
        Dim sellTypeRegex As New Regex(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300135620, Nothing, 4), RegexOptions.IgnoreCase)

        ' seller type - outer regex groups
        For Each line In document.Lines
            Dim matches = sellTypeRegex.Matches(line)
            For Each m In matches
                ' The second group stands in when the first took no part in the match.
                Dim sellType = If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)
                ' A sell type matched again gets a new empty list, so only the descriptions
                ' gathered for its last match are kept.
                sellTypes(CStr(sellType)) = New List(Of String)

                ' loop-within-loop
                For Each other In document.Lines
                    ' is this description
                    If Not other.Contains(CStr(sellType)) Then
                        Continue For
                    End If
                    ' skip the line the seller type was found in
                    If other.Equals(line) Then
                        Continue For
                    End If

                    ' add description to the list
                    Dim description = sellTypeRegex.Match(other).Groups(1).Value
                    ' dont add empty groups
                    If String.IsNullOrEmpty(description) Then
                        Continue For
                    End If
                    sellTypes(CStr(sellType)).Add(description)
                Next
            Next
        Next

        Console.WriteLine(sellTypes.Count)
        ' print the sell types with more than 3 descriptions
        For Each kvp In sellTypes
            ' Strictly more than three, so a type with exactly 3 descriptions is not printed.
            If kvp.Value.Count > 3 Then
                Console.WriteLine($"{kvp.Key}: {kvp.Value.Count}")
            End If
        Next
    End Sub

    Private Function AverageScriptsPerDescription() As Double
        Dim counts As New List(Of Integer)
        Dim descriptionRegex = New Regex(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(0, 1171307157, Nothing, 8), RegexOptions.IgnoreCase)
        For Each line In document.Lines
            Dim match = descriptionRegex.Match(line)
            If Not match.Success Then Continue For
            Dim parts = match.Groups(1).Value.Split(","c)
            ' Counts the comma-separated parts holding "38", e.g. "a38,b,c38" gives 2.
            Dim count = parts.Where(Function(East) East.Contains("38")).Count
            counts.Add(count)
        Next
        ' Average throws on an empty list, so no matching lines yields 0.
        Dim averageDotsPerSellType = If(counts.Count > 0, counts.Average, 0)
        Console.WriteLine($"Average scripts per description: {averageDotsPerSellType}")
        Return averageDotsPerSellType
    End Function

    'Collect the links of all lines and print them
    Private Sub PrintLinks()
        Dim links As New List(Of String)
        Dim urls As String() = {"Act", "Pact"}

        ' The scheme is one word, so text before it stays out of the link.
        Dim linkRegex = New Regex("(\w+:\/\/[^\/]+\/+[^ ]*.htm)", RegexOptions.IgnoreCase)

        For Each line In document.Lines

            Dim matches = linkRegex.Matches(line)
            For Each m In matches
                Dim link = m.Groups(1).Value
                ' Any two adjacent digits match, so "page5.htm" is kept but "page05.htm" is
                ' dropped.
                Dim isActOrPactOnly = Text.RegularExpressions.Regex.IsMatch(link, "[0-9][0-9]") ' Search for 10 to 99
                Dim containsPactOrAct = Text.RegularExpressions.Regex.IsMatch(link, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 0, 432819307, 4))
                ' A link is listed only when neither pattern matches it.
                If Not (isActOrPactOnly Or containsPactOrAct) Then
                    links.Add($"Link: ""{link}""")
                End If

            Next

        Next

        Console.WriteLine($"Links count: {links.Count()}")

        For Each link In links
            Console.WriteLine(link)
        Next
    End Sub

    Private Function CountWords() As Dictionary(Of String, Integer)
        Dim wordCounts = New Dictionary(Of String, Integer)
        Dim wordRegex = New Regex(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Lw26F.r5KFd(Of )), 1, 833581168), RegexOptions.IgnoreCase)

        For Each line In document.Lines
            For Each match In wordRegex.Matches(line)
                Dim word = match.Groups(1).Value
                ' Keys use the default case-sensitive comparer, so "Word" and "word" are counted
                ' separately.
                If Not wordCounts.ContainsKey(word) Then
                    wordCounts(word) = 0
                End If
                wordCounts(word) += 1

            Next
        Next

        Console.WriteLine("Total words list:")
        For Each item In wordCounts
            Console.WriteLine("{0}: {1}", item.Key, item.Value)
        Next
        Return wordCounts
    End Function
End Class
