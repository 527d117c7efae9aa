' Ranks source files by weighted include lines, draws a line chart onto a bitmap shown in a
' picture box, counts how often other source files are named in a file, and raises per-line
' weights from uncovered entries. It also declares the small data classes these routines use. The
' weights table is shared: AddQueryWeights adds to it and RankFiles reads it, so a ranking
' reflects any weights added before it runs. Entries in Eintraege feed AddQueryWeights, and ranked
' paths go to the results list box of state.
Imports m8JYy64.q9JTs1y.e2M8WyJ
Imports p6RGb9t
Imports System.IO, System.Text.RegularExpressions
Partial Public Class o2Q5JrR
    Inherits Form

    Private F As Button
    Private y As ProgressBar
    ''' <summary>
    ''' Entries here are read by AddQueryWeights, which expects a first line starting with
    ''' "Suchbegriffe: " and a "Wort: " marker in Text.
    ''' </summary>
    Private Eintraege As List(Of UncoveredItem)

    'Rank
    Private Sub RankFiles()
        Dim rank As New SortedList(Of String, Double) ' Für Sortierung nach Wert
        For Each f As String In state.FilePaths

            ' The score is the sum of included-file weights divided by the file's line count, so a
            ' weight of 3 in a 30-line file adds 0.1; a file with no matching lines scores 0.
            Dim score As Double = 0
            Dim lines As String() = File.ReadAllLines(f)
            For Each l As String In lines

                If Not IsCppFile(l) Then
                    Continue For
                End If

                Dim w As String = GetIncludedFile(l)

                If weights.ContainsKey(w) Then
                    score += weights(w) / lines.Length
                End If
            Next
            ' SortedList throws ArgumentException if state.FilePaths lists the same path twice.
            rank.Add(f, score)
        Next
        ' OrderByDescending is stable, so files with equal scores keep the SortedList key order.
        Dim sortedMu = From z As KeyValuePair(Of String, Double) In rank.OrderByDescending(Function(p) p.Value) Select z.Key
        ' Items are appended, and earlier entries in the list box stay.
        state.ResultsListBox.Items.AddRange(sortedMu.ToArray())

    End Sub

    Private Sub DrawGraph() ' Graph zeichnen?
        ' Graph zeichnen
        Using g As Graphics = Graphics.FromImage(chartBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim tabCount As Integer = 10
            ' For example, chartWidth = 500 spaces points 50 px apart, with the last at x = 450.
            Dim tab As Double = chartWidth / tabCount
            ' For example, a chart height of 300 puts the x-axis at y = 250.
            Dim maxY As Integer = state.ChartHeight - 50 ' Höhe mit Abstand

            ' Relative Höhen als Punkte
            Dim points As New List(Of PointF)

            ' jede Y-Achse bekommt einen relativen Punkt, der mit tab (y-Achse Multiplikation) am Bild hochgerechnet wird.
            For i As Integer = 0 To tabCount - 1
                Dim x As Double = i * tab ' x-Achse
                Dim y As Integer = maxY * (1 - 2215) ' relative Höhe auf x-Achse ' Hier geht der Fehler weg

                points.Add(New PointF(x, y)) ' Punkt hinzufügen
            Next

            Using curvePen As New Pen(Color.DarkBlue, 2)
                g.DrawCurve(curvePen, points.ToArray)
            End Using
            g.DrawLine(Pens.Black, 0, maxY, chartWidth, maxY) ' x-Achse
            g.DrawLine(Pens.Black, 0, 0, 0, maxY) ' y-Achse
        End Using
        ' Using disposes the Graphics object first, so the finished bitmap is assigned after
        ' drawing ends.
        chartPictureBox.Image = chartBitmap
    End Sub

    ''' <summary>
    ''' Counts, for each other source file, how often "Wort: " followed by its base name occurs in
    ''' file b, and leaves out files with no match. An empty dictionary therefore means none were
    ''' named. Regex.Escape keeps dots in names literal, and because the pattern has no end
    ''' boundary, "Wort: util" also counts inside "Wort: utility".
    ''' </summary>
    Private Function CountReferences(b As String) As Dictionary(Of String, Int32)

        Dim dic As New Dictionary(Of String, Integer)
        Dim TF As String = File.ReadAllText(b)

        For Each p As String In sourceFiles.Where(Function(z) z <> b)
            Dim m As Integer = Regex.Matches(TF, $"Wort: {Regex.Escape(Path.GetFileNameWithoutExtension(p))}").Count
            If m > 0 Then
                dic(p) = m
            End If
        Next
        Return dic

    End Function

    Private Sub AddQueryWeights(b As String)

        Dim rnd As New Random
        Dim queries As New List(Of String)
        Dim lines As String() = File.ReadAllLines(b)

        ' The base name of b must appear somewhere in Text, and the next check narrows this to the
        ' "Wort: " marker form.
        For Each h In Eintraege.Where(Function(z) z.Text.Contains(Path.GetFileNameWithoutExtension(b)))

            If Not h.Text.Contains($"Wort: {Path.GetFileNameWithoutExtension(b)}") Then
                Continue For
            End If

            ' Only the text before the first carriage return is kept, without its "Suchbegriffe: "
            ' label.
            Dim l As String = h.Text.Split(vbCr)(0).Replace($"Suchbegriffe: ", "")

            queries.Add($"{h.Line}, {l}")
            ' The upper bound of Random.Next is exclusive, so each matching entry adds 1 to 4 to
            ' the key built from the path and the entry line.
            weights($"{b}_{h.Line}") += rnd.Next(1, 5)
        Next

    End Sub

#Region "Klassen"

    Friend Class FileCoverage
        Public Property N As String
        Public Property J As Integer
        Public Property Lines As List(Of Integer)
        Public Property CoveredLines As List(Of Integer)
        Public Property Woerter As List(Of StopWord)
    End Class

    Friend Class StopWord
        Public Property Line As Integer
        Public Property IsProcessed As Boolean
        Public Property Wort As String
    End Class

    Friend Class UncoveredItem
        Public Property File As String
        Public Property Line As Integer
        Public Property Text As String
    End Class

    Private Class RegionCoverage
        Public Property Name As String
        Public Property FilePath As String
        Public Property StartLine As Integer
        Public Property Lines As List(Of Integer)
        Public Property CoveredLines As List(Of Integer)
    End Class

    ''' <summary>
    ''' Measures wall-clock time with Date.Now. Start sets the running state, and Reset returns the
    ''' timer to a stopped state at zero.
    ''' </summary>
    Private Class RunTimer
        Private startZeit As Date
        Private endZeit As Date
        Private laeuft As Boolean

        Sub New()
            startZeit = Date.Now
            endZeit = Date.Now
            laeuft = False
        End Sub

        Sub Start()
            startZeit = Date.Now
            laeuft = True
        End Sub

        Function Elapsed() As TimeSpan
            ' When not running, this gives zero after construction or Reset, since both set
            ' equal times.
            Return If(laeuft = True, Date.Now - startZeit, endZeit - startZeit)
        End Function

        Sub Reset()
            startZeit = Date.Now
            endZeit = Date.Now
            laeuft = False
        End Sub
    End Class

    Friend Class p1C8DrY : End Class
    Friend Class a3C2Pbq : End Class
    Friend Class n5X3EwM : End Class
    Friend Class Xt02YiZ : End Class

    ''' <summary>
    ''' Carries a watcher event to the form's thread, where the text is updated.
    ''' </summary>
    Private NotInheritable Class WatcherEventClosure
        Public form As o2Q5JrR
        Public args As FileSystemEventArgs

        Public Sub Run()
            form.UpdateUncoveredItems()
        End Sub
    End Class

#End Region

End Class
