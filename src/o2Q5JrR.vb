' A form tracks line coverage for source files and their regions. RecordRegions fills the shared
' regions dictionary from a file's lines. UpdateUncoveredItems rebuilds uncoveredItems from
' coverage and then rewrites each region's CoveredLines, which BuildSummary and DrawRegionChart
' later read as ratios. OnWatcherChanged runs file-system events on the form's thread.
' HandleFormClosing stops the worker thread and releases the watcher and the chart bitmap. Missing
' files from two path lists add to one shared warningCount.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Public Class o2Q5JrR
    Inherits Form

    Private i As Button
    Private u As Button
    Private J As TextBox
    Private chartPictureBox As PictureBox
    Private sourceFiles As List(Of String)
    Private coverage As Dictionary(Of String, FileCoverage)
    Private uncoveredItems As List(Of UncoveredItem)
    Private wordsByFile As Dictionary(Of String, List(Of StopWord))
    Private chartBitmap As Bitmap
    Private watcher As FileSystemWatcher
    Private stopRequested As Boolean
    Private templates As Dictionary(Of String, String)
    Private regions As Dictionary(Of String, RegionCoverage)
    Private chartWidth As Integer
    Private chartFont As Font
    Private warningCount As Integer
    Private state As m8JYy64.q9JTs1y.e2M8WyJ.ScanFormState

#Region "Utilities"

    ''' <summary>
    ''' The extensions are matched as substrings anywhere in the name rather than as endings, so
    ''' "page.html" returns True because it contains ".h".
    ''' </summary>
    Private Function IsCppFile(name As String) As Boolean
        If name.Contains(".h") Then Return True
        If name.Contains(".hpp") Then Return True
        Return name.Contains(".cpp")
    End Function

    ''' <summary>
    ''' Only the first quoted include on the line is read, and the lazy group stops at the first
    ''' closing quote. For example, #include "util.h" gives "util.h.vb". Angle-bracket includes and
    ''' non-matching lines give an empty string.
    ''' </summary>
    Private Function GetIncludedFile(line As String) As String
        Dim match = Regex.Match(line, "#include ""(.*?)""")

        If match.Success Then
            Return String.Format("{0}.vb", match.Groups(1).Value, match.Groups(2).Value)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Line numbers are stored 1-based, so for lines(0) = "#region A" and lines(1) = "x = 1",
    ''' StartLine is 1 and Lines is [2].
    ''' </summary>
    Private Sub RecordRegions(fileName As String, lines As String())
        Dim currentRegion As String = String.Empty
        Dim startLine As Integer = 0
        Dim inRegion As Boolean = False

        ' An empty array gives -1 here, so the loop body never runs and no region is added.
        Dim lastIndex As Integer = lines.Length - 1

        For index = 0 To lastIndex
            Dim line = lines(index).Trim()

            If line.StartsWith("#region") OrElse line.StartsWith("#pragma region") Then
                currentRegion = line
                startLine = index + 1
                inRegion = True

                Dim item = New RegionCoverage() With {.Name = line, .StartLine = startLine, .Lines = New List(Of Integer)()}

                ' The indexer assignment replaces any earlier region with the same header text in
                ' the same file. The key built at the Lines.Add call must match this format
                ' exactly, including the trailing space.
                regions(String.Format("{0} : <{1}> ", fileName, line)) = item
                Continue For
            End If

            ' Only an end-of-region line closes the region, so "#endif" does not. A nested region
            ' moves recording to the inner key, and one end marker stops recording for both.
            If inRegion AndAlso (line.StartsWith("#pragma endregion") OrElse line.StartsWith("#endregion")) Then
                inRegion = False
                Continue For
            End If

            If inRegion AndAlso IsRecordedLine(line) Then
                regions(String.Format("{0} : <{1}> ", fileName, currentRegion)).Lines.Add(index + 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records every line of a region that is neither blank nor a comment.
    ''' </summary>
    Private Function IsRecordedLine(line As String) As Boolean
        Return line <> String.Empty AndAlso Not line.StartsWith("//")
    End Function

#End Region

#Region "***** Update Text *****"

    Private Sub UpdateUncoveredItems()
        Me.uncoveredItems.Clear()

        For Each entry In Me.coverage

            Dim fileKey As String = entry.Key
            Dim info = entry.Value

            For Each line In info.Lines

                If Not info.CoveredLines.Contains(line) Then
                    uncoveredItems.Add(New UncoveredItem() With {.File = fileKey, .Line = line, .Text = String.Empty})
                End If
            Next

            ' References are reported only while OptionCheckBox is checked, and only unprocessed ones.
            If state.OptionCheckBox.Checked Then
                For Each reference In info.Woerter
                    If Not reference.IsProcessed Then
                        Dim detail As Object = New Object()
                        Me.uncoveredItems.Add(New UncoveredItem() With {.File = fileKey, .Line = reference.Line, .Text = String.Format("`d1L2N7pd4WUds1s6Clx Viewで参照されている`dな7L4a8Z1G", detail)})
                    End If
                Next
            End If
        Next

        For Each entry In Me.regions
            Dim item = entry.Value
            ' After this, CoveredLines holds the Lines that were not in the old CoveredLines. Later
            ' ratios use that set.
            item.CoveredLines = (From line In item.Lines Where Not item.CoveredLines.Contains(line)).ToList()
        Next
    End Sub

    ''' <summary>
    ''' FileSystemWatcher can raise events on a thread other than the UI thread. Invoke runs the
    ''' closure on the form's thread and blocks until it finishes.
    ''' </summary>
    Private Sub OnWatcherChanged(sender As Object, e As FileSystemEventArgs)
        Dim closure As New WatcherEventClosure() With {.form = Me, .args = e}
        Me.Invoke(New Callback(AddressOf closure.Run))
    End Sub

