' Design-time designer named in GHexaChart's Designer attribute. It removes BackgroundImage,
' BackgroundImageLayout, BorderStyle, RightToLeft and Text from the control's property list, then
' lets the base designer finish filtering.
Imports System.ComponentModel

Public Class GHexaChartDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Private ReadOnly Property HostControl() As GHexaChart
        Get
            Return CType(Control, GHexaChart)
        End Get
    End Property

    Private lists As System.ComponentModel.Design.DesignerActionListCollection

    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)

        '-Remove the properties from the ControlDesigner.
        properties.Remove("BackgroundImage")
        properties.Remove("BackgroundImageLayout")
        properties.Remove("BorderStyle")
        properties.Remove("RightToLeft")
        properties.Remove("Text")

        MyBase.PostFilterProperties(properties)
    End Sub

End Class
