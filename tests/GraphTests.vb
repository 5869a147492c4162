' Each Graph here is 400 x 300, so its frame runs from (44, 10) to (390, 270): 346 px wide, 260 px high,
' 26 px a tenth of the range, and CInt(346 / 4) = 86 points fit.
Public Class GraphTests
    ' True where the colour stands within Radius px of (X, Y).
    Private Shared Function Has(ByVal Bmp As Bitmap, ByVal C As Color, ByVal X As Integer, ByVal Y As Integer, Optional ByVal Radius As Integer = 1) As Boolean
        For i As Integer = Math.Max(X - Radius, 0) To Math.Min(X + Radius, Bmp.Width - 1)
            For j As Integer = Math.Max(Y - Radius, 0) To Math.Min(Y + Radius, Bmp.Height - 1)
                If Bmp.GetPixel(i, j).ToArgb() = C.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Sub ShowsTheEmptyChartWhenShown()
        Dim Chart As New GraphicsTable.Graph With {.Dock = DockStyle.Fill}
        Dim Box As PictureBox = Chart.Controls(0)
        Using Window As New Form With {.ClientSize = New Size(400, 300)}
            Window.Controls.Add(Chart)
            Window.Show()
            Assert.Equal(New Size(400, 300), Box.BackgroundImage.Size)
            Assert.Equal(New Size(400, 300), Box.Image.Size)
            Assert.True(Has(Box.BackgroundImage, Color.SaddleBrown, 44, 140))
            Assert.True(Has(Box.Image, Color.White, 20, 270, 8))
            Assert.False(Has(Box.Image, Color.Yellow, 217, 140, 130))
            Assert.False(Has(Box.Image, Color.White, 217, 285, 14))
        End Using
    End Sub

    <Fact>
    Sub PlotsValuesAsTheyArrive()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(20)
        Chart.AddValue(22)
        ' The range is 19 .. 23: 20 stands 65 px and 22 stands 195 px above the frame's bottom.
        Assert.True(Has(Box.Image, Color.Yellow, 44, 205))
        Assert.True(Has(Box.Image, Color.Yellow, 48, 75))
        Assert.True(Has(Box.Image, Color.White, 100, 285, 10))
    End Sub

    <Fact>
    Sub ShowsANewCurveColorAtTheNextValue()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(20)
        Chart.AddValue(22)
        Chart.CurveColor = Color.Red
        Assert.False(Has(Box.Image, Color.Red, 46, 140, 70))
        Chart.AddValue(21)
        Assert.True(Has(Box.Image, Color.Red, 44, 205))
        Assert.True(Has(Box.Image, Color.Red, 52, 140))
    End Sub

    <Fact>
    Sub RedrawsAllAtANewSize()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(20)
        Chart.AddValue(22)
        Chart.Size = New Size(500, 350)
        Assert.Equal(New Size(500, 350), Box.BackgroundImage.Size)
        Assert.Equal(New Size(500, 350), Box.Image.Size)
        Assert.True(Has(Box.BackgroundImage, Color.SaddleBrown, 490, 150))
        Assert.False(Has(Box.BackgroundImage, Color.SaddleBrown, 390, 150))
        ' The frame is now 310 px high, so 22 stands 232 px above its bottom.
        Assert.True(Has(Box.Image, Color.Yellow, 48, 88))
    End Sub

    <Fact>
    Sub TheFirstValueSetsTheRangeAndDrawsNothing()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(20)
        Assert.False(Has(Box.Image, Color.White, 100, 285, 10))
        ' A negative first value keeps its range of -2 .. 0: -1 stands halfway up.
        Chart = New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Box = Chart.Controls(0)
        Chart.AddValue(-1)
        Chart.AddValue(-1)
        Assert.True(Has(Box.Image, Color.Yellow, 46, 140))
    End Sub

    <Fact>
    Sub AValueBelowWidensTheRangeAndAMinimumBelowOneBecomesZero()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(20)
        Chart.AddValue(10)
        ' The range is 9 .. 21: 10 stands 22 px above the frame's bottom.
        Assert.True(Has(Box.Image, Color.Yellow, 48, 248))
        Chart.AddValue(0.5)
        Chart.AddValue(0.5)
        ' The range is 0 .. 21, not -0.5 .. 21: 0.5 stands 6 px above the frame's bottom, not 12.
        Assert.True(Has(Box.Image, Color.Yellow, 56, 264))
        Assert.False(Has(Box.Image, Color.Yellow, 56, 258))
        ' A negative value is not clamped: the range is -10 .. 21, and -9 stands 8 px above the frame's bottom.
        Chart.AddValue(-9)
        Assert.True(Has(Box.Image, Color.Yellow, 60, 262))
    End Sub

    <Fact>
    Sub OnlyTheNewestValuesThatFitAreDrawn()
        Dim Chart As New GraphicsTable.Graph With {.Size = New Size(400, 300)}
        Dim Box As PictureBox = Chart.Controls(0)
        Chart.AddValue(90)
        For i As Integer = 1 To 86
            Chart.AddValue(10)
        Next
        ' The spike of 90 would stand at the left edge near the top; the 86 tens lie 3 px above the bottom.
        Assert.False(Has(Box.Image, Color.Yellow, 46, 130, 117))
        Assert.True(Has(Box.Image, Color.Yellow, 44, 267))
        Assert.True(Has(Box.Image, Color.Yellow, 384, 267))
    End Sub
End Class
