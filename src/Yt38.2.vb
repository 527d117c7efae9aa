Imports System.Text.RegularExpressions
Imports m8JYy64.q9JTs1y

Partial Public Class Yt38
    Dim o As m8JYy64.i5H0KcF.a4D5KjB


    'a)
    Private Function y4JZq1() As Double
        Dim w As New Dictionary(Of String, Integer)
        Dim e As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.i9GAn40), 1, 833584501), RegexOptions.IgnoreCase)

        For Each element As String In o.N
            Dim matchy As MatchCollection = e.Matches(element)

            For Each match As Object In matchy
                Dim verb As Object = match.Groups(1).Value

                ' The dictionary compares keys case-sensitively even though the pattern ignores
                ' case, so differently cased words are counted separately.
                If (w.ContainsKey(verb)) Then
                    w(verb) += 1
                Else
                    w(verb) = 1
                End If
            Next
        Next

        Dim ents As Integer = w.Values.Sum()

        Dim eny As Double = 0

        For Each count As Integer In w.Values
            ' Each count is at least 1, so ents is never zero inside this loop. With no matches
            ' the loop is skipped and the result is 0. Example: counts {2, 2} give q = 0.5 each,
            ' for an entropy of 1 bit.
            Dim q As Double = count / ents
            eny -= q * Math.Log(q, 2)
        Next

        Console.WriteLine(String.Format(e2M8WyJ.Sf06Ria(Nothing, 12, 432816548, 6), eny))

        y4JZq1 = eny
    End Function




    'b)
    Private Sub Qk94Gd()
        Dim model As New List(Of String)
        Dim a As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.n5X3EwM), 8, 833584508), RegexOptions.IgnoreCase)

        For Each element As String In o.N
            Dim matchy As MatchCollection = a.Matches(element)

            For Each match As Object In matchy.Cast(Of Match)().Reverse()
                Dim firstname As Object = match.Groups(1).Value

                Dim replace As String = String.Format(e2M8WyJ.Sf06Ria(Nothing, 14, 432816452, 6), firstname)
                ' Each capture is replaced at its own position, last first, so no replacement moves
                ' or wraps a capture still to come.
                element = element.Remove(match.Groups(1).Index, match.Groups(1).Length).Insert(match.Groups(1).Index, replace)
            Next

            model.Add(element)
        Next

        ' This overwrites the shared lines, so later passes see the substituted text.
        o.N = model

        Console.WriteLine(e2M8WyJ.d7L5Qsm.Fw43Xis(8, 1171306005, Nothing, 2))

    End Sub

    'c)
    Private Function Le2w4Z() As List(Of String)

        Dim set1 As New HashSet(Of String)
        Dim set2 As New HashSet(Of String)
        Dim a As New Regex(e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Lw26F.r5KFd(Of )), 0, 833584500), RegexOptions.IgnoreCase)
        Dim f As New Regex(e2M8WyJ.d7L5Qsm.Fw43Xis(6, 1171306024, Nothing, 3), RegexOptions.IgnoreCase)

        For Each element As String In o.N
            Dim matchy As MatchCollection = a.Matches(element)

            For Each match As Object In matchy
                Dim firstname As Object = match.Groups(1).Value

                set1.Add(firstname)
            Next

            Dim matcher As MatchCollection = f.Matches(element)

            For Each match As Object In matcher
                Dim lastname As Object = match.Groups(1).Value

                set2.Add(lastname)
            Next

        Next

        ' This keeps the words from set1 that are absent from set2. The comparison is
        ' case-sensitive.
        Dim difference = set1.Except(set2).ToList()

        Console.WriteLine(String.Format(e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yt38.Ma23Ab), 6, 833582847), difference.Count))

        For Each element In difference
            Console.WriteLine(String.Format(e2M8WyJ.Sf06Ria(Nothing, 0, 432818958, 2), element))
        Next


        Le2w4Z = difference
    End Function
End Class
