' Holds one chart entry: an integer Value that the circular chart draws as a percentage of a full
' ring, plus the name, colours, box size and flags that style its ring and label. Only the Value
' setter raises PropertyChanged, and it does so on every assignment, even an unchanged one. The
' other setters just store the new value, so a chart holding the item repaints for Value changes
' but not for styling changes until something else invalidates it.
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Diese Klasse enthält die Daten für den GCircularChart und verschiedene Layoutdaten (Farben).
''' </summary>
Public Class GCircularChartData
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' The default of 10 is drawn as a 36-degree arc, because the chart multiplies Value by 3.6.
    ''' </summary>
    Private _value As Integer = 10
    ''' <summary>
    ''' Side length in pixels of the square colour box beside the label.
    ''' </summary>
    Private _BoxSize As Integer = 5
    ''' <summary>
    ''' FillColor paints both the item's value arc and its colour box.
    ''' </summary>
    Private _fillColor As Color = Color.FromArgb(54, 116, 178)
    Private _name As String
    ''' <summary>
    ''' LineColor starts the label's leader line, and GradientColor ends it when DrawGradientLine is
    ''' set; the Transparent default makes the line fade out toward the label.
    ''' </summary>
    Private _LineColor As Color = Color.Gray
    Private _GradientColor As Color = Color.Transparent
    ''' <summary>
    ''' DrawColorBox also moves the name: with a box the text starts after the box, and without one
    ''' it starts right after the line.
    ''' </summary>
    Private _DrawColorBox As Boolean = True
    Private _DrawTextShadow As Boolean = True
    Private _DrawLineShadow As Boolean = False
    Private _DrawGradientLine As Boolean = True
    Private _BoxBorderColor As Color = Color.Gray
    Private _NameForeColor As Color = Color.Gray
    ''' <summary>
    ''' Black at alpha 50, shared by the leader-line shadow and the text shadow.
    ''' </summary>
    Private _ShadowColor As Color = Color.FromArgb(50, 0, 0, 0)
    Private maxStored As Integer

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property BoxSize() As Integer
        Get
            Return _BoxSize
        End Get
        Set(ByVal Value As Integer)
            If _BoxSize <> Value Then
                _BoxSize = Value
            End If
        End Set
    End Property

    Public Property DrawColorBox() As Boolean
        Get
            Return _DrawColorBox
        End Get
        Set(ByVal Value As Boolean)
            If _DrawColorBox <> Value Then
                _DrawColorBox = Value
            End If
        End Set
    End Property

    Public Property BoxBorderColor() As Color
        Get
            Return _BoxBorderColor
        End Get
        Set(ByVal Value As Color)
            If _BoxBorderColor <> Value Then
                _BoxBorderColor = Value
            End If
        End Set
    End Property

    Public Property ShadowColor() As Color
        Get
            Return _ShadowColor
        End Get
        Set(ByVal Value As Color)
            If _ShadowColor <> Value Then
                _ShadowColor = Value
            End If
        End Set
    End Property

    Public Property DrawTextShadow() As Boolean
        Get
            Return _DrawTextShadow
        End Get
        Set(ByVal Value As Boolean)
            If _DrawTextShadow <> Value Then
                _DrawTextShadow = Value
            End If
        End Set
    End Property

    Public Property DrawLineShadow() As Boolean
        Get
            Return _DrawLineShadow
        End Get
        Set(ByVal Value As Boolean)
            If _DrawLineShadow <> Value Then
                _DrawLineShadow = Value
            End If
        End Set
    End Property

    Public Property DrawGradientLine() As Boolean
        Get
            Return _DrawGradientLine
        End Get
        Set(ByVal Value As Boolean)
            If _DrawGradientLine <> Value Then
                _DrawGradientLine = Value
            End If
        End Set
    End Property

    Public Property GradientColor() As Color
        Get
            Return _GradientColor
        End Get
        Set(ByVal Value As Color)
            If _GradientColor <> Value Then
                _GradientColor = Value
            End If
        End Set
    End Property

    Public Property NameForeColor() As Color
        Get
            Return _NameForeColor
        End Get
        Set(ByVal Value As Color)
            If _NameForeColor <> Value Then
                _NameForeColor = Value
            End If
        End Set
    End Property

    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Value As Color)
            If _LineColor <> Value Then
                _LineColor = Value
            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            If _name <> Value Then
                _name = Value
            End If
        End Set
    End Property

    Public Property FillColor() As Color
        Get
            Return _fillColor
        End Get
        Set(ByVal Value As Color)
            If _fillColor <> Value Then
                _fillColor = Value
            End If
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal Value As Integer)
            _value = Value
            ' The event names the property, but the chart repaints on any PropertyChanged
            ' regardless of the name.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End Set
    End Property

End Class
