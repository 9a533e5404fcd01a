''' <summary>
''' Checks that each chart repaints when its data changes and stops repainting for items it no
''' longer holds. The five charts are shown on one form; each one's Invalidated event records the
''' chart that raised it, and each change is run in list order and checked alone. The entries share
''' data objects and build on each other: each item is added, changed, then removed or replaced, and
''' only then changed again, so reordering the list changes what each step tests.
''' </summary>
Public Class RepaintTests

    <Fact>
    Public Sub DataChangesRepaintTheShownCharts()
        Dim bar As New GBarChart, block As New GBlockChart, circle As New GCircleChart, circular As New GCircularChart, hexa As New GHexaChart
        Dim group As New GBarChartData With {.Values = {10}, .FillColors = {Color.Red}}
        Dim line As New NotificationLine
        Dim blockData As New GBlockChartData, circleData As New GCircleChartData, circularData As New GCircularChartData, hexaData As New GHexaChartData
        ' What changes, the chart that shows it, and whether the chart must repaint.
        Dim changes As New List(Of Tuple(Of String, Control, Action, Boolean)) From {
            Tuple.Create(Of String, Control, Action, Boolean)("bar group added", bar, Sub() bar.Data.Add(group), True),
            Tuple.Create(Of String, Control, Action, Boolean)("bar group changed", bar, Sub() group.BarSize = 8, True),
            Tuple.Create(Of String, Control, Action, Boolean)("bar group removed", bar, Sub() bar.Data.Remove(group), True),
            Tuple.Create(Of String, Control, Action, Boolean)("removed bar group changed", bar, Sub() group.BarSize = 9, False),
            Tuple.Create(Of String, Control, Action, Boolean)("notification line added", bar, Sub() bar.NotificationLines.Add(line), True),
            Tuple.Create(Of String, Control, Action, Boolean)("notification line changed", bar, Sub() line.Value = 12, True),
            Tuple.Create(Of String, Control, Action, Boolean)("notification lines cleared", bar, Sub() bar.NotificationLines.Clear(), True),
            Tuple.Create(Of String, Control, Action, Boolean)("cleared notification line changed", bar, Sub() line.Value = 13, False),
            Tuple.Create(Of String, Control, Action, Boolean)("block added", block, Sub() block.Data.Add(blockData), True),
            Tuple.Create(Of String, Control, Action, Boolean)("block changed", block, Sub() blockData.Value = 20, True),
            Tuple.Create(Of String, Control, Action, Boolean)("block removed", block, Sub() block.Data.RemoveAt(0), True),
            Tuple.Create(Of String, Control, Action, Boolean)("removed block changed", block, Sub() blockData.Value = 30, False),
            Tuple.Create(Of String, Control, Action, Boolean)("circle added", circle, Sub() circle.Data.Add(circleData), True),
            Tuple.Create(Of String, Control, Action, Boolean)("circle changed", circle, Sub() circleData.Value = 20, True),
            Tuple.Create(Of String, Control, Action, Boolean)("circle replaced", circle, Sub() circle.Data(0) = New GCircleChartData, True),
            Tuple.Create(Of String, Control, Action, Boolean)("replaced circle changed", circle, Sub() circleData.Value = 30, False),
            Tuple.Create(Of String, Control, Action, Boolean)("ring added", circular, Sub() circular.Data.Add(circularData), True),
            Tuple.Create(Of String, Control, Action, Boolean)("ring changed", circular, Sub() circularData.Value = 20, True),
            Tuple.Create(Of String, Control, Action, Boolean)("ring removed", circular, Sub() circular.Data.Remove(circularData), True),
            Tuple.Create(Of String, Control, Action, Boolean)("removed ring changed", circular, Sub() circularData.Value = 30, False),
            Tuple.Create(Of String, Control, Action, Boolean)("hexa data added", hexa, Sub() hexa.Data.Add(hexaData), True),
            Tuple.Create(Of String, Control, Action, Boolean)("hexa data removed", hexa, Sub() hexa.Data.Remove(hexaData), True)}

        Using form As New Form With {.ClientSize = New Size(800, 300)}
            Dim invalidated As New List(Of Object)
            For Each chart As Control In {bar, block, circle, circular, hexa}
                ' The offset is set before Add, so the charts sit at x 0, 150, 300, 450 and 600 on
                ' the 800 px form.
                chart.Left = form.Controls.Count * 150
                form.Controls.Add(chart)
                AddHandler chart.Invalidated, Sub(sender, e) invalidated.Add(sender)
            Next
            ' Showing the form and pumping its messages once lets the charts be created and
            ' painted before the first change, so the first paint is not counted against it.
            form.Show()
            Application.DoEvents()
            For Each change In changes
                ' Only the target chart is checked, so repaints of other charts in the same step
                ' neither pass nor fail the assertion.
                invalidated.Clear()
                change.Item3.Invoke()
                ' The message reads "did not repaint" when a needed repaint is missing, and
                ' "repainted" when a repaint that should not happen does.
                Assert.True(change.Item4 = invalidated.Contains(change.Item2), change.Item1 & If(change.Item4, " did not repaint", " repainted"))
            Next
        End Using
    End Sub

End Class
