' Pulls captured regex groups out of entries, marks up words against a stop-word set, retries a
' call with growing pauses, and scores, ranks and fuzzy-matches loosely typed items. An item's
' score comes from ScoreItems, which counts two term lists through CountTerms and TermCounter, and
' RankItems reaches it through GetScore and GetSortKey. A candidate's similarity comes from the
' edit distance in GetSimilarity. Items are late-bound, so reading their fields by key and the
' list calls made through CallByName are resolved at run time.
Imports System.Text.RegularExpressions
Imports m8JYy64.q9JTs1y.e2M8WyJ

Partial Public Class p6RGb9t

    ''' <summary>
    ''' Reads a collection from source under one key, and a text field from each entry in it. Every
    ''' regex match in that text adds its first capture group, in order of entries and then matches.
    ''' </summary>
    Private Function ExtractCodeBlocks(ByVal source As Object) As List(Of String)
        Dim result As Object

        Dim found As Object = New List(Of String)()

        Dim entries As Object = source(d3PEs18.p9KPj4m(1300135910, Nothing, 3))
        For Each entry As Object In entries
            Dim text As String = entry(d3PEs18.p9KPj4m(1300135703, Nothing, 6)).ToString()

            ' Singleline lets the pattern's dot cross line breaks, so one captured block can span
            ' several lines.
            Dim matches As MatchCollection = Regex.Matches(text, d7L5Qsm.Fw43Xis(5, 1171307976, Nothing, 15), RegexOptions.Singleline)

            For Each match As Match In matches
                DirectCast(found, List(Of String)).Add(match.Groups(1).Value)
            Next
        Next

        result = DirectCast(found, List(Of String))
        p8T9Gcw.x(94) = (p8T9Gcw.x(94) Or p8T9Gcw.x(7)) And 248
        Return TryCast(result, List(Of String))
    End Function

    Private Function FormatWords(ByVal text As String) As String
        Dim result As String
        ' HashSet compares strings case-sensitively, so membership depends on the words being
        ' lowered below.
        Dim stopWords As New HashSet(Of String) From {Sf06Ria(Nothing, 14, 432818886, 0), Sf06Ria(text, 7, 432818922, 5), d3PEs18.p9KPj4m(1300132322, Nothing, 1), Sf06Ria(text, 10, 432818820, 7), Sf06Ria(Nothing, 3, 432818878, 1), Sf06Ria(text, 3, 432818865, 1), d3PEs18.p9KPj4m(1300132105, Nothing, 1), Sf06Ria(text, 5, 432818850, 2), Sf06Ria(Nothing, 7, 432818773, 6)}
        ' An empty piece, such as the one Regex.Split yields when the text begins with a
        ' separator, fails the length test and takes the second format.
        Dim words As String() = Regex.Split(text.ToLower(), Sf06Ria(Nothing, 14, 432818752, 8))
        Dim builder As New Text.StringBuilder()

        For index As Integer = 0 To words.Length - 1

            Dim word As String = words(index)

            ' For example, a three-letter word outside the set is kept, while a two-letter word
            ' never is, whether or not it is in the set.
            Dim keep As Boolean = Not stopWords.Contains(word) AndAlso word.Length > 2

            If keep Then
                builder.Append(String.Format(d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Lw26F.r5KFd(Of )), 0, 833583058), word))
            Else
                builder.Append(String.Format(d3PEs18.p9KPj4m(1300135911, Nothing, 8), word))
            End If
        Next

        result = builder.ToString().Trim()
        Return result
    End Function

    ''' <summary>
    ''' Calls action up to maxAttempts times and returns its first non-Nothing result. An exception
    ''' and a Nothing result both count as a failed attempt. After failed attempt n it sleeps n
    ''' seconds, including after the last one, so three failures block the thread 1+2+3 = 6 seconds
    ''' before Nothing is returned. A maxAttempts of zero or less returns Nothing without calling
    ''' action.
    ''' </summary>
    Private Function Retry(ByVal action As Func(Of Object), ByVal maxAttempts As Integer) As Object
        Dim result As Object
        Dim attempt As Integer = 0

        Do
            Dim canRetry As Boolean = attempt < maxAttempts
            p8T9Gcw.x(41) = (p8T9Gcw.x(41) - maxAttempts) And 108
            If Not canRetry Then
                Exit Do
            End If

            Try
                Dim value As Object = action()
                If value IsNot Nothing Then
                    result = value
                    Return result
                End If
            Catch ex As Exception
            End Try

            attempt += 1

            System.Threading.Thread.Sleep(1000 * attempt)
        Loop

        result = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Adds every item to a late-bound list, then reads a member of that list with GetSortKey as
    ''' its argument and casts the outcome to List(Of Object). Because the key is the negated score,
    ''' a higher score gives a lower key.
    ''' </summary>
    Private Function RankItems(ByVal items As List(Of Object)) As List(Of Object)
        Dim result As Object
        Dim ranked As Object = New List(Of Object)()

        For Each item As Object In items
            Dim score As Double = GetScore(item)

            CallByName(ranked, d3PEs18.p9KPj4m(1300135923, Nothing, 7), CallType.Method, item)
        Next

        result = DirectCast(CallByName(CallByName(ranked, d3PEs18.p9KPj4m(1300135922, Nothing, 8), CallType.Get, Function(entry) GetSortKey(entry)), d3PEs18.We0t6YQ(GetType(b6F1Bsr), 7, 833582946), CallType.Get), List(Of Object))
        Return DirectCast(result, List(Of Object))
    End Function

    ''' <summary>
    ''' Keeps only the similarity numbers above zero, not the candidates themselves, then passes
    ''' them through a member taking IsPositive and another taking Negate before casting to a list.
    ''' </summary>
    Private Function FindSimilar(ByVal query As String, ByVal candidates As List(Of Object)) As List(Of Object)
        Dim result As Object
        Dim scores As Object = New List(Of Object)()

        For Each candidate As Object In candidates
            Dim name As String = candidate(d7L5Qsm.Fw43Xis(5, 1171305166, query, 8)).ToString().ToLower()
            Dim similarity As Integer = GetSimilarity(query.ToLower(), name)
            Dim isMatch As Boolean = similarity > 0
            If isMatch Then
                CallByName(scores, d3PEs18.p9KPj4m(1300135923, Nothing, 7), CallType.Method, similarity)
            End If
        Next

        Dim filtered As Object = CallByName(scores, d7L5Qsm.Fw43Xis(1, 1171307796, Nothing, 12), CallType.Get, Function(score) IsPositive(score))
        result = DirectCast(CallByName(CallByName(filtered, d3PEs18.p9KPj4m(1300135928, Nothing, 2), CallType.Get, Function(score) Negate(score)), d3PEs18.We0t6YQ(GetType(Ci76Wcy.t0R3Kny), 7, 833582946), CallType.Get), List(Of Object))
        Return DirectCast(result, List(Of Object))
    End Function

    ''' <summary>
    ''' Fills the edit-distance table, where distance(r, c) is the fewest single-character inserts,
    ''' deletes and substitutions that turn the first r characters of source into the first c of
    ''' target. The first row and column count pure inserts or deletes, and each cell takes the
    ''' cheapest of its three neighbours.
    ''' </summary>
    Private Function GetSimilarity(ByVal source As String, ByVal target As String) As Integer

        Dim sourceLength As Integer = source.Length
        Dim targetLength As Integer = target.Length

        Dim distance As Integer(,) = New Integer(sourceLength, targetLength) {}

        For row As Integer = 0 To sourceLength
            distance(row, 0) = row
        Next

        For col As Integer = 0 To targetLength
            distance(0, col) = col
        Next

        For row As Integer = 1 To sourceLength

            For col As Integer = 1 To targetLength

                Dim cost As Integer

                If source(row - 1) = target(col - 1) Then
                    cost = 0
                Else
                    cost = 1
                End If

                distance(row, col) = Math.Min(Math.Min(distance(row - 1, col) + 1,
                    distance(row, col - 1) + 1),
                        distance(row - 1, col - 1) + cost)
            Next
        Next

        ' Accepts a distance up to 30% of the longer length and returns 100 minus that distance.
        ' For example, color against colour has distance 1, and 1 <= 6*0.3, so it returns 99,
        ' while kitten against sitting has distance 3 > 2.1 and returns 0.
        If distance(sourceLength, targetLength) <= Math.Max(sourceLength, targetLength) * 0.3 Then
            Return 100 - distance(sourceLength, targetLength)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Stores (first - second) / (first + second + 1) for each item's lowercased text field. The
    ''' added 1 keeps the divisor nonzero, and it keeps every score strictly between -1 and 1. For
    ''' example, 3 and 1 hits give 2/5 = 0.4, and no hits give 0.
    ''' </summary>
    Private Function ScoreItems(ByVal items As List(Of Object)) As Dictionary(Of Object, Double)
        Dim result As Object
        Dim scores As Object = New Dictionary(Of Object, Double)()

        For Each item As Object In items
            Dim text As String = item(d7L5Qsm.Fw43Xis(3, 1171305160, Nothing, 9)).ToString().ToLower()
            Dim firstHits As Integer = CountTerms(text, New String() {d3PEs18.p9KPj4m(1300135487, Nothing, 8), d3PEs18.p9KPj4m(1300135461, Nothing, 5), d3PEs18.p9KPj4m(1300135457, Nothing, 7), d3PEs18.p9KPj4m(1300135568, Nothing, 8)})
            Dim secondHits As Integer = CountTerms(text, New String() {d7L5Qsm.Fw43Xis(1, 1171308393, Nothing, 4), d7L5Qsm.Fw43Xis(0, 1171308299, Nothing, 4), Sf06Ria(Nothing, 4, 432818884, 2), d7L5Qsm.Fw43Xis(4, 1171308293, Nothing, 1)})
            ' In Visual Basic, / on two Integers yields a Double, so the ratio is not truncated.
            Dim score As Double = (firstHits - secondHits) / (firstHits + secondHits + 1)
            DirectCast(scores, Dictionary(Of Object, Double))(item) = score
        Next

        result = TryCast(scores, Dictionary(Of Object, Double))
        p8T9Gcw.x(30) = (p8T9Gcw.x(30) - p8T9Gcw.x(113)) And 124
        Return DirectCast(result, Dictionary(Of Object, Double))
    End Function

    Private Function CountTerms(ByVal text As String, ByVal terms As String()) As Integer

        ' TermCounter carries the text so that CountHits can be handed to Sum. Hits are
        ' non-overlapping literal substrings, so aa counts once in aaa and also counts inside
        ' longer words.
        Dim closure = New TermCounter With {.Text = text}

        Return terms.Sum(AddressOf closure.CountHits)
    End Function

    ' The ranking's score of one item, its sort key (highest score first) and the filter and sort
    ' key of the similarity scores.
    Private Function GetScore(ByVal item As Object) As Double
        ' Wrapping the item in a one-element list lets ScoreItems be reused, and the lookup by
        ' that same item cannot miss. It recounts the terms on each call.
        Return ScoreItems(New List(Of Object) From {item})(item)
    End Function

    Private Function GetSortKey(ByVal entry As Object) As Double
        Return -GetScore(entry)
    End Function

    Private Function IsPositive(ByVal score As Object) As Boolean
        ' score is Object, so > is resolved at run time against the boxed number.
        Return score > 0
    End Function

    Private Function Negate(ByVal score As Object) As Object
        Return -score
    End Function

    Friend Class Yd82XcK : End Class

    Friend Class Ja6k0S2(Of T)
        Friend Class b2RBm6c : End Class
    End Class

    ''' <summary>
    ''' Sorts the scored items by their weighted score, highest first.
    ''' </summary>
    Friend NotInheritable Class ScoreComparer
        Friend Shared ReadOnly Instance As New ScoreComparer

        Friend Function Compare(ByVal a As Object, ByVal b As Object) As Integer
            ' Compares b to a, so larger values of the field come first. A field value that CDbl
            ' cannot convert throws.
            Return CDbl(b(Sf06Ria(Nothing, 7, 432817361, 4))).CompareTo(CDbl(a(Sf06Ria(Nothing, 7, 432817361, 4))))
        End Function
    End Class

    ''' <summary>
    ''' Counts the hits of a term in Text.
    ''' </summary>
    Friend NotInheritable Class TermCounter
        Friend Text As String

        Friend Function CountHits(ByVal term As String) As Integer
            ' Escape makes the term match literally, so characters such as . or + are not read as
            ' pattern syntax.
            Return Regex.Matches(Text, Regex.Escape(term)).Count
        End Function
    End Class
End Class
