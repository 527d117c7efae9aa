Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class o2Q5JrR
    Inherits System.Windows.Forms.Form

    Private wordStats As List(Of q0E3Koe)

    Private ii As Dictionary(Of String, Integer)
    Private [iF] As List(Of Regex)

    Private iT As Integer
    Private iW As DateTime


    ''' <summary>
    ''' Returns the P-to-B count ratio for key b, e.g. 3 over 12 gives 0.25; an unknown key or an
    ''' empty B gives 0 rather than dividing by zero.
    ''' </summary>
    Private Function GetWordRatio(ByVal b As String) As Double
        If (Not l.ContainsKey(b)) Then
            GetWordRatio = 0
        ElseIf (l(b).B.Count = 0) Then
            GetWordRatio = 0
        Else
            GetWordRatio = TryCast(l(b), t9DGq38).P.Count / l(b).B.Count
        End If
    End Function

    Private Sub BuildLineReport()
        Dim b As Object = New StringBuilder()
        DirectCast(b, StringBuilder).AppendLine("Processing Text File")
        For Each entry As KeyValuePair(Of String, List(Of Rn3o7W1)) In R
            For Each current As Object In entry.Value
                ' J is a 1-based line number, so J - 1 lines are skipped; past the end of the file
                ' FirstOrDefault yields Nothing.
                Dim lineText As String = System.Linq.Enumerable.FirstOrDefault(Of String)(System.Linq.Enumerable.Skip(Of String)(File.ReadLines(entry.Key), TryCast(current, Rn3o7W1).J - 1))
                TryCast(b, StringBuilder).AppendLine(String.Format("Stop Words: {0} {1} {2} => {3}", New Object() {Path.GetFileName(entry.Key), DirectCast(current, Rn3o7W1).J, DirectCast(current, Rn3o7W1).b, If(TryCast(current, Rn3o7W1).B, "Processed", "Not Processed")}))
            Next
        Next
        ' The template is formatted in place, so the stored value is replaced by its result and
        ' the key must already exist.
        iG("Hidden Imperative Information") = String.Format(iG("Hidden Imperative Information"), CObj(DirectCast(b, StringBuilder).ToString()))
    End Sub

    Private Sub MarkProcessedLines()
        For Each entry As KeyValuePair(Of String, List(Of Rn3o7W1)) In R
            For Each current As Object In entry.Value
                ' Keys take the form "path: line" and must match how ii is filled; a missing key
                ' or a zero count leaves B unchanged, and B is never set back to False here.
                If ii.ContainsKey(String.Format("{0}: {1}", CObj(entry.Key), CObj(TryCast(current, Rn3o7W1).J))) AndAlso ii(String.Format("{0}: {1}", CObj(entry.Key), CObj(TryCast(current, Rn3o7W1).J))) > 0 Then
                    TryCast(current, Rn3o7W1).B = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' One bar per file. Each slot is iy / (files + 1) wide, e.g. 600 px with 5 files gives 100 px
    ''' slots holding 95 px bars.
    ''' </summary>
    Private Sub DrawFileChart()
        Dim gfx As Graphics = Graphics.FromImage(a)
        Try
            gfx.Clear(Color.White)
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Bars are at most x.L - 50 px tall, so the top axis always sits 50 px below the top
            ' edge.
            Dim num As Integer = x.L - 50
            Dim num2 As Integer = CInt(iy / CDbl(R.Count + 1))
            Dim num3 As Integer = 10
            For Each entry As KeyValuePair(Of String, List(Of Rn3o7W1)) In R
                Dim obj As Object = entry.Value
                Dim obj2 As Object = TryCast(obj, List(Of Rn3o7W1)).Where(Function(word) word.B).Count()
                Dim count As Integer = TryCast(obj, List(Of Rn3o7W1)).Count
                Dim obj3 As Object = If(count > 0, obj2 / count, 0)
                Dim num4 As Integer = CInt(obj3 * num)
                gfx.FillRectangle(Brushes.Purple, num3, x.L - num4, num2 - 5, num4)
                gfx.DrawString(Path.GetFileName(entry.Key), [is], Brushes.Black, CSng(num3), CSng(x.L - 20))
                num3 += num2
            Next
            gfx.DrawLine(Pens.Black, 0, x.L - num, iy, x.L - num)
            gfx.DrawLine(Pens.Black, 0, x.L, 0, x.L - num)
        Finally
            If gfx IsNot Nothing Then
                gfx.Dispose()
            End If
        End Try
        ' The bitmap outlives the disposed Graphics and is replaced in ResetResults.
        K.Image = a
    End Sub

    ''' <summary>
    ''' Overwrites the file at b and writes that path as its first line. Any error is caught and
    ''' ignored, so a failed export shows no message and may leave a partial file.
    ''' </summary>
    Private Sub ExportLines(ByVal b As String)
        Try
            Dim writer As TextWriter = New StreamWriter(b)
            Try
                TryCast(writer, StreamWriter).WriteLine(b)
                For Each entry As KeyValuePair(Of String, List(Of Rn3o7W1)) In R
                    For Each current As Object In entry.Value
                        Dim lineText As String = System.Linq.Enumerable.FirstOrDefault(Of String)(System.Linq.Enumerable.Skip(Of String)(File.ReadLines(entry.Key), TryCast(current, Rn3o7W1).J - 1)).Replace("Processed", "")
                        TryCast(writer, StreamWriter).WriteLine(String.Format("Stop Words: {0} {1} {2} => {3}", New Object() {Path.GetFileName(entry.Key), TryCast(current, Rn3o7W1).J, DirectCast(current, Rn3o7W1).b, If(TryCast(current, Rn3o7W1).B, "Processed", "Not Processed")}))
                    Next
                Next
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateStatus()
        x.f.Text = String.Format("Word Count: {0}, Red Word Total: {1}, Red Line Count: {2}", CObj(l.Count), CObj(iT), CObj(iO))
    End Sub

    Private Sub ResetResults()
        l.Clear()
        wordStats.Clear()
        R.Clear()
        ii.Clear()
        [iN].Clear()
        x.O.Items.Clear()
        ' The new bitmap takes the current iy by x.L size so that the charts fit. iF and iG are
        ' kept across resets.
        If a IsNot Nothing Then a.Dispose()
        a = New Bitmap(iy, x.L)
        K.Image = a
        iT = 0
        iO = 0
        UpdateStatus()
    End Sub

    Private Sub CheckTimeout()
        ' iW must be set when the run starts. Z is set here and never cleared here.
        If (DateTime.Now - iW > x.s) Then
            Z = True
            MessageBox.Show("Max timeout reached!", "Max timeout reached", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub SortPatterns()
        ' Shortest pattern first. OrderBy is stable, so patterns of equal length keep their order.
        [iF] = [iF].OrderBy(Function(ByVal reg As Regex) reg.ToString().Length).ToList()
    End Sub

    Private Sub BuildPatternList()
        Dim b As Object = New StringBuilder()
        TryCast(b, StringBuilder).AppendLine("Processing Text File")
        For Each current As Object In [iF]
            TryCast(b, StringBuilder).AppendLine(TryCast(current, Regex).ToString())
        Next
    End Sub

    Private Sub DrawPatternChart()
        Dim gfx As Graphics = Graphics.FromImage(a)
        Try
            gfx.Clear(Color.White)
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim num As Integer = x.L - 50
            Dim num2 As Integer = CInt(iy / CDbl([iF].Count + 1))
            Dim num3 As Integer = 10
            For Each item As Object In [iF]
                ' Every pattern bar has the same fixed height, half of the maximum.
                Dim num4 As Integer = num \ 2
                gfx.FillRectangle(Brushes.Orange, num3, x.L - num4, num2 - 5, num4)
                ' The label is at most 10 characters, and Math.Min keeps Substring in range for
                ' shorter patterns.
                gfx.DrawString(DirectCast(item, Regex).ToString().Substring(0, Math.Min(10, DirectCast(item, Regex).ToString().Length)), [is], Brushes.Black, CSng(num3), CSng(x.L - 20))
                num3 += num2
            Next
            gfx.DrawLine(Pens.Black, 0, x.L - num, iy, x.L - num)
            gfx.DrawLine(Pens.Black, 0, x.L, 0, x.L - num)
        Finally
            If gfx IsNot Nothing Then
                gfx.Dispose()
            End If
        End Try
        K.Image = a
    End Sub

End Class
