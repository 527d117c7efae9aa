Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class o2Q5JrR
    Inherits System.Windows.Forms.Form

    Private wordStats As List(Of UncoveredItem)

    Private weights As Dictionary(Of String, Integer)
    Private patterns As List(Of Regex)

    Private resetCount As Integer
    Private startTime As DateTime


    ''' <summary>
    ''' Returns the CoveredLines-to-Lines count ratio for key b, e.g. 3 over 12 gives 0.25; an unknown key or an
    ''' empty Lines gives 0 rather than dividing by zero.
    ''' </summary>
    Private Function GetWordRatio(ByVal b As String) As Double
        If (Not coverage.ContainsKey(b)) Then
            GetWordRatio = 0
        ElseIf (coverage(b).Lines.Count = 0) Then
            GetWordRatio = 0
        Else
            GetWordRatio = coverage(b).CoveredLines.Count / coverage(b).Lines.Count
        End If
    End Function

    Private Sub BuildLineReport()
        Dim b As Object = New StringBuilder()
        DirectCast(b, StringBuilder).AppendLine("Processing Text File")
        For Each entry As KeyValuePair(Of String, List(Of StopWord)) In wordsByFile
            For Each current As Object In entry.Value
                ' Line is 1-based, so Line - 1 lines are skipped; past the end of the file
                ' FirstOrDefault yields Nothing.
                Dim lineText As String = System.Linq.Enumerable.FirstOrDefault(Of String)(System.Linq.Enumerable.Skip(Of String)(File.ReadLines(entry.Key), TryCast(current, StopWord).Line - 1))
                TryCast(b, StringBuilder).AppendLine(String.Format("Stop Words: {0} {1} {2} => {3}", New Object() {Path.GetFileName(entry.Key), DirectCast(current, StopWord).Line, DirectCast(current, StopWord).IsProcessed, If(TryCast(current, StopWord).IsProcessed, "Processed", "Not Processed")}))
            Next
        Next
        ' The template is formatted in place, so the stored value is replaced by its result and
        ' the key must already exist.
        templates("Hidden Imperative Information") = String.Format(templates("Hidden Imperative Information"), CObj(DirectCast(b, StringBuilder).ToString()))
    End Sub

    Private Sub MarkProcessedLines()
        For Each entry As KeyValuePair(Of String, List(Of StopWord)) In wordsByFile
            For Each current As Object In entry.Value
                ' Keys take the form "path: line" and must match how weights is filled; a missing key
                ' or a zero count leaves IsProcessed unchanged, and it is never set back to False here.
                If weights.ContainsKey(String.Format("{0}: {1}", CObj(entry.Key), CObj(TryCast(current, StopWord).Line))) AndAlso weights(String.Format("{0}: {1}", CObj(entry.Key), CObj(TryCast(current, StopWord).Line))) > 0 Then
                    TryCast(current, StopWord).IsProcessed = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' One bar per file. Each slot is chartWidth / (files + 1) wide, e.g. 600 px with 5 files gives 100 px
    ''' slots holding 95 px bars.
    ''' </summary>
    Private Sub DrawFileChart()
        Dim gfx As Graphics = Graphics.FromImage(chartBitmap)
        Try
            gfx.Clear(Color.White)
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Bars are at most state.ChartHeight - 50 px tall, so the top axis always sits 50 px below the top
            ' edge.
            Dim num As Integer = state.ChartHeight - 50
            Dim num2 As Integer = CInt(chartWidth / CDbl(wordsByFile.Count + 1))
            Dim num3 As Integer = 10
            For Each entry As KeyValuePair(Of String, List(Of StopWord)) In wordsByFile
                Dim obj2 As Object = entry.Value.Where(Function(word) word.IsProcessed).Count()
                Dim count As Integer = entry.Value.Count
                Dim obj3 As Object = If(count > 0, obj2 / count, 0)
                Dim num4 As Integer = CInt(obj3 * num)
                gfx.FillRectangle(Brushes.Purple, num3, state.ChartHeight - num4, num2 - 5, num4)
                gfx.DrawString(Path.GetFileName(entry.Key), chartFont, Brushes.Black, CSng(num3), CSng(state.ChartHeight - 20))
                num3 += num2
            Next
            gfx.DrawLine(Pens.Black, 0, state.ChartHeight - num, chartWidth, state.ChartHeight - num)
            gfx.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - num)
        Finally
            If gfx IsNot Nothing Then
                gfx.Dispose()
            End If
        End Try
        ' The bitmap outlives the disposed Graphics and is replaced in ResetResults.
        chartPictureBox.Image = chartBitmap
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
                For Each entry As KeyValuePair(Of String, List(Of StopWord)) In wordsByFile
                    For Each current As Object In entry.Value
                        Dim lineText As String = System.Linq.Enumerable.FirstOrDefault(Of String)(System.Linq.Enumerable.Skip(Of String)(File.ReadLines(entry.Key), TryCast(current, StopWord).Line - 1)).Replace("Processed", "")
                        TryCast(writer, StreamWriter).WriteLine(String.Format("Stop Words: {0} {1} {2} => {3}", New Object() {Path.GetFileName(entry.Key), TryCast(current, StopWord).Line, DirectCast(current, StopWord).IsProcessed, If(TryCast(current, StopWord).IsProcessed, "Processed", "Not Processed")}))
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
        state.StatusLabel.Text = String.Format("Word Count: {0}, Red Word Total: {1}, Red Line Count: {2}", CObj(coverage.Count), CObj(resetCount), CObj(warningCount))
    End Sub

    Private Sub ResetResults()
        coverage.Clear()
        wordStats.Clear()
        wordsByFile.Clear()
        weights.Clear()
        regions.Clear()
        state.ResultsListBox.Items.Clear()
        ' The new bitmap takes the current chartWidth by state.ChartHeight size so that the charts
        ' fit. patterns and templates are kept across resets.
        If chartBitmap IsNot Nothing Then chartBitmap.Dispose()
        chartBitmap = New Bitmap(chartWidth, state.ChartHeight)
        chartPictureBox.Image = chartBitmap
        resetCount = 0
        warningCount = 0
        UpdateStatus()
    End Sub

    Private Sub CheckTimeout()
        ' startTime must be set when the run starts. stopRequested is set here and never cleared here.
        If (DateTime.Now - startTime > state.Timeout) Then
            stopRequested = True
            MessageBox.Show("Max timeout reached!", "Max timeout reached", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub SortPatterns()
        ' Shortest pattern first. OrderBy is stable, so patterns of equal length keep their order.
        patterns = patterns.OrderBy(Function(ByVal reg As Regex) reg.ToString().Length).ToList()
    End Sub

    Private Sub BuildPatternList()
        Dim b As Object = New StringBuilder()
        TryCast(b, StringBuilder).AppendLine("Processing Text File")
        For Each current As Object In patterns
            TryCast(b, StringBuilder).AppendLine(TryCast(current, Regex).ToString())
        Next
    End Sub

    Private Sub DrawPatternChart()
        Dim gfx As Graphics = Graphics.FromImage(chartBitmap)
        Try
            gfx.Clear(Color.White)
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim num As Integer = state.ChartHeight - 50
            Dim num2 As Integer = CInt(chartWidth / CDbl(patterns.Count + 1))
            Dim num3 As Integer = 10
            For Each item As Object In patterns
                ' Every pattern bar has the same fixed height, half of the maximum.
                Dim num4 As Integer = num \ 2
                gfx.FillRectangle(Brushes.Orange, num3, state.ChartHeight - num4, num2 - 5, num4)
                ' The label is at most 10 characters, and Math.Min keeps Substring in range for
                ' shorter patterns.
                gfx.DrawString(DirectCast(item, Regex).ToString().Substring(0, Math.Min(10, DirectCast(item, Regex).ToString().Length)), chartFont, Brushes.Black, CSng(num3), CSng(state.ChartHeight - 20))
                num3 += num2
            Next
            gfx.DrawLine(Pens.Black, 0, state.ChartHeight - num, chartWidth, state.ChartHeight - num)
            gfx.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - num)
        Finally
            If gfx IsNot Nothing Then
                gfx.Dispose()
            End If
        End Try
        chartPictureBox.Image = chartBitmap
    End Sub

End Class
