' Computes and prints pattern-based statistics over a block of text held as lines. LoadText
' replaces the shared statistics.Lines list, which the counting methods read. CountLineMatches and
' CountNestedMatches store their results in statistics for ShowResult and ShowStatistics to print.
' GetWordFrequency records per-word counts in wordCounts, which ShowStatistics also prints. Calls
' therefore need the order load, count, then show; otherwise the counters see no lines and the
' show methods print whatever was stored last.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class Yt38
#Region "Properties"
    ''' <summary>
    ''' Keyed by the exact word passed to GetWordFrequency; a repeated call for the same word
    ''' overwrites the earlier count, and ShowStatistics lists every entry.
    ''' </summary>
    Private wordCounts As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Lines starts empty, so the counting methods see no lines until LoadText runs.
    ''' </summary>
    Private statistics As New m8JYy64.TextStatistics With {.Lines = New List(Of String)}

#End Region
#Region "Methods"
#Region "Public Methods"

    ''' <summary>
    ''' Prints MatchCount and NestingScore as last stored by CountLineMatches and
    ''' CountNestedMatches; it computes nothing itself.
    ''' </summary>
    Public Sub ShowResult()
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(7, 1171305535, Nothing, 10))
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 15, 432816922, 1))
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ry1e4D.Zz98FpE), 5, 833584858))
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 14, 432816924, 7))
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(4, 1171306364, Nothing, 5), statistics.MatchCount))
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(8, 1171306267, Nothing, 11), statistics.NestingScore))
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 6, 432816926, 5))
    End Sub

    ''' <summary>
    ''' Returns a count of lines, not of occurrences: a line containing the word twice counts once,
    ''' and only if it also matches the second pattern. With no text loaded the result is 0.
    ''' </summary>
    Public Function GetWordFrequency(word As String) As Integer
        Dim filter As New WordFilter()
        filter.Word = word
        ' String.Contains compares ordinally, so the filter is case-sensitive; a Nothing word
        ' makes Contains throw once any line is tested.
        Dim matchingLines As List(Of String) = statistics.Lines.Where(New Func(Of String, Boolean)(AddressOf filter.ContainsWord)).ToList()

        Dim count As Integer = 0
        For Each line As String In matchingLines
            If Regex.IsMatch(line, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 1, 432817068, 2)) Then
                count += 1
            End If
        Next

        wordCounts(filter.Word) = count
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(word, 9, 432816375, 7), filter.Word, count))
        Return count
    End Function

    Public Sub ShowStatistics()
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 1, 432816264, 3))
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yy71Z.w2P7), 6, 833584877), statistics.MatchCount))
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(p6RGb9t.ScoreComparer), 6, 833584384), statistics.NestingScore))
        Console.WriteLine(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(x1T3D.Eb41B), 7, 833584419))

        For Each pair As KeyValuePair(Of String, Integer) In wordCounts
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133136, Nothing, 3), pair.Key, pair.Value))
        Next
    End Sub

#End Region

#Region "Private Methods"

    Private Sub LoadText(text As String)
        ' Splits only on the exact Environment.NewLine sequence and keeps empty entries, so text
        ' ending in a newline yields a trailing empty line. The previous list is replaced, not
        ' extended.
        statistics.Lines = text.Split(New String() {Environment.NewLine}, StringSplitOptions.None).ToList()
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133408, Nothing, 3), statistics.Lines.Count))
    End Sub

    Private Function CountLineMatches() As Integer
        Dim count As Integer = 0
        For Each line As String In statistics.Lines
            If Regex.IsMatch(line, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133470, Nothing, 1)) Then
                count += 1
            End If
        Next

        ' MatchCount is one more than the number of matching lines; three matches store 4.
        statistics.MatchCount = count + 1
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(s7HEx5p.Ys9k0WR.Lw26F.r5KFd(Of )), 1, 833584726), statistics.MatchCount))
        Return statistics.MatchCount
    End Function

    ''' <summary>
    ''' A line matching the first pattern adds 1 plus the current depth, then raises the depth; a
    ''' line matching the second pattern lowers it, with no floor at zero. For lines matching first,
    ''' first, second, first: 1 + 2 + 2 = 5.
    ''' </summary>
    Private Function CountNestedMatches() As Integer
        Dim depth As Integer = 0
        Dim total As Integer = 0
        For Each line As String In statistics.Lines
            If Regex.IsMatch(line, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 10, 432817065, 7)) Then
                total += 1 + depth
                depth += 1
            ElseIf Regex.IsMatch(line, m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.p9KPj4m(1300133524, Nothing, 2)) Then
                depth -= 1
            End If
        Next

        statistics.NestingScore = total
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 11, 432817023, 0), statistics.NestingScore))
        Return statistics.NestingScore
    End Function

    ''' <summary>
    ''' Depth rises by one per line whether or not the line matches, so from a starting depth d, a
    ''' match at index i adds 1 + d + i. With d = 0 and matches at indexes 0 and 2, the sum is 1 + 3
    ''' = 4. Each call copies the remaining lines into a new list, and recursion goes one level per
    ''' line.
    ''' </summary>
    Private Function SumWeightedMatches(lines As List(Of String), depth As Integer) As Integer
        If lines.Count = 0 Then
            Return 0
        End If

        Dim first As String = lines.First()
        Dim rest As List(Of String) = lines.Skip(1).ToList()
        Dim total As Integer = 0
        If Regex.IsMatch(first, m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 2, 432817070, 0)) Then
            total += 1 + depth
        End If
        Return total + SumWeightedMatches(rest, depth + 1)
    End Function

    ''' <summary>
    ''' Even i adds 2i and odd i adds 3i; limit 4 gives 3 + 4 + 9 + 8 = 24. A limit below 1 returns
    ''' 0.
    ''' </summary>
    Private Function CalculateWeightedSum(limit As Integer) As Integer
        Dim total As Integer = 0
        For i As Integer = 1 To limit
            If i Mod 2 = 0 Then
                total += i * 2
            Else
                total += i * 3
            End If
        Next
        Return total
    End Function

    ''' <summary>
    ''' Prints n down to 1, one line each; n of 0 or less prints nothing.
    ''' </summary>
    Private Sub CountDown(n As Integer)
        If n <= 0 Then
            Return
        End If
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Yy71Z.w2P7), 1, 833584459), n))
        CountDown(n - 1)
    End Sub

    Private Function GetLengthRatioSum(maxLength As Integer) As Double
        Dim total As Double = 0
        For Each line As String In statistics.Lines
            ' A line longer than maxLength adds Length / maxLength, e.g. 30 characters with
            ' maxLength 10 adds 3.0. Every other line adds exactly 1.0.
            Dim ratio As Double = If(line.Length > maxLength, line.Length / maxLength, 1.0)
            total += ratio
        Next
        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, maxLength, 432816217, 5), total))
        Return total
    End Function

    ''' <summary>
    ''' Lines are compared by their SHA-256 digest of the UTF-8 text. The first occurrence is never
    ''' listed, so a line that appears three times is listed twice.
    ''' </summary>
    Private Sub ShowDuplicates()
        Dim seenHashes As New HashSet(Of String)
        Dim duplicates As New List(Of String)
        For Each line As String In statistics.Lines
            Dim hash As String = GetHash(line)
            If seenHashes.Contains(hash) Then
                duplicates.Add(line)
            Else
                seenHashes.Add(hash)
            End If
        Next

        Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 5, 432816255, 1), duplicates.Count))
        For Each duplicate As String In duplicates
            Console.WriteLine(String.Format(m8JYy64.q9JTs1y.e2M8WyJ.d7L5Qsm.Fw43Xis(5, 1171306434, Nothing, 0), duplicate))
        Next
    End Sub

    Private Function GetHash(text As String) As String
        Dim result As String
        ' Creates a new SHA256 instance for each call, and Using disposes it.
        Using sha As SHA256 = SHA256.Create()
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
            Dim hashBytes As Byte() = sha.ComputeHash(bytes)
            result = BitConverter.ToString(hashBytes).Replace(m8JYy64.q9JTs1y.e2M8WyJ.d3PEs18.We0t6YQ(GetType(Ci76Wcy.Pt0o5X3), 5, 833584678), m8JYy64.q9JTs1y.e2M8WyJ.Sf06Ria(Nothing, 2, 432816633, 4)).ToLower()
        End Using
        Return result
    End Function

#End Region
#End Region

#Region "A Class"
    Partial Private Class WordFilter
        Public Word As String

        ''' <summary>
        ''' Word must be set before this method is used as the Where predicate in GetWordFrequency.
        ''' </summary>
        Public Function ContainsWord(line As String) As Boolean
            Return line.Contains(Word)
        End Function
    End Class

    Friend Class Ma23Ab : End Class
#End Region
End Class
