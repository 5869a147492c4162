' Draws a scrolling line chart of timestamped values onto two bitmap layers of pbox. GenerateMesh
' paints the black background, dotted grid and frame into BackgroundImage, and GenerateReport
' paints the axis labels, the curve and a title line into Image. AddValue stores each value with
' the current time, widens MinValue/MaxValue to fit it and redraws only the report layer, while
' Load and Resize rebuild both layers. All drawing maps chart coordinates, measured up and right
' from the frame's bottom-left corner, through GraphPoint into bitmap pixels.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Graph
    ''' <summary>
    ''' Parallel arrays grown together by AddValue, so TimeValues(i) is when GraphValues(i) arrived;
    ''' CurvePath indexes both with the same index.
    ''' </summary>
    Dim GraphValues() As Double = {}
    Dim TimeValues() As Date = {}
    ''' <summary>
    ''' The plotted range; after the first value AddValue only widens it, never narrows it.
    ''' </summary>
    Dim MinValue As Double = 0
    Dim MaxValue As Double = 100
    ''' <summary>
    ''' Horizontal bands of the grid: 10 gives 9 inner lines and 11 Y labels.
    ''' </summary>
    Dim VerticalMeshResolution As Integer = 10
    Dim HorizontalMeshResolution As Integer = 12
    ''' <summary>
    ''' Pixels between consecutive samples on the curve.
    ''' </summary>
    Dim VerticalTab As Integer = 4
    Dim mFont As New System.Drawing.Font("Verdana", 8, FontStyle.Regular, GraphicsUnit.Point)
    Dim mFont2 As New System.Drawing.Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point)
    Dim Unit As String = "°C"
    Dim uTitle As String = ""
    Dim uGraphicMode As SmoothingMode = SmoothingMode.None
    Dim uCurveColor As Color = Color.Yellow
    Dim MinMaxChanges As Boolean = False
    ''' <summary>
    ''' Time span of the plotted samples, written by CurvePath and read by GenerateReport.
    ''' </summary>
    Dim DeltaTime As TimeSpan
    Private ReadOnly Property MarginTop() As Integer
        Get
            Return 10
        End Get
    End Property
    Private ReadOnly Property MarginLeft() As Integer
        Get
            ' Leaves room for the Y labels, which TextPathY starts 5 pixels from the bitmap's left
            ' edge.
            Return 44
        End Get
    End Property
    Private ReadOnly Property MarginBottom() As Integer
        Get
            Return 30
        End Get
    End Property
    Private ReadOnly Property MarginRight() As Integer
        Get
            Return 10
        End Get
    End Property
    ''' <summary>
    ''' The setters only store values; they take effect at the next redraw.
    ''' </summary>
    WriteOnly Property Title() As String
        Set(ByVal Value As String)
            uTitle = Value
        End Set
    End Property
    WriteOnly Property GraphicMode() As SmoothingMode
        Set(ByVal Value As SmoothingMode)
            uGraphicMode = Value
        End Set
    End Property
    WriteOnly Property CurveColor() As Color
        Set(ByVal Value As Color)
            uCurveColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Replaces BackgroundImage with a fresh bitmap at the current size, disposing the old one; the
    ''' caller must dispose the returned Graphics.
    ''' </summary>
    Private Function GraphMesh() As Graphics
        Dim bmp As Bitmap
        Dim g As Graphics
        bmp = New Bitmap(pbox.Width, pbox.Height)
        If pbox.BackgroundImage IsNot Nothing Then pbox.BackgroundImage.Dispose()
        pbox.BackgroundImage = bmp
        g = Graphics.FromImage(bmp)
        GraphMesh = g
    End Function
    Private Function GraphReport() As Graphics
        Dim bmp As Bitmap
        Dim g As Graphics
        bmp = New Bitmap(pbox.Width, pbox.Height)
        If pbox.Image IsNot Nothing Then pbox.Image.Dispose()
        pbox.Image = bmp
        g = Graphics.FromImage(bmp)
        GraphReport = g
    End Function
    ''' <summary>
    ''' Y grows upward: with pbox height 200, GraphPoint(0, 0) is (44, 170), the frame's bottom-left
    ''' corner.
    ''' </summary>
    Private Function GraphPoint(ByVal pX As Integer, ByVal pY As Integer) As PointF
        Dim iP As New PointF
        iP.X = MarginLeft + pX
        iP.Y = pbox.Height - MarginBottom - pY
        GraphPoint = iP
    End Function
    Private Function GraphFrame() As Rectangle
        Dim R As Rectangle
        R.X = MarginLeft
        R.Y = MarginTop
        R.Width = pbox.Width - MarginLeft - MarginRight
        R.Height = pbox.Height - MarginBottom - MarginTop
        GraphFrame = R
    End Function
    Private Sub Redraw()
        GenerateReport()
    End Sub
    Private Sub RedrawAll()
        GenerateMesh()
        GenerateReport()
    End Sub

    Private Sub GenerateReport()
        Dim g As Graphics
        g = GraphReport()
        g.SmoothingMode = uGraphicMode
        g.DrawPath(TextPen, TextPathY)
        ' Building the curve also sets DeltaTime, so it must come before the title text below.
        g.DrawPath(CurvePen, CurvePath)
        If GraphValues.Length > 0 Then
            Dim SY As String
            SY = uTitle & "  T = " & GraphValues(GraphValues.Length - 1).ToString("0.00") & Unit & "    dt = " & DeltaTime.Hours.ToString("00") & ":" & DeltaTime.Minutes.ToString("00") & ":" & DeltaTime.Seconds.ToString("00")
            g.DrawPath(TextPen, TextPathX(SY))
        End If
        g.Dispose()
    End Sub

    Private Sub GenerateMesh()
        Dim g As Graphics
        g = GraphMesh()
        With g
            .Clear(Color.Black)
            .SmoothingMode = uGraphicMode
            .DrawPath(GridsPen, HorizontalGridsPath)
            .DrawPath(GridsPen, VerticalGridsPath)
            .DrawPath(FramePen, FramePath)
        End With
        g.Dispose()
        g = Nothing
    End Sub
    Private Function HorizontalGridsPath() As GraphicsPath
        Dim mPath As New GraphicsPath
        Dim HeightStep As Integer
        Dim gFrame As Rectangle
        gFrame = GraphFrame()
        ' The Double quotient is rounded into an Integer; a 160-pixel frame gives lines at 16, 32,
        ' … 144, leaving the edges to the frame.
        HeightStep = gFrame.Height / VerticalMeshResolution
        For i As Integer = 1 To VerticalMeshResolution - 1
            mPath.AddLine(GraphPoint(0, (i * HeightStep)), GraphPoint(gFrame.Width, i * HeightStep))
            ' Closing each figure keeps DrawPath from joining one grid line to the next.
            mPath.CloseFigure()
        Next
        HorizontalGridsPath = mPath
    End Function
    Private Function VerticalGridsPath() As GraphicsPath
        Dim mPath As New Drawing2D.GraphicsPath
        Dim WidthStep As Integer
        Dim gFrame As Rectangle
        gFrame = GraphFrame()
        WidthStep = gFrame.Width / HorizontalMeshResolution
        For i As Integer = 1 To HorizontalMeshResolution - 1
            mPath.AddLine(GraphPoint(i * WidthStep, 0), GraphPoint(i * WidthStep, gFrame.Height))
            mPath.CloseFigure()
        Next
        VerticalGridsPath = mPath
    End Function
    Private Function FramePath() As Drawing2D.GraphicsPath
        Dim mPath As New Drawing2D.GraphicsPath
        mPath.AddRectangle(GraphFrame)
        FramePath = mPath
    End Function
    Private Function TextPathY() As Drawing2D.GraphicsPath
        Dim mPath As New Drawing2D.GraphicsPath
        Dim iP As New PointF
        Dim HeightStep As Integer
        HeightStep = GraphFrame.Height / VerticalMeshResolution
        Dim ValueStep As Double
        ValueStep = (MaxValue - MinValue) / VerticalMeshResolution
        Dim ValueText As Double
        For i As Integer = 0 To VerticalMeshResolution
            ' Raising y by half the font size plus 1 (5 pixels for size 8) lifts each label to sit
            ' near its grid line.
            iP = GraphPoint(0 - MarginLeft + 5, CInt(i * HeightStep + mFont.Size / 2 + 1))
            ' With MinValue 0 and MaxValue 26, labels run 0.0, 2.6, … 26.0 from bottom to top.
            ValueText = i * ValueStep + MinValue
            mPath.AddString(ValueText.ToString("0.0") & Unit, mFont.FontFamily, mFont.Style, mFont.Size, iP, StringFormat.GenericDefault)
        Next
        TextPathY = mPath
    End Function
    Private Function TextPathX(ByVal Text As String) As Drawing2D.GraphicsPath
        Dim mPath As New Drawing2D.GraphicsPath
        ' The offset works out to -9, putting the title's top 9 pixels below the frame's bottom
        ' edge.
        mPath.AddString(Text, mFont2.FontFamily, mFont2.Style, mFont2.Size, GraphPoint(0, -MarginBottom / 2 + mFont2.Size / 2), StringFormat.GenericDefault)
        TextPathX = mPath
    End Function
    Private Function CurvePath() As Drawing2D.GraphicsPath
        Dim mPath As New Drawing2D.GraphicsPath
        Dim gP, gP2 As New PointF
        Dim ValueStep As Double
        Dim PixelStep As Double
        Dim WidthStep As Integer
        WidthStep = VerticalTab
        ' A value maps to (v - MinValue) * PixelStep / ValueStep pixels: with range 0..26 and a
        ' 160-pixel frame, 13 maps to 13 * 16 / 2.6 = 80, halfway up.
        ValueStep = (MaxValue - MinValue) / VerticalMeshResolution
        PixelStep = GraphFrame.Height / VerticalMeshResolution
        If GraphValues.Length > 0 Then
            ' The frame holds CInt(width / VerticalTab) samples, 60 for a width of 240; while no
            ' more exist, all are drawn from x = 0, and a single value adds no segment.
            If GraphValues.Length <= CInt(GraphFrame.Width / VerticalTab) Then
                gP = GraphPoint(0, CInt((GraphValues(0) - MinValue) * PixelStep / ValueStep))
                DeltaTime = TimeValues(TimeValues.Length - 1).Subtract(TimeValues(0))
                For i As Integer = 1 To GraphValues.Length - 1
                    gP2 = GraphPoint(WidthStep, CInt((GraphValues(i) - MinValue) * PixelStep / ValueStep))
                    mPath.AddLine(gP, gP2)
                    gP = gP2
                    WidthStep = WidthStep + VerticalTab
                Next
            Else
                Dim StartStep As Integer
                ' Only the newest samples that fit are drawn: with 100 values and room for 60,
                ' StartStep is 40 and values 40 to 99 span x = 0 to 236, so the curve scrolls
                ' left.
                StartStep = GraphValues.Length - CInt(GraphFrame.Width / VerticalTab)
                gP = GraphPoint(0, CInt((GraphValues(StartStep) - MinValue) * PixelStep / ValueStep))
                DeltaTime = TimeValues(TimeValues.Length - 1).Subtract(TimeValues(StartStep))
                For i As Integer = StartStep + 1 To GraphValues.Length - 1
                    gP2 = GraphPoint(WidthStep, CInt((GraphValues(i) - MinValue) * PixelStep / ValueStep))
                    mPath.AddLine(gP, gP2)
                    gP = gP2
                    WidthStep = WidthStep + VerticalTab
                Next
            End If
        End If
        CurvePath = mPath
    End Function
    Private Function FramePen() As Pen
        Dim mPen As New Pen(Color.SaddleBrown, 2)
        mPen.DashStyle = Drawing2D.DashStyle.Solid
        FramePen = mPen
    End Function
    Private Function GridsPen() As Pen
        ' Alpha 30 keeps the grid faint against the black background.
        Dim mPen As New Pen(Color.FromArgb(30, Color.Silver))
        mPen.DashStyle = Drawing2D.DashStyle.Dot
        GridsPen = mPen
    End Function
    Private Function CurvePen() As Pen
        Dim mPen As New Pen(uCurveColor, 1)
        mPen.DashStyle = Drawing2D.DashStyle.Solid
        CurvePen = mPen
    End Function
    Private Function TextPen() As Pen
        Dim mPen As New Pen(Color.White, 0.5)
        mPen.DashStyle = Drawing2D.DashStyle.Solid
        TextPen = mPen
    End Function

    Sub AddValue(ByVal Value As Double)
        If GraphValues.Length > 0 Then
            ' Later values widen the range with 1 of headroom: after a first value of 20 (range
            ' 19..21), a 25 makes MaxValue 26.
            If Value > MaxValue Then
                MaxValue = Value + 1
            End If
            If Value < MinValue Then
                MinValue = Value - 1
                ' A minimum below 1 is clamped to 0 unless the value is negative, so MinValue is
                ' 0, at least 1, or below a negative value.
                If MinValue < 1 AndAlso Value >= 0 Then MinValue = 0
            End If
            Array.Resize(GraphValues, GraphValues.Length + 1)
            GraphValues(GraphValues.Length - 1) = Value
            Array.Resize(TimeValues, TimeValues.Length + 1)
            TimeValues(TimeValues.Length - 1) = Now
            ' Only the report layer is redrawn, since the grid does not depend on the values.
            Redraw()
        Else
            ' The first value sets a range of Value ± 1; 0.5 gives MaxValue 1.5 and MinValue 0
            ' after the clamp. No redraw happens here, so the curve first appears with the second
            ' value.
            MaxValue = Value + 1
            MinValue = Value - 1
            If MinValue < 1 AndAlso Value >= 0 Then MinValue = 0
            Array.Resize(GraphValues, GraphValues.Length + 1)
            GraphValues(GraphValues.Length - 1) = Value
            Array.Resize(TimeValues, TimeValues.Length + 1)
            TimeValues(TimeValues.Length - 1) = Now
        End If
    End Sub

    Private Sub Graph_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        RedrawAll()
    End Sub

    ''' <summary>
    ''' Both bitmaps are sized from pbox, so a resize must rebuild both layers.
    ''' </summary>
    Private Sub Graph_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        RedrawAll() 'generate mesh
    End Sub
End Class
