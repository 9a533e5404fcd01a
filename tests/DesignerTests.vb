Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Public Class DesignerTests

    <Fact>
    Public Sub EachDesignerHidesOnlyWhatItsChartIgnores()
        ' Properties that every designer must remove, whatever its chart.
        Dim common = {"BackgroundImage", "BackgroundImageLayout", "RightToLeft", "Text"}
        ' Each case pairs a designer with its chart, the further properties it must remove and the
        ' properties it must keep.
        Dim cases As New List(Of Tuple(Of ControlDesigner, Control, String(), String())) From {
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GBarChartDesigner, New GBarChart, {"ForeColor"}, {"Font", "Data"}),
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GBlockChartDesigner, New GBlockChart, {}, {"ForeColor", "Font", "Data"}),
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GCircleChartDesigner, New GCircleChart, {"ForeColor"}, {"Font", "Data"}),
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GCircularChartDesigner, New GCircularChart, {}, {"ForeColor", "Font", "Data"}),
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GHexaChartDesigner, New GHexaChart, {}, {"ForeColor", "Font", "Data"}),
            Tuple.Create(Of ControlDesigner, Control, String(), String())(New GListChartDesigner, New GListChart, {"ForeColor", "Font"}, {"Value"})}
        For Each c In cases
            ' PostFilterProperties edits a dictionary of descriptors keyed by property name in
            ' place, so the chart's full set is loaded into a Hashtable first.
            Dim properties As New Hashtable
            For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(c.Item2)
                properties(p.Name) = p
            Next
            CType(c.Item1, IDesignerFilter).PostFilterProperties(properties)
            ' After filtering, every common name and every case-specific name must be gone.
            For Each name In common.Concat(c.Item3)
                Assert.False(properties.Contains(name), c.Item2.GetType.Name & " still lists " & name)
            Next
            ' The kept names catch a designer that removes too much.
            For Each name In c.Item4
                Assert.True(properties.Contains(name), c.Item2.GetType.Name & " lost " & name)
            Next
        Next
    End Sub

    <Fact>
    Public Sub EachChartFindsItsToolboxBitmap()
        For Each chart In {GetType(GBarChart), GetType(GBlockChart), GetType(GCircleChart), GetType(GCircularChart), GetType(GHexaChart), GetType(GListChart)}
            ' The ToolboxBitmapAttribute is read through TypeDescriptor, and GetImage loads the
            ' image for that chart type. Each image must exist at the toolbox size of 16 by 16.
            Dim attribute = CType(TypeDescriptor.GetAttributes(chart)(GetType(ToolboxBitmapAttribute)), ToolboxBitmapAttribute)
            Dim image = attribute.GetImage(chart)
            Assert.True(image IsNot Nothing, chart.Name & " has no toolbox bitmap")
            Assert.Equal(New Size(16, 16), image.Size)
        Next
    End Sub

End Class
