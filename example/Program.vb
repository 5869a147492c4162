' The example that hosts the Graph: it feeds the numbers of its command line, one a second.
Module Program
    Sub Main(ByVal Args As String())
        Dim Values As New Queue(Of Double)
        For Each Arg As String In Args
            ' The invariant culture makes a dot the decimal separator on any machine; an argument
            ' that is not a number throws before the window opens.
            Values.Enqueue(Double.Parse(Arg, CultureInfo.InvariantCulture))
        Next
        Dim Chart As New GraphicsTable.Graph With {.Dock = DockStyle.Fill, .Title = "Example", .CurveColor = Color.Lime, .GraphicMode = SmoothingMode.AntiAlias}
        Dim Window As New Form With {.Text = "GraphicsTable example", .ClientSize = New Size(480, 320)}
        Window.Controls.Add(Chart)
        ' The clock starts only when there are values, so Tick never dequeues from an empty queue.
        Dim Clock As New Timer With {.Interval = 1000, .Enabled = Values.Count > 0}
        AddHandler Clock.Tick, Sub()
                                   Chart.AddValue(Values.Dequeue())
                                   ' Stopping after the last value keeps the next Tick from
                                   ' calling Dequeue on an empty queue, which would throw.
                                   If Values.Count = 0 Then Clock.Stop()
                               End Sub
        Application.Run(Window)
    End Sub
End Module
