Public Class GBlockChartTests

    Private Shared ReadOnly Blue As Color = Color.FromArgb(54, 116, 178)

    <Fact>
    Public Sub StacksShadedBlocksAndNamesThem()
        Dim chart As New GBlockChart With {.BackColor = Color.White, .ForeColor = Color.Black, .DrawDataNames = True}
        chart.Data.Add(New GBlockChartData With {.Name = "One", .Value = 10, .FillColor = Color.FromArgb(30, 100, 200)})
        chart.Data.Add(New GBlockChartData With {.Name = "Two", .Value = 30})
        Using bmp = Render(chart)
            ' 145 px shared 10 : 30 gives blocks of 36 and 109 px. The left face is 50 darker, a
            ' channel below zero mirrored; the right face 30 darker; the top plain.
            AssertColor(Color.FromArgb(20, 50, 150), bmp, 20, 145)
            AssertColor(Color.FromArgb(0, 70, 170), bmp, 45, 145)
            AssertColor(Color.FromArgb(4, 66, 128), bmp, 20, 80)
            AssertColor(Color.FromArgb(24, 86, 148), bmp, 45, 80)
            AssertColor(Blue, bmp, 32, 17)
            AssertColor(Color.White, bmp, 32, 5)
            ' Each name stands right of its block, after a box in the block's colour.
            AssertColor(Color.FromArgb(30, 100, 200), bmp, 79, 146)
            AssertColor(Blue, bmp, 79, 72)
            Assert.True(Inked(bmp, New Rectangle(87, 138, 40, 16), Color.White) > 10)
            Assert.True(Inked(bmp, New Rectangle(87, 64, 40, 16), Color.White) > 10)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAdjustingTheBlockFollowsTheFixedRange()
        Dim chart As New GBlockChart With {.BackColor = Color.White}
        chart.Data.Add(New GBlockChartData With {.Value = 0})
        Using bmp = Render(chart)
            ' A total of zero leaves the block without height.
            AssertColor(Color.White, bmp, 20, 150)
        End Using
        chart.Data(0).Value = 50
        Using bmp = Render(chart)
            ' Alone, the block takes all 155 px.
            AssertColor(Color.FromArgb(4, 66, 128), bmp, 20, 30)
        End Using
        chart.AdjustTotalValue = False
        Using bmp = Render(chart)
            ' 50 of 0 to 100 is 77 px, up to y 87.
            AssertColor(Color.FromArgb(4, 66, 128), bmp, 20, 95)
            AssertColor(Color.White, bmp, 20, 80)
        End Using
    End Sub

    <Fact>
    Public Sub NamesNeedAFixedBlockWidth()
        Dim chart As New GBlockChart With {.BackColor = Color.White, .ForeColor = Color.Magenta, .DrawDataNames = True, .DrawDataNamesBoxes = False}
        chart.Data.Add(New GBlockChartData With {.Name = "One", .Value = 10})
        Using bmp = Render(chart)
            Assert.True(CountColor(bmp, New Rectangle(0, 0, chart.Width, chart.Height), Color.Magenta) > 0)
        End Using
        chart.UseFixedBlockWidth = False
        Using bmp = Render(chart)
            Assert.Equal(0, CountColor(bmp, New Rectangle(0, 0, chart.Width, chart.Height), Color.Magenta))
        End Using
    End Sub

End Class
