''' <summary>
''' Builds GBarChart instances on a white background, renders them to bitmaps and checks single
''' pixels against expected colours. The tests cover grouped bars with a notification line, bars
''' scaled to the data total, horizontal lines lying behind or over the bars, and the edges each
''' border style draws. TwoGroups supplies a shared layout: two groups, 10 and 20 in red and blue,
''' then 30 in lime. Coordinates such as the first bar's top at y 123 therefore recur across tests.
''' Wherever a test samples exact pixels, gradients are switched off so the colours are solid.
''' </summary>
Public Class GBarChartTests

    ''' <summary>
    ''' Returns a new chart on every call, so each test can change it freely.
    ''' </summary>
    Private Shared Function TwoGroups() As GBarChart
        Dim chart As New GBarChart With {.BackColor = Color.White}
        chart.Data.Add(New GBarChartData With {.Values = {10, 20}, .FillColors = {Color.Red, Color.Blue}})
        chart.Data.Add(New GBarChartData With {.Values = {30}, .FillColors = {Color.Lime}})
        Return chart
    End Function

    <Fact>
    Public Sub DrawsTheBarsOfEachGroupAndANotificationLine()
        Dim chart = TwoGroups()
        ' DrawGradient False keeps the line one solid colour for exact pixel checks.
        chart.NotificationLines.Add(New NotificationLine With {.Name = "Limit", .Value = 25, .LineColor = Color.Magenta, .DrawGradient = False})
        Using bmp = Render(chart)
            ' Height 165 over the scale 0 to 40: bars of 41, 82 and 123 px, groups 20 px apart.
            AssertColor(Color.Red, bmp, 23, 130)
            AssertColor(Color.White, bmp, 23, 118)
            AssertColor(Color.Blue, bmp, 27, 90)
            AssertColor(Color.White, bmp, 29, 78)
            AssertColor(Color.White, bmp, 52, 50)
            AssertColor(Color.Lime, bmp, 53, 50)
            AssertColor(Color.White, bmp, 55, 36)
            ' The line at 25 crosses the third bar.
            AssertColor(Color.Magenta, bmp, 55, 61)
            AssertColor(Color.Magenta, bmp, 100, 61)
            AssertColor(Color.White, bmp, 100, 64)
        End Using
    End Sub

    <Fact>
    Public Sub AdjustTotalValueScalesBarsToTheTotalButNotTheLines()
        Dim chart As New GBarChart With {.BackColor = Color.White, .AdjustTotalValue = True}
        chart.Data.Add(New GBarChartData With {.Values = {5, 15}, .FillColors = {Color.Red, Color.Blue}})
        chart.NotificationLines.Add(New NotificationLine With {.Name = "", .Value = 20, .LineColor = Color.Magenta, .DrawGradient = False, .DrawColorBox = False})
        Using bmp = Render(chart)
            ' 5 of 20 is a quarter of 165 px; on the fixed scale 0 to 40 it would be 20 px.
            AssertColor(Color.Red, bmp, 23, 126)
            AssertColor(Color.White, bmp, 23, 121)
            ' The line at 20 still sits at half of the fixed 0 to 40 scale, about y 82, while the
            ' bars are scaled to the total.
            AssertColor(Color.Magenta, bmp, 80, 82)
        End Using
        chart.AdjustTotalValue = False
        Using bmp = Render(chart)
            ' Without adjusting, 5 on the scale 0 to 40 is about 20 px tall, so y 126 is
            ' background and y 150 is red.
            AssertColor(Color.White, bmp, 23, 126)
            AssertColor(Color.Red, bmp, 23, 150)
        End Using
        ' A total of zero leaves the bars without height.
        chart.AdjustTotalValue = True
        chart.Data(0).Values = {0, 0}
        Using bmp = Render(chart)
            AssertColor(Color.White, bmp, 23, 150)
        End Using
    End Sub

    <Fact>
    Public Sub HorizontalLinesGoBehindOrOverTheBars()
        Dim chart = TwoGroups()
        ' Plain black lines without a gradient make the layering visible in a single pixel.
        chart.HorizontalLinesColor = Color.Black
        chart.DrawGradientHorizontalLines = False
        Using bmp = Render(chart)
            ' The line at the first bar's top, y 123, crosses the second bar.
            AssertColor(Color.Black, bmp, 150, 123)
            AssertColor(Color.Blue, bmp, 29, 123)
        End Using
        ' Drawn over the data, the same line now covers the blue bar at y 123.
        chart.DrawLinesBehindData = False
        Using bmp = Render(chart)
            AssertColor(Color.Black, bmp, 29, 123)
        End Using
    End Sub

    <Fact>
    Public Sub BorderStyleChoosesTheEdges()
        Dim chart As New GBarChart With {.BackColor = Color.White, .GraphLineColor = Color.Black}
        ' For each style, the expected colours at the left edge, the bottom row and the right
        ' edge.
        Dim expected As New Dictionary(Of GBarChart.GraphBorderStyle, Color()) From {
            {GBarChart.GraphBorderStyle.LeftAndBottom, {Color.Black, Color.Black, Color.White}},
            {GBarChart.GraphBorderStyle.Bottom, {Color.White, Color.Black, Color.White}},
            {GBarChart.GraphBorderStyle.Full, {Color.Black, Color.Black, Color.Black}},
            {GBarChart.GraphBorderStyle.None, {Color.White, Color.White, Color.White}}}
        For Each style In expected
            chart.BorderStyle = style.Key
            Using bmp = Render(chart)
                ' The full frame is sampled at x 0, the other styles at x 1.
                Dim left = If(style.Key = GBarChart.GraphBorderStyle.Full, 0, 1)
                AssertColor(style.Value(0), bmp, left, 80)
                ' y 164 is the bottom row of the 165 px tall chart.
                AssertColor(style.Value(1), bmp, 90, 164)
                AssertColor(style.Value(2), bmp, 184, 80)
            End Using
        Next
    End Sub

End Class
