' Holds one group of bars for GBarChart: Values and FillColors are parallel arrays with one color
' per value, and BarSize is the width of every bar in the group. Each setter raises
' PropertyChanged, which the chart answers by repainting; Name raises it only when the text
' changes, the others on every assignment. Changing an element inside a returned array raises
' nothing, so assign a new array to get a repaint.
Imports System.ComponentModel
Public Class GBarChartData
    Implements INotifyPropertyChanged
    Private _values() As Integer
    Private _fillcolors() As Color
    Private _name As String
    Private maxStored As Integer
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


    Public Sub New()

    End Sub

    Property Name As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            If _name <> value Then
                _name = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property

    Property FillColors As Color()
        Get
            Return _fillcolors
        End Get
        Set(ByVal value As Color())
            _fillcolors = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property

    ''' <summary>
    ''' Width in pixels of each bar; the chart adds one pixel of gap after each.
    ''' </summary>
    Private _BarSize As Integer = 5

    Public Property BarSize As Integer
        Get
            Return _BarSize
        End Get
        Set(ByVal value As Integer)
            _BarSize = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property

    Public Property Values As Integer()
        Get
            Return _values
        End Get
        Set(ByVal value As Integer())
            _values = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property
End Class
