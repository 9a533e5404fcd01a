' Designer for GBlockChart that removes the background image, border, right-to-left and text
' entries from the properties the design surface offers for the chart.
Imports System.Windows.Forms.Design
Imports System.Windows.Forms

Public Class GBlockChartDesigner
    Inherits ControlDesigner

    Private ReadOnly Property HostControl As GBlockChart
        Get
            Return DirectCast(Control, GBlockChart)
        End Get
    End Property

    Protected Overrides Sub PostFilterProperties(properties As System.Collections.IDictionary)
        ' Remove some properties
        properties.Remove("BackgroundImage")
        ' Remove does nothing for a key that is absent, so names the control lacks are harmless
        ' here.
        properties.Remove("BackgroundImageLayout")
        properties.Remove("BorderStyle")
        properties.Remove("RightToLeft")
        properties.Remove("Text")
        ' Call base
        MyBase.PostFilterProperties(properties)
    End Sub

End Class
