' Turns the form's runtime figures into paired outputs. Write methods dump figures to a text file
' at a given path. Draw methods paint a bar chart into the shared chartBitmap and hand it to
' chartPictureBox. Check methods add to warningCount when a condition holds. Every chart takes its
' sizes from state.ChartHeight and chartWidth and grows up from the bottom of the bitmap, so
' chartBitmap, chartFont and state must be set before any Draw call. The warnings chart and report
' show only the checks that ran before them.
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Public Class o2Q5JrR
    Inherits Form

    Private XItems As List(Of UncoveredItem)
    ''' <summary>
    ''' Its Length is compared with state.Limit by CheckStoredDataSize and DrawStoredChart, and
    ''' WriteStoredData writes its text out whole.
    ''' </summary>
    Private storedData As System.Text.StringBuilder
    Private reResetTotal As Double

    ''' <summary>
    ''' Writes a six-line summary of state fields and reResetTotal. The StreamWriter replaces any
    ''' file already at path. Any exception while opening or writing is caught and dropped, so a
    ''' failed write shows no message.
    ''' </summary>
    Private Sub WriteDataReport(ByVal path As String)
        Try
            Using StramFile As New StreamWriter(path)
                StramFile.WriteLine("Total Data Accessed")
                StramFile.WriteLine($"Requests Per Minute: {state.RequestsPerMinute}")
                StramFile.WriteLine($"Seconds Tester Informed Of: {state.Timeout.TotalSeconds}")
                StramFile.WriteLine($"Number Of Data Points Accessed: {state.Count}")
                StramFile.WriteLine($"Highest Response Time/Average Over Minute: {state.Limit}")
                StramFile.WriteLine($"Total ReResets:  {reResetTotal}")
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each check adds at most one to warningCount per call, and DrawEnumeratorCallsChart and
    ''' WriteEnumeratorCallsReport read that total.
    ''' </summary>
    Private Sub CheckNoControls()
        If Controls.Count = 0 Then
            warningCount += 1
        End If
    End Sub

    Private Sub EnumerateControls()
        Dim ctl As Object
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("Total Control Enumeration")
        For Each ctl In Controls
            ' A Control is listed by its Name. Anything else gets the text of NameOf(ctl), which
            ' is the literal "ctl".
            sb.AppendLine($"Control: {ctl.GetType.Name} {If(TypeOf ctl Is Control, DirectCast(ctl, Control).Name, NameOf(ctl))}")
        Next
    End Sub

    Private Sub DrawControlsChart()
        Dim maximumWidth As Integer
        Dim barWidth As Integer
        Dim Cotrl As Object

        ' All charts draw into the shared chartBitmap, so Clear wipes the previous chart and the
        ' last chart drawn is the one shown.
        Using g As Graphics = Graphics.FromImage(chartBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' Used as the tallest bar height in pixels, leaving a 50-pixel band at the top. With
            ' ChartHeight = 200 it is 150.
            maximumWidth = state.ChartHeight - 50
            ' The +1 keeps the divisor above zero when there are no controls. For example, chartWidth
            ' = 400 with 3 controls gives 100 per bar.
            barWidth = CInt(chartWidth / (Controls.Count + 1))

            Dim barHeight As Integer
            Dim PITA As Integer = 10

            For Each Cotrl In Controls
                ' Integer division gives every bar the same height, half of maximumWidth. With
                ' ChartHeight = 200 each bar is 75 pixels tall, so the chart shows only how many
                ' controls there are.
                barHeight = maximumWidth \ 2

                ' Each bar is 5 pixels narrower than its slot, which leaves a gap. PITA starts at
                ' 10 and moves right by barWidth per control.
                g.FillRectangle(Brushes.Pink, PITA, state.ChartHeight - barHeight, barWidth - 5, barHeight)
                ' The label is drawn after the bar and 20 pixels above the bottom, so it sits on
                ' top of the bar rather than under it.
                g.DrawString(Cotrl.GetType.Name, chartFont, Brushes.Black, PITA, state.ChartHeight - 20)

                PITA += barWidth
            Next

            ' The horizontal line marks the maximumWidth level, and the vertical line below
            ' spans from state.ChartHeight to that level at x = 0.
            g.DrawLine(Pens.Black, 0, state.ChartHeight - maximumWidth, chartWidth, state.ChartHeight - maximumWidth)
            g.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - maximumWidth)
        End Using

        chartPictureBox.Image = chartBitmap
    End Sub

    Private Sub WriteControlsReport(ByVal path As String)
        Dim Cotrl As Object

        Try
            Using StramOthr As New StreamWriter(path)
                StramOthr.WriteLine("Controls")
                For Each Cotrl In Controls
                    ' Uses the same per-control line format as EnumerateControls, but each line
                    ' goes straight to the file.
                    StramOthr.WriteLine($"Control: {Cotrl.GetType.Name} {If(TypeOf Cotrl Is Control, DirectCast(Cotrl, Control).Name, NameOf(Cotrl))}")
                Next
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckStoredDataSize()
        ' The comparison is strictly greater. With state.Limit = 200, a Length of 200 adds no
        ' warning and 201 adds one.
        If storedData.Length > state.Limit Then
            warningCount += 1
        End If
    End Sub

    Private Sub Unused1()

    End Sub

    Private Sub DrawStoredChart()
        Dim maximumWidth As Integer
        Dim barHeight As Integer

        Using g As Graphics = Graphics.FromImage(chartBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias

            maximumWidth = state.ChartHeight - 50
            ' "/" divides as Double before scaling, so the bar is the ratio of storedData.Length to state.Limit
            ' times maximumWidth. For example, 50 / 200 * 150 = 37.5, which CInt rounds to
            ' even, giving 38. A zero state.Limit gives Infinity or NaN, and CInt then throws.
            barHeight = CInt(storedData.Length / state.Limit * maximumWidth)

            ' The bar is a fixed 100 pixels wide at x = 10 and rises from the bottom edge of the
            ' bitmap.
            g.FillRectangle(Brushes.Teal, 10, state.ChartHeight - barHeight, 100, barHeight)

            g.DrawString("Stored", chartFont, Brushes.Black, 10, state.ChartHeight - 20)

            g.DrawLine(Pens.Black, 0, state.ChartHeight - maximumWidth, chartWidth, state.ChartHeight - maximumWidth)

            g.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - maximumWidth)
        End Using

        chartPictureBox.Image = chartBitmap
    End Sub

    Private Sub WriteStoredData(ByVal path As String)
        Try
            Using StramData As New StreamWriter(path)
                ' Write, not WriteLine, so the file holds exactly the builder's text with no extra
                ' line break.
                StramData.Write(storedData.ToString)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckResets()
        ' Any nonzero resetCount counts as a single warning, however large it is.
        If resetCount > 0 Then
            warningCount += 1
        End If
    End Sub

    Private Sub Unused2()

    End Sub

    Private Sub DrawResetsChart()
        Dim maximumWidth As Integer
        Dim barHeight As Integer

        Using g As Graphics = Graphics.FromImage(chartBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias

            maximumWidth = state.ChartHeight - 50
            ' Each reset adds 10 pixels, clamped to maximumWidth. For example, resetCount = 3 gives
            ' 30.
            barHeight = Math.Min(resetCount * 10, maximumWidth)

            g.FillRectangle(Brushes.Red, 10, state.ChartHeight - barHeight, 100, barHeight)

            g.DrawString("ReData", chartFont, Brushes.Black, 10, state.ChartHeight - 20)

            g.DrawLine(Pens.Black, 0, state.ChartHeight - maximumWidth, chartWidth, state.ChartHeight - maximumWidth)

            g.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - maximumWidth)
        End Using

        chartPictureBox.Image = chartBitmap
    End Sub

    Private Sub WriteResetsReport(ByVal path As String)
        Try
            Using StramTotl As New StreamWriter(path)
                ' Opening the writer replaces any earlier file at path, and errors are swallowed
                ' as in the other reports.
                StramTotl.WriteLine($"Total Resets: {resetCount}")
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckEnumeratorCalls()

    End Sub

    Private Sub Unused3()

    End Sub

    Private Sub DrawEnumeratorCallsChart()
        Dim maximumWidth As Integer
        Dim barHeight As Integer

        Using g As Graphics = Graphics.FromImage(chartBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias

            maximumWidth = state.ChartHeight - 50
            ' Uses ten pixels per warning, clamped as in the resets chart. Three warnings give 30,
            ' and with ChartHeight = 200 anything past 15 warnings stays at 150.
            barHeight = Math.Min(warningCount * 10, maximumWidth)

            g.FillRectangle(Brushes.Orange, 10, state.ChartHeight - barHeight, 100, barHeight)

            g.DrawString($"Total Control Object Bytes NOT Including String Builder?", chartFont, Brushes.Black, 10, state.ChartHeight - 20)

            g.DrawLine(Pens.Black, 0, state.ChartHeight - maximumWidth, chartWidth, state.ChartHeight - maximumWidth)

            g.DrawLine(Pens.Black, 0, state.ChartHeight, 0, state.ChartHeight - maximumWidth)
        End Using

        chartPictureBox.Image = chartBitmap
    End Sub

    Private Sub WriteEnumeratorCallsReport(ByVal path As String)
        Try
            Using StramTotl As New StreamWriter(path)
                ' Prints warningCount, the running total that the Check methods add to.
                StramTotl.WriteLine($"Total Calls Of Enumerator On Each Control: {warningCount}")
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
