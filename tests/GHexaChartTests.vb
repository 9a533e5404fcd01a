Imports System.Drawing.Drawing2D
Imports System.Reflection

Public Class GHexaChartTests

    ''' <summary>
    ''' The text of the chart's tooltip while it shows, else Nothing.
    ''' </summary>
    Private Shared Function ToolTipText(chart As GHexaChart) As String
        ' Reads the chart's private tt field and then the ToolTip's private tooltip_window field;
        ' if either name is absent, GetField returns Nothing and the next call throws
        ' NullReferenceException.
        Dim tip = GetType(GHexaChart).GetField("tt", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chart)
        Dim window = CType(GetType(ToolTip).GetField("tooltip_window", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tip), Control)
        Return If(window.Visible, window.Text, Nothing)
    End Function

    ''' <summary>
    ''' The middle of legend entry i.
    ''' </summary>
    Private Shared Function Entry(chart As GHexaChart, i As Integer) As Point
        ' Legend rows are one Font.Height tall and start at y 106, so entry i is centred half a
        ' row below 106 + Height·i, at x 20.
        Return New Point(20, 106 + chart.Font.Height * i + chart.Font.Height \ 2)
    End Function

    <Fact>
    Public Sub DrawsTheDataSetsAndTheirLegend()
        Dim chart As New GHexaChart With {.BackColor = Color.White}
        chart.Data.Add(New GHexaChartData With {.Name = "Alpha", .Description = "The first set", .Values = {50, 50, 50, 50, 50, 50}, .FillColor = Color.Red, .BorderColor = Color.Red})
        chart.Data.Add(New GHexaChartData With {.Name = "Beta", .Description = "The second set", .Values = {0, 0, 100, 100, 0, 0}, .FillColor = Color.Lime, .BorderColor = Color.Lime})
        ' Shown comes before Render so that the chart sits in a shown window when its tooltip is
        ' asked to appear.
        Using form = Shown(chart), bmp = Render(chart)
            ' The hexagon's corners lie 50 px around (60, 53), the first at the top left. Alpha
            ' reaches half way to each, Beta to the two on the lower right.
            AssertColor(Color.FromArgb(200, 200, 200), bmp, 35, 10)
            AssertColor(Color.FromArgb(200, 200, 200), bmp, 10, 53)
            ' The right corner takes a colour other than the hexagon's grey, set by the chart
            ' itself.
            AssertColor(Color.FromArgb(24, 100, 175), bmp, 110, 53)
            AssertColor(Color.Red, bmp, 45, 60)
            AssertColor(Color.Lime, bmp, 88, 80)
            AssertColor(Color.White, bmp, 60, 20)
            ' The legend, in Data order, and the description of the entry under the mouse.
            AssertColor(Color.Red, bmp, 13, Entry(chart, 0).Y)
            AssertColor(Color.Lime, bmp, 13, Entry(chart, 1).Y)
            ' Hovering over a legend row shows the Description of the set in that row, not its
            ' Name.
            MoveMouse(chart, Entry(chart, 1).X, Entry(chart, 1).Y)
            Assert.Equal("The second set", ToolTipText(chart))
        End Using
    End Sub

    <Fact>
    Public Sub CornersFollowSideLengthAndGap()
        Dim chart As New GHexaChart With {.BackColor = Color.White, .HexagonColor = Color.Black, .HexagonSideLength = 40, .HexagonGap = 20, .DrawStructure = False, .DrawHexagonShadow = False}
        ' The leftmost corner sits at x 20, the gap; the centre lies at 20 + 40 = 60 across and at
        ' about 20 + 40·√3/2 ≈ 54.6, so 55, down.
        Using bmp = Render(chart)
            ' Around (60, 55), with the outline 5 px wide.
            For Each corner In {New Point(40, 20), New Point(80, 20), New Point(100, 55), New Point(80, 90), New Point(40, 90), New Point(20, 55)}
                AssertColor(Color.Black, bmp, corner.X, corner.Y)
            Next
            AssertColor(Color.White, bmp, 60, 55)
            ' These probes lie 4 px beyond the corners at x 20 and y 20, which is outside half of
            ' the 5 px outline.
            AssertColor(Color.White, bmp, 16, 55)
            AssertColor(Color.White, bmp, 60, 16)
        End Using
    End Sub

    <Fact>
    Public Sub FillsSolidWithAGradientOrHatched()
        Dim chart As New GHexaChart With {.BackColor = Color.White, .DrawStructure = False, .DrawDataBorders = False, .DrawDataPoints = False, .DrawDataShadow = False}
        Dim data As New GHexaChartData With {.Values = {100, 100, 100, 100, 100, 100}, .FillColor = Color.Red, .GradientColor = Color.Blue}
        chart.Data.Add(data)
        Using bmp = Render(chart)
            AssertColor(Color.Red, bmp, 60, 20)
            AssertColor(Color.Red, bmp, 60, 86)
        End Using
        ' With all six values at 100, the fill covers the whole hexagon, so (60, 20) lies near its
        ' top and (60, 86) near its bottom.
        data.UseGradient = True
        Using bmp = Render(chart)
            ' From FillColor at the top to GradientColor at the bottom.
            Assert.True(bmp.GetPixel(60, 20).R > 200 AndAlso bmp.GetPixel(60, 20).B < 55)
            Assert.True(bmp.GetPixel(60, 86).B > 200 AndAlso bmp.GetPixel(60, 86).R < 55)
        End Using
        ' UseGradient stays True, so the hatch takes precedence over the gradient for this render.
        data.UseFillStyle = True
        data.FillStyle = HatchStyle.Cross
        Using bmp = Render(chart)
            Dim middle As New Rectangle(50, 43, 20, 20)
            ' The 20 by 20 box holds 400 pixels; needing at least 40 of both red and white rules
            ' out a solid fill of either colour.
            Assert.InRange(CountColor(bmp, middle, Color.Red), 40, 360)
            Assert.InRange(CountColor(bmp, middle, Color.White), 40, 360)
        End Using
    End Sub

    <Fact>
    Public Sub ASetWithoutValuesKeepsItsLegendEntry()
        Dim chart As New GHexaChart With {.BackColor = Color.White, .DrawStructure = False, .DrawOuterPoints = False}
        ' Values is never set here, yet the set must draw nothing in the hexagon area while still
        ' keeping its legend row and hit box.
        chart.Data.Add(New GHexaChartData With {.Name = "Empty", .Description = "No values yet", .FillColor = Color.Red, .BorderColor = Color.Red, .PointColor = Color.Red})
        chart.Data.Add(New GHexaChartData With {.Name = "Full", .Description = "All values", .Values = {100, 100, 100, 100, 100, 100}, .FillColor = Color.Lime})
        ' The mouse can move over the chart before it first paints.
        MoveMouse(chart, 60, 53)
        Using form = Shown(chart), bmp = Render(chart)
            ' Rows 0 to 99 stop above the legend at y 106, so the red legend box is not counted.
            Assert.Equal(0, CountColor(bmp, New Rectangle(0, 0, 125, 100), Color.Red))
            AssertColor(Color.Lime, bmp, 60, 53)
            AssertColor(Color.Red, bmp, 13, Entry(chart, 0).Y)
            ' The hit boxes follow Data, and leaving one hides its description.
            MoveMouse(chart, Entry(chart, 0).X, Entry(chart, 0).Y)
            Assert.Equal("No values yet", ToolTipText(chart))
            ' At x 100 the mouse is still on the row's height but outside its hit box, which must
            ' hide the tooltip.
            MoveMouse(chart, 100, Entry(chart, 0).Y)
            Assert.Null(ToolTipText(chart))
            MoveMouse(chart, Entry(chart, 1).X, Entry(chart, 1).Y)
            Assert.Equal("All values", ToolTipText(chart))
        End Using
    End Sub

End Class
