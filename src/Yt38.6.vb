' Scans the lines of the shared document with regular expressions to find comment-like text,
' printing counts and matched lines to the console. Each method makes its own independent pass
' over document.Lines. They share no other state, so they can be called in any order. Some also
' return the figure they print.
Imports System.Text.RegularExpressions

Partial Public Class Yt38
    Private Sub ListComments()
        ' Identify and count comments
        Dim comments As New List(Of String)()
        ' The lazy block pattern stops at the first closing marker, but because each line is
        ' tested alone it only matches when both markers are on the same line.
        Dim commentRegex As New Regex("//.*|/\*[\s\S]*?\*/", RegexOptions.IgnoreCase)
        ' Matches a brace pair with no braces inside it, where the opening brace does not directly
        ' follow a double quote.
        Dim codeRegex As New Regex("(?<![\""])\{[^{}]*\}", RegexOptions.IgnoreCase)
        Dim symbolStack As New Stack(Of String)()

        ' Each comment line pushes one entry, and each later brace line pops one. A brace line is
        ' recorded only when the stack is empty, so for comment, "{a}", "{b}" only "{b}" is
        ' listed.
        For Each line As Object In document.Lines
            Dim isComment As Boolean = commentRegex.IsMatch(CType(line, String))
            If isComment Then
                symbolStack.Push(CType(line, String).Trim())
            ElseIf codeRegex.IsMatch(CType(line, String)) Then
                If symbolStack.Count > 0 Then
                    symbolStack.Pop()
                Else
                    comments.Add(CType(line, String).Trim())
                End If
            End If
        Next

        Console.WriteLine($"Number of comments : {comments.Count}")

        For Each comment As Object In comments
            Console.WriteLine($"Comment:{comment}")
        Next
    End Sub
    Private Function GetCommentRatio() As Double
        ' Identify comments and count

        Dim numOfMultiLineComments As Integer = 0
        Dim numOfSingleLineComments As Integer = 0
        Dim relativeCommentDensity As Double

        ' Identify multi-line comments
        Dim multiLineComment As Regex = New Regex("\/\*.*?\*\/", RegexOptions.IgnoreCase)

        ' Every same-line block pair is counted, so a line holding two pairs adds two.
        For Each line As Object In document.Lines
            numOfMultiLineComments += multiLineComment.Matches(line).Count
        Next


        ' Identify single-line comments
        Dim singleLineComment As Regex = New Regex("\/\/[^\n\r]*", RegexOptions.IgnoreCase)

        For Each line As Object In document.Lines
            numOfSingleLineComments += singleLineComment.Matches(line).Count
        Next
        ' Calculate relative comment density
        If numOfSingleLineComments > 0 Then
            ' For example, 3 block matches and 6 single-line matches give 0.5. With no single-line
            ' matches the ratio is 0.0 instead of a division by zero.
            relativeCommentDensity = CDbl(numOfMultiLineComments) / CDbl(numOfSingleLineComments)
        Else
            relativeCommentDensity = 0.0
        End If

        Console.WriteLine($"Ratio of the number of multi-line comments to the number of single-line comments : {relativeCommentDensity}")
        Return relativeCommentDensity

    End Function

    Private Sub CountCommentWords()
        Dim commentDict As New Dictionary(Of String, Integer)()
        ' Group 2 captures everything after the first comment marker up to the end of the line,
        ' and that whole text is used as the keyword.
        Dim wordWithinCommentRegex As New Regex("(\/\/|\/\*)(.*)", RegexOptions.IgnoreCase)

        ' Iterate through the source code and count occurrences of keywords/terms within comments
        For Each line In document.Lines
            Dim commentMatches = wordWithinCommentRegex.Matches(line)
            For Each match In commentMatches
                Dim keyword = match.Groups(2).Value
                ' The count restarts at zero whenever the same text is found again, so the tally
                ' from its last occurrence stands.
                commentDict(keyword) = 0
                ' Check for occurrences of the keyword in other lines of code (excluding the comment line)
                For Each otherLine In document.Lines
                    ' The comparison is on text, so a line identical to the current one is skipped
                    ' as well.
                    If otherLine.Contains(keyword) AndAlso Not otherLine.Equals(line) Then
                        commentDict(keyword) += 1
                    End If
                Next
            Next
        Next

        ' Output the result
        Console.WriteLine("Words and Occurrences in comments")
        For Each kvp In commentDict
            Console.WriteLine($"Word : {kvp.Key}, Occurrences: {kvp.Value}")
        Next
    End Sub
    Private Function CollectComments() As List(Of String)
        Dim comments As New List(Of String)()
        ' Lines starting with '#' are also treated as comments, after optional whitespace.
        Dim commentRegex As New Regex("(//.*|[\s]*#.*|/\*[\s\S]*?\*/)", RegexOptions.IgnoreCase)
        Dim codeRegex As New Regex("\{.*\}|\(.*\)|;.*")

        For Each line In document.Lines
            ' A line is kept only if it has no brace pair, no parenthesis pair and no semicolon,
            ' so "// call f()" is dropped.
            If commentRegex.IsMatch(line) AndAlso Not codeRegex.IsMatch(line) Then
                comments.Add(line.Trim())
            End If
        Next

        Console.WriteLine($"Number of Comments : {comments.Count}")
        For Each comment In comments
            Console.WriteLine($"Comment :{comment}")
        Next

        Return comments
    End Function
    Private Sub ListRepeatedLines()
        Dim comments1 As New HashSet(Of String)()
        Dim setOfComments As New HashSet(Of String)()
        For Each line In document.Lines
            ' Trimming first makes lines that differ only in surrounding whitespace count as
            ' repeats. Blank lines are ignored.
            Dim code = line.Trim()
            If Not String.IsNullOrEmpty(code) Then
                ' The first sighting goes into the seen set. Later sightings go into the repeat
                ' set, which lists each repeated text once.
                If setOfComments.Contains(code) Then
                    comments1.Add(code)
                Else
                    setOfComments.Add(code)
                End If
            End If
        Next

        Console.WriteLine($"Number of comments: {comments1.Count}")

        For Each comment In comments1
            Console.WriteLine($"Comment:{comment}")
        Next
    End Sub
    Private Function GetCommentPercentage() As Double
        Dim percentageOfComments As Double

        Dim commentCount As Integer
        Dim commentRegex As New Regex("//.*|[\s]*#.*|/\*[\s\S]*?\*/", RegexOptions.IgnoreCase)
        commentCount = 0

        ' Detect comments
        For Each line In document.Lines
            ' A line counts once however many comments it contains.
            If commentRegex.IsMatch(line) Then
                commentCount += 1
            End If
        Next
        ' With no lines the percentage keeps its default of 0. For example, 5 matching lines out
        ' of 20 give 25.
        If document.Lines.Count > 0 Then
            percentageOfComments = (CDbl(commentCount) / CDbl(document.Lines.Count)) * 100
        End If

        Console.WriteLine($"Percentage of comments : {percentageOfComments}")

        Return percentageOfComments

    End Function
End Class
