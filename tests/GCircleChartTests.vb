Public Class GCircleChartTests

    Private Shared ReadOnly Blue As Color = Color.FromArgb(54, 116, 178)

    ''' <summary>
    ''' The leftmost x of the colour in row y, or -1.
    ''' </summary>
    Private Shared Function FirstX(bmp As Bitmap, y As Integer, color As Color) As Integer
        For x As Integer = 0 To bmp.Width - 1
            If bmp.GetPixel(x, y).ToArgb = color.ToArgb Then Return x
        Next
        Return -1
    End Function

    Private Shared Function NamedCircles() As GCircleChart
        Dim chart As New GCircleChart With {.BackColor = Color.White, .DrawDataNames = True}
        chart.Data.Add(New GCircleChartData With {.Name = "B", .Value = 80, .FillColor = Color.Orange, .LineColor = Color.Magenta, .NameForeColor = Color.Black})
        chart.Data.Add(New GCircleChartData With {.Name = "Small", .Value = 40, .LineColor = Color.Magenta, .NameForeColor = Color.Black})
        Return chart
    End Function

    <Fact>
    Public Sub DrawsTheCirclesAndANameLineForEach()
        Dim chart = NamedCircles()
        Dim nameWidth As Integer
        Using g = Graphics.FromImage(New Bitmap(1, 1))
            nameWidth = g.MeasureString("Small", chart.Font).ToSize.Width
        End Using
        ' Diameters 198 and 99. Rows of the name lines: the top edges at the bottom, the bottom
        ' edges at the top.
        Dim rows As New Dictionary(Of GCircleChart.GraphDataCirclesPosition, Integer()) From {
            {GCircleChart.GraphDataCirclesPosition.Bottom, {51, 150}},
            {GCircleChart.GraphDataCirclesPosition.Top, {199, 100}}}
        For Each position In rows
            chart.DataCirclesPosition = position.Key
            Dim big = position.Value(0), small = position.Value(1)
            Using bmp = Render(chart)
                ' The smaller circle lies over the bigger one.
                AssertColor(Blue, bmp, 125, small + If(big < small, 40, -40))
                AssertColor(Color.Orange, bmp, 125, 125 + If(big < small, -40, 40))
                ' Each line runs from the main circle's outline to the middle of its circle...
                Assert.InRange(FirstX(bmp, big, Color.Magenta), 25, 27)
                AssertColor(Color.Magenta, bmp, 124, big)
                Assert.NotEqual(Color.Magenta.ToArgb, bmp.GetPixel(126, big).ToArgb)
                ' ...or further right, where the name needs the room.
                Assert.Equal(nameWidth + 5, FirstX(bmp, small, Color.Magenta))
                AssertColor(Color.Magenta, bmp, 124, small)
                ' The names stand left of their lines.
                Assert.True(Inked(bmp, New Rectangle(0, small - 6, nameWidth, 12), Color.White) > 10)
                Assert.True(Inked(bmp, New Rectangle(10, big - 6, 12, 12), Color.White) > 5)
            End Using
        Next
        ' A circle at the Minimum has no size and touches the outline: its line is one pixel.
        chart.Data.Add(New GCircleChartData With {.Name = "Zero", .Value = 0, .LineColor = Color.Magenta})
        For Each row In {249, 1}
            chart.DataCirclesPosition = If(row = 1, GCircleChart.GraphDataCirclesPosition.Top, GCircleChart.GraphDataCirclesPosition.Bottom)
            Using bmp = Render(chart)
                AssertColor(Color.Magenta, bmp, 124, row)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub LeftAndRightDrawNoNames()
        Dim chart = NamedCircles()
        chart.DataCirclesPosition = GCircleChart.GraphDataCirclesPosition.Left
        Using bmp = Render(chart)
            AssertColor(Blue, bmp, 20, 125)
            AssertColor(Color.Orange, bmp, 140, 125)
            Assert.Equal(0, CountColor(bmp, New Rectangle(0, 0, 250, 250), Color.Magenta))
        End Using
        chart.DataCirclesPosition = GCircleChart.GraphDataCirclesPosition.Right
        Using bmp = Render(chart)
            AssertColor(Blue, bmp, 230, 125)
            AssertColor(Color.Orange, bmp, 110, 125)
            Assert.Equal(0, CountColor(bmp, New Rectangle(0, 0, 250, 250), Color.Magenta))
        End Using
    End Sub

End Class
