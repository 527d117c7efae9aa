Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Public Class o2Q5JrR
    Inherits Form

    Private i As Button
    Private u As Button
    Private J As TextBox
    Private K As PictureBox
    Private O As List(Of String)
    Private l As Dictionary(Of String, t9DGq38)
    Private uncoveredItems As List(Of q0E3Koe)
    Private R As Dictionary(Of String, List(Of Rn3o7W1))
    Private a As Bitmap
    Private p As FileSystemWatcher
    Private Z As Boolean
    Private iG As Dictionary(Of String, String)
    Private [iN] As Dictionary(Of String, g1Z7GbP)
    Private iy As Integer
    Private [is] As Font
    Private iO As Integer
    Private x As m8JYy64.q9JTs1y.e2M8WyJ.Jm52Czt

#Region "Utilities"

    ''' <summary>
    ''' This is a substring test, not an extension test, so names like "a.h.txt" or "b.cpp.bak" also
    ''' return True.
    ''' </summary>
    Private Function e8T6ByF(name As String) As Boolean
        If name.Contains(".h") Then Return True
        If name.Contains(".hpp") Then Return True
        Return name.Contains(".cpp")
    End Function

    Private Function f0MDc1z(line As String) As String
        ' Only quoted includes match, and the capture is non-greedy. `#include "util.h"` gives
        ' "util.h.vb", while an angle-bracket include gives an empty string.
        Dim match = Regex.Match(line, "#include ""(.*?)""")

        If match.Success Then
            Return String.Format("{0}.vb", match.Groups(1).Value, match.Groups(2).Value)
        Else
            Return String.Empty
        End If
    End Function

    Private Sub q3Z9GjY(fileName As String, lines As String())
        Dim currentRegion As String = String.Empty
        Dim startLine As Integer = 0
        Dim inRegion As Boolean = False

        Dim lastIndex As Integer = lines.Length - 1

        ' Line numbers are stored 1-based. Keys have the form "{file} : <{trimmed region line}> "
        ' with a trailing space, so an identical region line later in the same file replaces the
        ' earlier entry.
        For index = 0 To lastIndex
            Dim line = lines(index).Trim()

            If line.StartsWith("#region") OrElse line.StartsWith("#pragma region") Then
                currentRegion = line
                startLine = index + 1
                inRegion = True

                Dim item = New g1Z7GbP() With {.N = line, .J = startLine, .B = New List(Of Integer)()}

                [iN](String.Format("{0} : <{1}> ", fileName, line)) = item
                Continue For
            End If

            ' Only an end-of-region line closes the region, so "#endif" does not. A nested region
            ' moves recording to the inner key, and one end marker stops recording for both.
            If inRegion AndAlso (line.StartsWith("#pragma endregion") OrElse line.StartsWith("#endregion")) Then
                inRegion = False
                Continue For
            End If

            If inRegion AndAlso r4TXi1a(line) Then
                [iN](String.Format("{0} : <{1}> ", fileName, currentRegion)).B.Add(index + 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records every line of a region that is neither blank nor a comment.
    ''' </summary>
    Private Function r4TXi1a(line As String) As Boolean
        Return line <> String.Empty AndAlso Not line.StartsWith("//")
    End Function

#End Region

#Region "***** Update Text *****"

    Private Sub Ga3r8DM()
        Me.uncoveredItems.Clear()

        For Each entry In Me.l

            Dim fileKey As String = entry.Key
            Dim info = entry.Value

            For Each line In info.B

                If Not info.P.Contains(line) Then
                    uncoveredItems.Add(New q0E3Koe() With {.t = fileKey, .o = line, .i = String.Empty})
                End If
            Next

            ' References are reported only while R is checked, and only those whose B is False.
            If x.R.Checked Then
                For Each reference In info.Woerter
                    If Not reference.B Then
                        Dim detail As Object = New Object()
                        Me.uncoveredItems.Add(New q0E3Koe() With {.t = fileKey, .o = reference.J, .i = String.Format("`d1L2N7pd4WUds1s6Clx Viewで参照されている`dな7L4a8Z1G", detail)})
                    End If
                Next
            End If
        Next

        For Each entry In Me.iN
            Dim item = entry.Value
            ' After this, P holds the lines of B that were not in the old P. Later ratios from
            ' P.Count use that set.
            item.P = (From line In item.B Where Not item.P.Contains(line)).ToList()
        Next
    End Sub

    Private Sub Rd23Xgw(sender As Object, e As FileSystemEventArgs)
        Dim closure As New Dj5g3B8() With {.l = Me, .s = e}
        ' Watcher events arrive off the UI thread, so Invoke runs the handler on the form's thread
        ' and waits for it.
        Me.Invoke(New Callback(AddressOf closure.Xa5m6HS))
    End Sub

#End Region

#Region "***** Form状態管理 *****"

    Private Sub Fp5a3QZ(sender As Object, e As FormClosingEventArgs)
        ' Z is set before waiting, and Join gives the worker at most one second. Watcher events
        ' are turned off before Dispose.
        Me.Z = True
        If x.A IsNot Nothing Then

            If Me.x.A.IsAlive Then
                Me.x.A.Join(1000)
            End If
        End If

        Me.p.EnableRaisingEvents = False
        Me.p.Dispose()

        Me.a.Dispose()
    End Sub

#End Region

#Region "***** ツールチップ *****"

    Private Sub Me90EpC()
        Dim covered As Integer = 0
        Dim total As Integer = 0

        For Each entry As KeyValuePair(Of String, g1Z7GbP) In [iN]
            Dim item As g1Z7GbP = entry.Value
            covered = item.P.Count
            total = item.B.Count

            ' Integer / Integer gives a Double here, so 0 / 0 would be NaN without the guard.
            Dim ratio As Double = If(total > 0, covered / total, 0)
        Next
    End Sub

#End Region

#Region "***** Menuの表示設定 *****"

    Private Sub Wx9y1MZ()
        Dim text As StringBuilder = New StringBuilder()
        text.AppendLine("関数挿入率")

        For Each entry As KeyValuePair(Of String, g1Z7GbP) In Me.iN
            Dim item = entry.Value

            Dim ratio As Double = If(item.B.Count > 0, item.P.Count / item.B.Count, 0)
            text.AppendLine(String.Format("{0} 関数挿入率:{2:0.00%}", item.N, Path.GetFileName(item.A), ratio))
        Next

        ' iG must already hold "SummaryFormat" with a {0} slot for the text.
        Me.iG("Summary") = String.Format(Me.iG("SummaryFormat"), text.ToString())
    End Sub

    Private Function s2F9GqE(item As g1Z7GbP) As Double
        Dim ratio As Double = If(item.B.Count = 0, 0, item.P.Count / item.B.Count)
        Return ratio
    End Function

#End Region

#Region "***** Table Draw *****"

    Private Sub Ye43AzW()
        Using canvas As Graphics = Graphics.FromImage(Me.a)
            With canvas

                .Clear(Color.White)
                .SmoothingMode = SmoothingMode.AntiAlias

                Dim chartHeight As Integer = Me.x.L - 50
                ' Each bar gets iy / (count + 1) pixels, e.g. 600 / (5 + 1) = 100, and 95 of those
                ' are filled.
                Dim barWidth As Integer = CInt(Me.iy / (Me.iN.Count + 1))
                Dim barX As Integer = 10

                For Each entry As KeyValuePair(Of String, g1Z7GbP) In Me.iN

                    Dim item = entry.Value
                    Dim ratio = s2F9GqE(item)
                    ' With L = 250, chartHeight is 200, so a 0.5 ratio draws a 100 px bar up from
                    ' L.
                    Dim barHeight As Integer = CInt(ratio * chartHeight)
                    .FillRectangle(Brushes.Green, barX, Me.x.L - barHeight, barWidth - 5, barHeight)

                    .DrawString(item.N, Me.[is], Brushes.Black, barX, Me.x.L - 20)
                    barX += barWidth
                Next

                .DrawLine(Pens.Black, 0, Me.x.L - chartHeight, Me.iy, Me.x.L - chartHeight)

                .DrawLine(Pens.Black, 0, Me.x.L, 0, Me.x.L - chartHeight)
            End With
        End Using

        Me.K.Image = Me.a
    End Sub
#End Region

#Region "***** Title Control *****"

    Private Sub k3W5Fzm()
        Dim missing = (From item In Me.O
                       Where Not System.IO.File.Exists(item)).ToList()

        If missing.Any() Then
            ' iO only grows and is never reset here.
            Me.iO += missing.Count
        End If
    End Sub

    Private Sub Ap2c6Z3()
        Dim missing = (From item In x.Y
                       Where Not System.IO.File.Exists(item)).ToList()

        If missing.Any() Then
            Me.iO += missing.Count
        End If
    End Sub

#End Region

End Class
