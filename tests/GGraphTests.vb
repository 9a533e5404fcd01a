''' <summary>
''' Renders GGraph instances built by Graph and reads pixels to check where the value scale puts
''' bars and lines. Every colour but the black border is red, blue or white, and the grid lines are
''' white, so a probe's colour shows whether it hit the fill, the single-value line or the
''' background. Probes sit a few pixels either side of each expected edge to allow for rounding.
''' </summary>
Public Class GGraphTests

    ''' <summary>
    ''' A graph whose scale runs over 100 px, drawn in plain colours on white.
    ''' </summary>
    Private Shared Function Graph(style As GGraph.GraphStyles, ParamArray values As Single()) As GGraph
        Return New GGraph With {.Size = New Size(100, 101), .BackColor = Color.White, .GraphStyle = style, .Values = values,
                                .GraphFillColor = Color.Red, .GraphLineColor = Color.Red, .SingleLineGraphColor = Color.Blue,
                                .HorizontalLineColor = Color.White, .VerticalLineColor = Color.White, .BorderColor = Color.Black}
    End Function

    <Fact>
    Public Sub TheScaleSpansTheValuesUnlessOverridden()
        ' Without overrides the scale runs from the lowest value to the highest, 20 to 40, so the
        ' first bar has no height and the second reaches the top.
        Dim chart = Graph(GGraph.GraphStyles.Bar, 20, 40)
        Using bmp = Render(chart)
            AssertColor(Color.White, bmp, 25, 95)
            AssertColor(Color.Red, bmp, 75, 5)
        End Using
        ' Only the top of the scale moves here; the bottom stays at the lowest value, 20.
        chart.OverrideMax = True
        chart.OverrideMaxValue = 80
        Using bmp = Render(chart)
            ' 40 on 20 to 80 stands at y 67.
            AssertColor(Color.White, bmp, 75, 64)
            AssertColor(Color.Red, bmp, 75, 70)
            AssertColor(Color.White, bmp, 25, 95)
        End Using
        ' OverrideMinValue is never set, so its default gives the bottom of the scale.
        chart.OverrideMin = True
        Using bmp = Render(chart)
            ' On 0 to 80: 40 at y 50, 20 at y 75.
            AssertColor(Color.White, bmp, 75, 47)
            AssertColor(Color.Red, bmp, 75, 53)
            AssertColor(Color.White, bmp, 25, 72)
            AssertColor(Color.Red, bmp, 25, 78)
        End Using
    End Sub

    <Fact>
    Public Sub ASingleValueIsALineAcross()
        Dim chart = Graph(GGraph.GraphStyles.Line, 25)
        ' With both overrides at their default values, 25 lands at y 75: 100 - 25, a 0 to 100
        ' scale over the 100 px.
        chart.OverrideMax = True
        chart.OverrideMin = True
        Using bmp = Render(chart)
            AssertColor(Color.Blue, bmp, 3, 75)
            AssertColor(Color.Blue, bmp, 96, 75)
            ' A single value is drawn only in SingleLineGraphColor, with no red fill or red line
            ' inside the frame.
            Assert.Equal(0, CountColor(bmp, New Rectangle(1, 1, 98, 99), Color.Red))
        End Using
    End Sub

    <Fact>
    Public Sub AScaleWithoutRangeDrawsAtMidHeight()
        ' Equal values leave the scale with no range; the line and the fill below it are both red.
        Dim chart = Graph(GGraph.GraphStyles.Line, 5, 5, 5)
        Using bmp = Render(chart)
            AssertColor(Color.Red, bmp, 50, 50)
            AssertColor(Color.Red, bmp, 50, 80)
            AssertColor(Color.White, bmp, 50, 45)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutValuesOnlyTheFrameIsDrawnAndNothingHovers()
        Dim chart = Graph(GGraph.GraphStyles.Line)
        MoveMouse(chart, 50, 50)
        Using bmp = Render(chart)
            AssertColor(Color.Black, bmp, 0, 50)
            AssertColor(Color.Black, bmp, 50, 100)
            ' The 98 by 99 interior must stay white in all 9702 pixels, with no hover mark from
            ' the earlier mouse move.
            Assert.Equal(98 * 99, CountColor(bmp, New Rectangle(1, 1, 98, 99), Color.White))
        End Using
    End Sub

End Class