#End Region

#Region "***** Form状態管理 *****"

    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs)
        ' stopRequested is set before waiting, and Join gives the worker at most one second. Watcher events
        ' are turned off before Dispose.
        Me.stopRequested = True
        ' A null WorkerThread is skipped, so closing also works when no worker thread was created.
        If state.WorkerThread IsNot Nothing Then

            If Me.state.WorkerThread.IsAlive Then
                Me.state.WorkerThread.Join(1000)
            End If
        End If

        Me.watcher.EnableRaisingEvents = False
        Me.watcher.Dispose()

        Me.chartBitmap.Dispose()
    End Sub

#End Region

#Region "***** ツールチップ *****"

    Private Sub ComputeRegionRatios()
        Dim covered As Integer = 0
        Dim total As Integer = 0

        For Each entry As KeyValuePair(Of String, RegionCoverage) In regions
            Dim item As RegionCoverage = entry.Value
            covered = item.CoveredLines.Count
            total = item.Lines.Count

            Dim ratio As Double = If(total > 0, covered / total, 0)
        Next
    End Sub

#End Region

#Region "***** Menuの表示設定 *****"

    ''' <summary>
    ''' Each region adds one line with its ratio as a percentage to two decimals, e.g. 3 covered of
    ''' 4 lines gives "75.00%". A region with no lines shows "0.00%".
    ''' </summary>
    Private Sub BuildSummary()
        Dim text As StringBuilder = New StringBuilder()
        text.AppendLine("関数挿入率")

        For Each entry As KeyValuePair(Of String, RegionCoverage) In Me.regions
            Dim item = entry.Value

            Dim ratio As Double = If(item.Lines.Count > 0, item.CoveredLines.Count / item.Lines.Count, 0)
            text.AppendLine(String.Format("{0} 関数挿入率:{2:0.00%}", item.Name, Path.GetFileName(item.FilePath), ratio))
        Next

        ' templates must already hold "SummaryFormat" with a {0} slot for the text.
        Me.templates("Summary") = String.Format(Me.templates("SummaryFormat"), text.ToString())
    End Sub

    ''' <summary>
    ''' An empty Lines list returns 0 instead of dividing, since 0 / 0 in Double division would give
    ''' NaN.
    ''' </summary>
    Private Function GetRegionRatio(item As RegionCoverage) As Double
        Dim ratio As Double = If(item.Lines.Count = 0, 0, item.CoveredLines.Count / item.Lines.Count)
        Return ratio
    End Function

#End Region

#Region "***** Table Draw *****"

    ''' <summary>
    ''' Bars are drawn into the same chartBitmap on each call after clearing it to white. Bar height
    ''' is the ratio times ChartHeight - 50, so a 100% bar reaches y = 50. With ChartHeight 300, a
    ''' ratio of 0.4 gives a bar from y = 200 to y = 300.
    ''' </summary>
    Private Sub DrawRegionChart()
        Using canvas As Graphics = Graphics.FromImage(Me.chartBitmap)
            With canvas

                .Clear(Color.White)
                .SmoothingMode = SmoothingMode.AntiAlias

                Dim chartHeight As Integer = Me.state.ChartHeight - 50
                ' Each bar gets chartWidth / (count + 1) pixels, e.g. 600 / (5 + 1) = 100, and 95 of those
                ' are filled.
                Dim barWidth As Integer = CInt(Me.chartWidth / (Me.regions.Count + 1))
                Dim barX As Integer = 10

                For Each entry As KeyValuePair(Of String, RegionCoverage) In Me.regions

                    Dim item = entry.Value
                    Dim ratio = GetRegionRatio(item)
                    ' CInt rounds to the nearest integer, e.g. 0.333 × 250 = 83.25 becomes 83.
                    Dim barHeight As Integer = CInt(ratio * chartHeight)
                    .FillRectangle(Brushes.Green, barX, Me.state.ChartHeight - barHeight, barWidth - 5, barHeight)

                    ' Each label starts 20 pixels above ChartHeight at the bar's left edge, so it
                    ' is drawn over the lower part of its bar.
                    .DrawString(item.Name, Me.chartFont, Brushes.Black, barX, Me.state.ChartHeight - 20)
                    barX += barWidth
                Next

                ' This horizontal line marks the height a 100% bar reaches.
                .DrawLine(Pens.Black, 0, Me.state.ChartHeight - chartHeight, Me.chartWidth, Me.state.ChartHeight - chartHeight)

                ' The vertical axis runs at x = 0 from the chart's bottom up to the 100% line.
                .DrawLine(Pens.Black, 0, Me.state.ChartHeight, 0, Me.state.ChartHeight - chartHeight)
            End With
        End Using

        Me.chartPictureBox.Image = Me.chartBitmap
    End Sub
#End Region

#Region "***** Title Control *****"

    ''' <summary>
    ''' File.Exists also returns False for null or malformed paths and for paths it cannot access,
    ''' so these are counted as missing too.
    ''' </summary>
    Private Sub CountMissingFiles()
        Dim missing = (From item In Me.sourceFiles
                       Where Not System.IO.File.Exists(item)).ToList()

        If missing.Any() Then
            ' warningCount only grows and is never reset here.
            Me.warningCount += missing.Count
        End If
    End Sub

    ''' <summary>
    ''' This adds to the same counter as CountMissingFiles, so a missing path listed in both
    ''' sourceFiles and FilePaths is counted twice.
    ''' </summary>
    Private Sub CountMissingScanFiles()
        Dim missing = (From item In state.FilePaths
                       Where Not System.IO.File.Exists(item)).ToList()

        If missing.Any() Then
            Me.warningCount += missing.Count
        End If
    End Sub

#End Region

End Class
