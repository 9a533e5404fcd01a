''' <summary>
''' Renders GListChart with four elements and reads a point inside each to check which are filled.
''' Gradient fill is turned off, so filled and empty elements take the two plain colours held in
''' Filled and Empty.
''' </summary>
Public Class GListChartTests

    Private Shared ReadOnly Filled As Color = Color.FromArgb(54, 116, 178)
    Private Shared ReadOnly Empty As Color = Color.FromArgb(78, 101, 119)

    <Fact>
    Public Sub FillsFromEitherEnd()
        ' Four elements, two a row, at x 2 and 14, y 0 and 12.
        Dim chart As New GListChart With {.Maximum = 4, .ElementsPerRow = 2, .Value = 1, .DrawGradientFillColor = False}
        ' Value 1 fills only the first element, at the top left.
        chart.FillDirection = GListChart.GraphFillDirection.TopToBottom
        Using bmp = Render(chart)
            AssertColor(Filled, bmp, 7, 5)
            AssertColor(Empty, bmp, 19, 5)
            AssertColor(Empty, bmp, 19, 17)
        End Using
        ' From the other end the single filled element is the last one, at the bottom right.
        chart.FillDirection = GListChart.GraphFillDirection.BottomToTop
        Using bmp = Render(chart)
            AssertColor(Empty, bmp, 7, 5)
            AssertColor(Empty, bmp, 7, 17)
            AssertColor(Filled, bmp, 19, 17)
        End Using
    End Sub

    <Fact>
    Public Sub EllipsesLeaveTheCornersEmpty()
        ' DrawRectangles off draws ellipses, so (2, 0), the first element's corner, stays
        ' background white even at full Value.
        Dim chart As New GListChart With {.BackColor = Color.White, .Maximum = 4, .ElementsPerRow = 2, .Value = 4, .DrawGradientFillColor = False, .DrawRectangles = False}
        Using bmp = Render(chart)
            AssertColor(Filled, bmp, 7, 5)
            AssertColor(Filled, bmp, 19, 17)
            AssertColor(Color.White, bmp, 2, 0)
        End Using
    End Sub

End Class
