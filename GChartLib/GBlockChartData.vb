' Holds one block's name, fill colour and value, and raises PropertyChanged when Value is set,
' which the chart uses to repaint. The Name and FillColor setters only store the new value.
Imports System.ComponentModel

Public Class GBlockChartData
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' A new item starts with value 10 and a blue fill.
    ''' </summary>
    Private _value As Integer = 10
    Private _fillColor As Color = Color.FromArgb(54, 116, 178)
    Private _name As String
    Private maxStored As Integer

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            If Me._name <> value Then
                _name = value
            End If
        End Set
    End Property

    Public Property FillColor As Color
        Get
            Return _fillColor
        End Get
        Set(value As Color)
            If _fillColor <> value Then
                _fillColor = value
            End If
        End Set
    End Property

    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            ' The event fires on every set, even when the value is unchanged.
            _value = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End Set
    End Property

End Class
