' Turns a set of files into report files in an output folder: a time-ordered list of their
' creation and last-write events, a findings listing, a per-file score, and two charts of those
' scores. Each writer builds its whole text in a StringBuilder and then writes it with
' File.WriteAllText, which replaces any existing file of that name. BuildTimeline's sorted entries
' feed WriteTimelineReport, and scores keyed by file path feed WriteRadarChart and WriteHeatmap.
Imports System.IO
Imports System.Text

Partial Public Class ReportForm
    Inherits Form
    ''' <summary>
    ''' titleTextBox supplies the heading text that WriteFindingsReport formats into its report.
    ''' </summary>
    Private inputTextBox, titleTextBox As TextBox
    ''' <summary>
    ''' In the heatmap this is the left and top margin, the x a new row restarts at, and the
    ''' vertical gap between rows.
    ''' </summary>
    Private Const CellSpacing As Integer = 10
    Private Const HeaderSize As Integer = 12
    ''' <summary>
    ''' Each file yields two entries, one at its creation time and one at its last-write time, so n
    ''' files give 2n entries.
    ''' </summary>
    Private Function BuildTimeline(files As IEnumerable(Of String)) As List(Of Tuple(Of String, DateTime, String))
        Dim entries As New List(Of Tuple(Of String, DateTime, String))
        For Each filePath As String In files
            Dim info = New FileInfo(filePath)
            entries.Add(New Tuple(Of String, DateTime, String)(filePath, info.CreationTime, "")) : entries.Add(New Tuple(Of String, DateTime, String)(filePath, info.LastWriteTime, ""))
        Next
        ' OrderBy is a stable sort, so when a file's two times are equal its creation entry stays
        ' ahead of its write entry.
        Return entries.OrderBy(Function(n) n.Item2).ToList()
    End Function
    Private Sub WriteTimelineReport(entries As List(Of Tuple(Of String, DateTime, String)), outputFolder As String)
        Dim report As New StringBuilder
        report.AppendLine("") : report.AppendLine("") : report.AppendLine("")
        report.AppendLine("") : report.AppendLine("") : report.AppendLine("") : report.AppendLine("")
        report.AppendLine("") : report.AppendLine("") : report.AppendLine("")
        report.AppendLine("") : report.AppendLine("")
        report.AppendLine("") : report.AppendLine("")
        ' Flipped after every entry, so the first, third and fifth entries take the first branch
        ' and the rest take the second.
        Dim isLeft As Boolean = True
        For Each entry As Tuple(Of String, DateTime, String) In entries
            Dim side As String
            If isLeft Then
                side = ""
            Else
                side = ""
            End If
            report.AppendLine(String.Format("", side))
            report.AppendLine("")
            report.AppendLine(String.Format("", entry.Item2))
            report.AppendLine(String.Format("", Path.GetFileName(entry.Item1), entry.Item3))
            report.AppendLine("")
            report.AppendLine("")
            isLeft = Not isLeft
        Next
        report.AppendLine("") : report.AppendLine("")
        File.WriteAllText(Path.Combine(outputFolder, ""), report.ToString)
    End Sub
    Private Sub WriteFindingsReport(findings As Dictionary(Of String, List(Of Tuple(Of String, String, String))), outputFolder As String)
        Dim report As New StringBuilder
        report.AppendLine("") : report.AppendLine("")
        report.AppendLine(String.Format("", Me.titleTextBox.Text))
        report.AppendLine("")
        report.AppendLine("")
        For Each category As KeyValuePair(Of String, List(Of Tuple(Of String, String, String))) In findings
            For Each finding As Tuple(Of String, String, String) In category.Value
                report.AppendLine(String.Format("", finding.Item3))
                ' ToLower uses the current culture.
                report.AppendLine(String.Format("", finding.Item2.ToLower()))
                report.AppendLine("" & finding.Item1)
                report.AppendLine("")
                report.AppendLine("")
                report.AppendLine("") : report.AppendLine()
            Next
        Next
        Dim reportPath = Path.Combine(outputFolder, "")
        File.WriteAllText(reportPath, report.ToString())
    End Sub
    Private Function CalculateScore(filePath As String) As Double
        Dim result As Double
        Dim metrics As Dictionary(Of String, Double)
        Dim issues As List(Of Tuple(Of String, Integer, String))
        ' Comment lines raise the score at half a point each, so 8 comment lines add 4.
        Dim bonus As Double = CountCommentLines(filePath)
        Dim score As Double = 100.0
        score -= metrics("") * 1.5
        score -= issues.Count * 5
        score += bonus * 0.5
        score -= metrics("") * 3
        ' Clamps the result to 0 through 100, so a raw 112 becomes 100 and a raw -20 becomes 0.
        result = Math.Max(0, Math.Min(100, score))
        Return result
    End Function
    ''' <summary>
    ''' Only lines whose first non-blank character is an apostrophe count, so a comment after code
    ''' on the same line is not counted.
    ''' </summary>
    Private Function CountCommentLines(filePath As String) As Double
        ' One point for each comment line of the file.
        Return File.ReadLines(filePath).Count(Function(line) line.TrimStart().StartsWith("'"))
    End Function
    Private Sub WriteRadarChart(scores As Dictionary(Of String, Double), outputFolder As String)
        Dim report As New StringBuilder() : report.AppendLine("")
        report.AppendLine("")
        ' With 4 scores the step is 90 degrees; with none, the Double division gives infinity and
        ' the loop below never runs.
        Dim radius As Double = 200 : Dim angleStep As Double = 360 / scores.Count
        Dim index = 0
        For Each item In scores
            ' Converts degrees to radians: with 4 scores, index 1 gives 90 degrees, or pi/2.
            Dim angle As Double = index * angleStep * Math.PI / 180
            ' Distance from the centre is proportional to the score, so a score of 50 at index 0
            ' lands at (100, 0), and its label at 1.2 times that, (120, 0).
            Dim x As Double = Math.Cos(angle) * (item.Value / 100 * radius)
            Dim y As Double = Math.Sin(angle) * (item.Value / 100 * radius)
            report.AppendLine(String.Format("", x, y))
            report.AppendLine(String.Format("", x * 1.2, y * 1.2, Path.GetFileName(item.Key), item.Value))
            index += 1
        Next
        report.AppendLine("")
        report.AppendLine("")
        Dim chartPath = Path.Combine(outputFolder, "")
        File.WriteAllText(chartPath, report.ToString())
    End Sub
    Private Sub WriteHeatmap(scores As Dictionary(Of String, Double), outputFolder As String)
        Dim report As New StringBuilder()
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        ' The column count is the rounded square root of the item count; 10 scores give CInt(3.16)
        ' = 3 columns, each 780 \ 3 = 260 wide, and an empty set still divides by 1.
        Dim cellWidth As Integer = 780 \ Math.Max(1, CInt(Math.Sqrt(scores.Count)))
        Dim cellHeight As Integer = 40
        Dim x As Integer = CellSpacing
        Dim y As Integer = CellSpacing
        For Each item In scores
            Dim intensity As Double = item.Value / 100
            report.AppendLine(String.Format("", x, y, cellWidth, cellHeight, intensity))
            report.AppendLine(String.Format("", x + 5, y + 25, Path.GetFileName(item.Key), item.Value))
            x += cellWidth
            ' With 260-wide cells x runs 10, 270, 530, then reaches 790, so the row wraps after
            ' three cells and y moves down 50.
            If x >= 790 Then
                x = CellSpacing
                y += (cellHeight + CellSpacing)
            End If
        Next
        report.AppendLine("")
        Dim heatmapPath = Path.Combine(outputFolder, "")
        File.WriteAllText(heatmapPath, report.ToString())
    End Sub
End Class
