' Trims the chart's design-time property list, removing six names after the base filtering.
' GBarChart declares its own BorderStyle, so its border choice is removed from the grid too and
' can only be set in code.
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Public Class GBarChartDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Private ReadOnly Property HostControl As GBarChart
        Get
            Return DirectCast(Me.Control, GBarChart)
        End Get
    End Property

    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
        properties.Remove("BackgroundImage")
        properties.Remove("BackgroundImageLayout")
        properties.Remove("BorderStyle")
        properties.Remove("RightToLeft")
        properties.Remove("Text")
        properties.Remove("ForeColor")
        MyBase.PostFilterProperties(properties)
    End Sub
End Class
