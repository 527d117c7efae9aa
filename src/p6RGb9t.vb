' Turns page text into a list of question links. Keywords are pulled from the text with regular
' expressions and looked up in a shared in-memory cache. On a miss they are sent in an HTTP
' request, and the response is parsed by a late-bound parser, scored and sorted. m8D1Ekn drives
' the flow through ExtractKeywords, QueryApi and ParseItems, then stores the sorted items in
' codeCache under the keyword string and calls WriteCache. codeCache and client are Shared, so
' every instance sees the same entries.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class p6RGb9t

    ' StackOverflowHandler Class For Handling StackOverflow API
    Private Const SiteName As String = "stackoverflow"
    Private Const CacheFileName As String = "StackOverflowCache.json"
    Private Const LogFileName As String = "StackLinkLog.txt"

    ' JSON Parser For API Responses And Cache
    Private ReadOnly jsonParser As Object

    ' Code Cache For Already Downloaded Codes
    Private Shared codeCache As New Dictionary(Of String, List(Of Object))

    ' HTTP Client For Making Web Requests
    Private Shared ReadOnly client As HttpClient = New HttpClient

    ''' <summary>
    ''' Its N value becomes the first argument when the request URL is formatted in QueryApi.
    ''' </summary>
    Private apiSettings As m8JYy64.q9JTs1y.e2M8WyJ.i3LPj5a = New m8JYy64.q9JTs1y.e2M8WyJ.i3LPj5a

    ' Get All Relevant Links
    Public Function m8D1Ekn(ByVal pageText As String) As List(Of String)

        ' Links Found Storage
        Dim links = New List(Of String)

        ' Extract Keywords From Text
        Dim keywords = ExtractKeywords(pageText)
        ' An empty keyword string means no pattern matched, so no request is made and an empty
        ' list is returned.
        If (String.IsNullOrEmpty(keywords)) Then
            Return links
        End If

        ' Check If Codes Already Been Found Before
        If codeCache.ContainsKey(keywords) Then

            ' A cache hit returns links in the stored, already sorted order with no network call.
            ' The key is the exact joined string, so the same keywords found in a different order
            ' miss the cache.
            For Each cachedItem In codeCache(keywords)
                links.Add(cachedItem(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300132333, Nothing, 5)).ToString)
            Next

            Return links

        End If

        ' Query StackOverflow API
        Dim response = QueryApi(keywords)
        If (Not (response Is Nothing)) Then

            ' If this field is Nothing, the response holds nothing to parse, so an empty list is
            ' returned and nothing is cached.
            If (response(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yt38.Ma23Ab), 3, 833584025)) Is Nothing) Then
                Return links
            End If

            ' Parse JSON Response To Objects
            Dim items = ParseItems(response(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yy71Z.w2P7), 6, 833584028)))

            ' Collect Links Of Parsed Items
            For Each item In items
                links.Add(item(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300132333, Nothing, 5)).ToString)
            Next

            ' Assignment adds or replaces the entry. An empty item list is cached too, so later
            ' calls with these keywords return empty without querying.
            codeCache(keywords) = items

            WriteCache()

            Return links

        End If

        ' Reached when QueryApi returned Nothing after a failed status or an exception. Nothing is
        ' cached, so the next call with these keywords tries the request again.
        Return links

    End Function

    ' Extract Matching Keywords From Text
    Private Function ExtractKeywords(ByVal source As String) As String

        Dim result As Object
        ' Matches Found Storage
        Dim found As Object = New List(Of String)
        ' Search Patterns
        Dim patterns = New List(Of String) From {m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.Xt02YiZ), 4, 833583360), m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(z9D8KdZ), 7, 833583406), m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ci76Wcy), 7, 833583448)}

        For Each pattern In patterns

            Dim patternMatches = Regex.Matches(source, TryCast(pattern, String))
            For Each patternMatch As Match In patternMatches
                ' Lowercasing lets case variants collapse under Distinct below.
                TryCast(found, List(Of String)).Add(patternMatch.Value.ToLower)
            Next

        Next

        ' Distinct keeps the first occurrence of each value in order. For example, matches "Java",
        ' "java", "SQL" give "java" then "sql" joined by the separator.
        result = String.Join(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(7, 1171305577, Nothing, 0), TryCast(found, List(Of String)).Distinct)

        Return CType(result, String)

    End Function

    ' Query StackOverflow API
    Private Function QueryApi(ByVal keywords As String) As Object

        Dim result As Object

        Try

            Dim url = String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300131890, Nothing, 7), apiSettings.N, keywords, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300131915, Nothing, 2))
            ' .Result blocks the calling thread until the response arrives.
            Dim response = client.GetAsync(url).Result

            ' On a non-success status the body is never read.
            If (Not response.IsSuccessStatusCode) Then
                Return Nothing

            End If

            Dim content As String = response.Content.ReadAsStringAsync().Result
            ' The body is parsed by calling, through late binding, the method named by this string
            ' on jsonParser.
            result = CallByName(jsonParser, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300132834, Nothing, 3), CallType.Method, content)

        Catch ex As Exception

            ' Any failure, including exceptions raised through .Result, ends in Nothing rather
            ' than propagating to m8D1Ekn.
            result = Nothing
            Return result
        End Try

        Return result

    End Function

    ' Parse JSON String To StackOverflow API Class
    Private Function ParseItems(ByVal source As Object) As List(Of Object)

        Dim result As Object
        ' Add Weighted Score To Each Item, Then Sort
        Dim scored = New List(Of Object)

        For Each item In CType(source, IEnumerable)

            ' Weights For Views, Score And Answers
            Dim views = CInt(NewLateBinding.LateGet(item(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 11, 432817292, 7)), Nothing, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(m8JYy64.Sx10Xfi), 7, 833584536), New Object() {}, Nothing, New Type() {GetType(Integer)}, Nothing))
            Dim score = CInt(NewLateBinding.LateGet(item(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(q1RSm78), 8, 833583430)), Nothing, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ba94NmE), 1, 833584542), New Object() {}, Nothing, New Type() {GetType(Integer)}, Nothing))
            Dim answers = CInt(NewLateBinding.LateGet(item(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300131960, Nothing, 1)), Nothing, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.UncoveredItem), 6, 833584537), New Object() {}, Nothing, New Type() {GetType(Integer)}, Nothing))
            ' Views weigh most. For example, 1000 views, score 10 and 5 answers give 500 + 3 + 1 =
            ' 504 as a Double.
            Dim weighted = views * 0.5 + score * 0.3 + answers * 0.2
            ' The weight is written into the item itself, so cached items keep it.
            item(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 7, 432817361, 4)) = weighted
            scored.Add(item)

        Next

        ' The order comes from ScoreComparer.Instance. List.Sort is unstable, so items that
        ' compare equal may swap places between runs.
        scored.Sort(AddressOf ScoreComparer.Instance.Compare)

        result = scored

        Return TryCast(result, List(Of Object))

    End Function

    ' Read Code Cache
    Private Sub ReadCache()

        ' If the file is missing, codeCache is left as it is.
        If File.Exists(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(x1T3D.Eb41B), 4, 833583429)) Then

            Try

                Dim content As String = File.ReadAllText(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(o2Q5JrR.UncoveredItem), 2, 833583427))

                Dim parsed = CallByName(jsonParser, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300132834, Nothing, 3), CallType.Method, content)

                Dim entries = CType(parsed, IEnumerable)
                ' Each entry gives a key and a list. A key already present, in memory or earlier
                ' in the file, is overwritten.
                For Each entry In entries
                    Dim key = CallByName(entry, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.m6H2S), 5, 833583462), CallType.Get)
                    ' The value is late-bound and cast to List(Of Object), matching what m8D1Ekn
                    ' stores.
                    codeCache(CStr(key)) = CType(NewLateBinding.LateGet(CallByName(entry, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Bn12X), 5, 833584538), CallType.Get), Nothing, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 8, 432817615, 2), New Object() {}, Nothing, New Type() {GetType(List(Of Object))}, Nothing), List(Of Object))
                Next

            Catch ex As Exception
            End Try

        End If

    End Sub

    ' Write Code Cache
    Private Sub WriteCache()

        Try

            Dim cacheContent = New Object

            ' Any I/O exception is swallowed, so a failed write never stops m8D1Ekn from returning
            ' its links.
            File.WriteAllText(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yy71Z.a2NQ), 4, 833583429), cacheContent.ToString)

        Catch ex As Exception
        End Try

    End Sub

End Class
