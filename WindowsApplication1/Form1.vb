Public Class Form1

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetWaterMark(tbMax, "Maximum Value")
        SetWaterMark(tbMin, "Minimum Value")
        SetWaterMark(tbNewValue, "Value")
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        ' An empty box or one without a number adds nothing; the grey hint is not part of Text.
        If IsNumeric(tbNewValue.Text) Then GGraph1.AddValue(CSng(tbNewValue.Text))
    End Sub

    Private Sub btnSet_Click(sender As System.Object, e As System.EventArgs) Handles btnSet.Click
        ' Nothing is set unless both boxes hold a number.
        If Not (IsNumeric(tbMax.Text) AndAlso IsNumeric(tbMin.Text)) Then Return
        GGraph1.OverrideMaxValue = CSng(tbMax.Text)
        GGraph1.OverrideMinValue = CSng(tbMin.Text)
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
