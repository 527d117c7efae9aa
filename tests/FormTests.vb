''' <summary>
''' Tests the forms. One test runs the Ci76Wcy render loop on a background thread with console
''' output captured until it prints Presenting., then checks the first six printed stages. The other
''' shows and closes four forms in turn.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub RenderLoopPrintsTheStagesOfAWholeFrame()
        Dim original = Console.Out
        Dim output As New StringWriter()
        Dim failure As Exception = Nothing
        Dim failureBeforeStop As Exception = Nothing
        Dim renderer As New Ci76Wcy()
        Dim renderThread As New Threading.Thread(Sub()
                                                     Try
                                                         renderer.y1TJs9g()
                                                     Catch ex As Exception
                                                         failure = ex
                                                     End Try
                                                 End Sub) With {.IsBackground = True}
        ' Synchronized, since the render thread writes to the log while this thread reads it.
        Console.SetOut(TextWriter.Synchronized(output))
        Try
            renderThread.Start()
            Dim deadline = Date.Now.AddMinutes(3)
            While renderThread.IsAlive AndAlso Not output.ToString().Contains("Presenting.") AndAlso Date.Now < deadline
                Threading.Thread.Sleep(100)
            End While
        Finally
            ' Read before Abort, because the abort exception would land in the Catch above and
            ' overwrite failure.
            failureBeforeStop = failure
            If renderThread.IsAlive Then renderThread.Abort()
            renderThread.Join()
            Console.SetOut(original)
        End Try
        Assert.Null(failureBeforeStop)
        Assert.Equal({"Starting render loop.", "Rendering.", "Bloom post processing.", "Adding light bloom.", "Rendering.", "Presenting."},
                     output.ToString().Split({Environment.NewLine}, StringSplitOptions.None).Take(6))
    End Sub

    <Fact>
    Public Sub FormsOpenAndClose()
        For Each form As Form In {New Ci76Wcy(), New Ry1e4D(), New ReportForm(), New o2Q5JrR()}
            form.Show()
            Application.DoEvents()
            Assert.True(form.Visible)
            ' Closing a form shown modelessly disposes it, which the next assertion relies on.
            form.Close()
            Assert.True(form.IsDisposed)
        Next
    End Sub

End Class
