Public Class GCircularChartTests

    Private Shared ReadOnly Blue As Color = Color.FromArgb(54, 116, 178)

    <Fact>
    Public Sub DrawsARingPerValueAndNamesThem()
        Dim chart As New GCircularChart With {.BackColor = Color.White}
        chart.Data.Add(New GCircularChartData With {.Name = "Quarter", .Value = 25, .FillColor = Color.Red})
        chart.Data.Add(New GCircularChartData With {.Name = "Half", .Value = 50})
        Using bmp = Render(chart)
            ' Rings 20 px wide around (80, 80): the first at radius 40 filled clockwise from the
            ' top for 90 degrees, the second at radius 60 for 180 degrees, the rest WhiteSmoke.
            AssertColor(Color.Red, bmp, 108, 52)
            AssertColor(Color.WhiteSmoke, bmp, 40, 80)
            AssertColor(Color.WhiteSmoke, bmp, 52, 108)
            AssertColor(Blue, bmp, 140, 80)
            AssertColor(Blue, bmp, 110, 132)
            AssertColor(Color.WhiteSmoke, bmp, 50, 132)
            ' Colour boxes of the names, at the ends of the lines from each ring's top.
            AssertColor(Color.Red, bmp, 168, 39)
            AssertColor(Blue, bmp, 168, 19)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutDataOnlyTheInnerCircleIsDrawn()
        Dim chart As New GCircularChart With {.BackColor = Color.White, .InnerCircleColor = Color.Red}
        Using bmp = Render(chart)
            AssertColor(Color.Red, bmp, 80, 80)
            AssertColor(Color.White, bmp, 20, 80)
        End Using
    End Sub

End Class
