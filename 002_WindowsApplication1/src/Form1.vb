Public Class Form1

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetWaterMark(tbMax, "Maximum Value")
        SetWaterMark(tbMin, "Minimum Value")
        SetWaterMark(tbNewValue, "Value")
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        ' CSng throws on an empty box, because the grey hint is not part of Text.
        GGraph1.AddValue(CSng(tbNewValue.Text))
    End Sub

    Private Sub btnSet_Click(sender As System.Object, e As System.EventArgs) Handles btnSet.Click
        ' CInt rounds to a whole number, so "2.5" becomes 2. If either box fails to convert, the
        ' Override flags below are not set.
        GGraph1.OverrideMaxValue = CInt(tbMax.Text)
        GGraph1.OverrideMinValue = CInt(tbMin.Text)
        GGraph1.OverrideMax = True
        GGraph1.OverrideMin = True
    End Sub

    Private Sub btnStyle_Click(sender As System.Object, e As System.EventArgs) Handles btnStyle.Click
        ' Any style other than Line switches to Line.
        If GGraph1.GraphStyle = GChartLib.GGraph.GraphStyles.Line Then
            GGraph1.GraphStyle = GChartLib.GGraph.GraphStyles.Bar
        Else
            GGraph1.GraphStyle = GChartLib.GGraph.GraphStyles.Line
        End If
    End Sub
End Class
