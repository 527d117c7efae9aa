' Scans a source file for simple text patterns and writes a plain-text summary report from inside
' a Windows Forms form. FindCodeSmells reads the whole file, cuts it into segments and returns one
' tuple per matched pattern, holding a label, a 1-based segment number and a marker string.
' WriteExtensionReport turns a dictionary of names and numbers into report text and writes it to
' disk. The two methods share no state and can be called in either order.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class Ry1e4D
    Inherits Form

    Private G As Button

#Region "Analisis Estatico Multi-Lenguaje"

    Private Const tk As Integer = 10
    Private Const ts As Integer = 12

    Private Function FindCodeSmells(filePath As String) As List(Of Tuple(Of String, Integer, String))

        Dim result = New List(Of Tuple(Of String, Integer, String))()
        Dim content As String = File.ReadAllText(filePath)
        ' The content is cut at each backslash character, not at line breaks, so a file with no
        ' backslashes yields one segment holding the whole text and every result gets number 1.
        Dim lines As String() = content.Split(New String() {"\"}, StringSplitOptions.None)
        Dim last As Integer = lines.Length - 1

        For i = 0 To last
            ' Each check runs independently, so one segment can add up to three tuples, each
            ' carrying i + 1 as its number.
            If lines(i).Contains("(") AndAlso lines(i).Contains("{") Then
                ' Tipo: clase anónima
                result.Add(New Tuple(Of String, Integer, String)(
                    "Poss. anon. class", i + 1, "("))
            End If
            '  ─── Constructor con lógica compleja ───
            If lines(i).Length > 100 AndAlso lines(i).Contains("this") Then
                result.Add(New Tuple(Of String, Integer, String)(
                        "Great constructor", i + 1, "this"))
            End If
            '  ─── Método muy largo (> 50 líneas) ───
            If Regex.IsMatch(lines(i), "") AndAlso lines(i).Split(New Char() {ControlChars.Cr}).Length > 50 Then
                ' Added when the segment splits into more than 50 pieces at carriage returns; for
                ' example, 51 CRLF-separated lines give 51 pieces.
                result.Add(New Tuple(Of String, Integer, String)(
                        "\", i + 1, "void"))
            End If
        Next

        Return result

    End Function

    Private Sub WriteExtensionReport(stats As Dictionary(Of String, Double), outputFolder As String)

        Dim report As New StringBuilder
        report.AppendLine("Extensiones más usadas en el proyecto:")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")
        report.AppendLine("")

        For Each entry In stats
            ' Path.GetFileName keeps only the last path component of each key, so "src/a.vb" is
            ' listed as "a.vb".
            report.AppendLine(String.Format("\", Path.GetFileName(entry.Key), entry.Value))
        Next

        If stats.Any() Then
            ' Runs only when at least one entry was appended; the header lines keep the length
            ' well above three, so the cut never goes negative.
            report.Length -= 3
        End If

        report.AppendLine()
        report.AppendLine("Notas:")
        report.AppendLine("Análisis estática simple basada en regex")
        report.AppendLine("")
        report.AppendLine("Ampliable añadiendo Tasks:")
        report.AppendLine("Conexión NET, Fetch SQL, llamadas Swagger, etc.")
        report.AppendLine("")

        ' File.WriteAllText creates or overwrites the file at the combined path in one step.
        Dim outputPath = Path.Combine(outputFolder, "") : File.WriteAllText(outputPath, report.ToString())

    End Sub

#End Region

    Private Structure Zx7g0H9
        Public H As String
        Public A As Integer
        Public v As String
        Public W As String
    End Structure

    Friend Class Zz98FpE : End Class
    Friend Class Az6s1H7 : End Class

End Class
