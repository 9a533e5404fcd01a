' Holds one data set for GHexaChart: six integer values, each a percentage of the spoke from the
' middle to one corner, plus its colours, fill mode, legend name and tooltip description.
' UseGradient and UseFillStyle switch each other off. None of the setters notify the chart, so
' changes show only on its next repaint.
Imports System.Collections.ObjectModel, System.ComponentModel, System.Drawing.Drawing2D

''' <summary>
''' Represents the value with which you are able to represent values of a given array in a GHexaChart-Component.
''' </summary>
Public Class GHexaChartData

    ''' <summary>
    ''' The setter accepts only arrays of length six. Until one is set this stays Nothing, and the
    ''' chart skips the polygon.
    ''' </summary>
    Private _value() As Integer ' must be six values => Each value for each corner.

    ''' <summary>
    ''' An alpha of 30 keeps the fill translucent. The gradient colour starts equal to it, so a
    ''' gradient looks flat until GradientColor is changed.
    ''' </summary>
    Private _fillColor As Color = Color.FromArgb(30, 54, 116, 178)
    Private _GradientColor As Color = Color.FromArgb(30, 54, 116, 178)
    Private _name As String
    Private _Description As String = ""
    Private maxStored As Integer
    Private _borderColor As Color = Color.FromArgb(54, 116, 178)
    Private _PointColor As Color = Color.FromArgb(24, 100, 175)
    Private _FillStyle As HatchStyle = HatchStyle.BackwardDiagonal
    Private _UseFillStyle As Boolean = False
    Private _UseGradient As Boolean = False


    Public Property UseGradient() As Boolean
        Get
            Return _UseGradient
        End Get
        Set(value As Boolean)
            If Not _UseGradient = value Then
                ' Turning on one fill mode turns the other off. Turning either off leaves both
                ' off, which gives a solid fill.
                If value = True Then _UseFillStyle = False
                _UseGradient = value
            End If
        End Set
    End Property
    Public Property UseFillStyle() As Boolean
        Get
            Return _UseFillStyle
        End Get
        Set(value As Boolean)
            If Not _UseFillStyle = value Then
                If value = True Then _UseGradient = False
                _UseFillStyle = value
            End If
        End Set
    End Property
    Public Property FillStyle() As HatchStyle
        Get
            Return _FillStyle
        End Get
        Set(value As HatchStyle)
            If Not _FillStyle = value Then _FillStyle = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            If Not _name = value Then _name = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            If Not _Description = value Then _Description = value
        End Set
    End Property

    Public Property GradientColor() As Color
        Get
            Return _GradientColor
        End Get
        Set(value As Color)
            If Not _GradientColor = value Then _GradientColor = value
        End Set
    End Property
    Public Property FillColor() As Color
        Get
            Return _fillColor
        End Get
        Set(value As Color)
            If Not _fillColor = value Then _fillColor = value
        End Set
    End Property
    Public Property PointColor() As Color
        Get
            Return _PointColor
        End Get
        Set(value As Color)
            If Not _PointColor = value Then _PointColor = value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            If Not _borderColor = value Then _borderColor = value
        End Set
    End Property
    Public Property Values() As Integer()
        Get
            ' Returns the stored array itself, so changing its elements changes what the next
            ' paint draws, without any notification.
            Return _value
        End Get
        Set(value As Integer())
            If Not value.Length = 6 Then
                Return
            End If
            Me._value = value
        End Set
    End Property

End Class
