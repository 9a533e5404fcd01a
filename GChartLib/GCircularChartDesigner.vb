' Hides five inherited Control properties from the design-time property grid by removing them
' before the base filter runs; GCircularChart uses this through its Designer attribute.
Imports System.Windows.Forms.Design

Public Class GCircularChartDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    Private ReadOnly Property HostControl() As GCircularChart
        Get
            Return DirectCast(Control, GCircularChart)
        End Get
    End Property

    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
        properties.Remove("BorderStyle")
        properties.Remove("RightToLeft")
        properties.Remove("Text")
        properties.Remove("BackgroundImage")
        properties.Remove("BackgroundImageLayout")
        MyBase.PostFilterProperties(properties)
    End Sub
End Class
