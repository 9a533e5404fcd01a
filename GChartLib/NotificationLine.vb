' Holds the drawing settings and integer value of one notification line, plus a collection that
' reports lines as they enter and leave it. Each property setter stores its field and raises
' PropertyChanged, so a listener can react whenever a line changes. The collection routes every
' add, insert, replace, remove and clear through its overridden hooks. It raises ItemRemoving
' before an item leaves and ItemAdded after one arrives, passing the affected line in
' NotificationLineCollectionEventArgs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class NotificationLine
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' LineColor and ValueForeColor start as the same ARGB color. The name shadow defaults to black
    ''' at alpha 50 of 255, so it is translucent. The default value is 30.
    ''' </summary>
    Private _value As Integer = 30
    Private _LineColor As Color = Color.FromArgb(243, 62, 155)
    Private _GradientColor As Color = Color.Transparent
    Private _NameForeColor As Color = Color.Gray
    Private _ValueForeColor As Color = Color.FromArgb(243, 62, 155)
    Private _NameShadowColor As Color = Color.FromArgb(50, 0, 0, 0)
    Private _BoxColor As Color = Color.Gray
    Private _BoxSize As Integer = 5
    Private _DrawColorBox As Boolean = True
    Private _DrawGradient As Boolean = True
    Private _DrawValue As Boolean = False
    Private _DrawNameShadow As Boolean = True
    Private _name As String


    ''' <summary>
    ''' Every setter raises this with an empty property name, except Value, which passes "Value". A
    ''' listener that filters on PropertyName can match only Value by name.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property DrawNameShadow As Boolean
        Get
            Return _DrawNameShadow
        End Get
        Set(value As Boolean)
            _DrawNameShadow = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property

    Public Property NameShadowColor As Color
        Get
            Return _NameShadowColor
        End Get
        Set(value As Color)
            ' Assigning a color equal to the current one leaves the field alone and raises
            ' nothing. The same guard appears in each Color setter.
            If Not _NameShadowColor = value Then
                _NameShadowColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property BoxColor As Color
        Get
            Return _BoxColor
        End Get
        Set(value As Color)
            If Not _BoxColor = value Then
                _BoxColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property NameForeColor As Color
        Get
            Return _NameForeColor
        End Get
        Set(value As Color)
            If Not _NameForeColor = value Then
                _NameForeColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property ValueForeColor As Color
        Get
            Return _ValueForeColor
        End Get
        Set(value As Color)
            If Not _ValueForeColor = value Then
                _ValueForeColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property DrawValue As Boolean
        Get
            Return _DrawValue
        End Get
        Set(value As Boolean)
            _DrawValue = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property
    Public Property DrawGradient As Boolean
        Get
            Return _DrawGradient
        End Get
        Set(value As Boolean)
            _DrawGradient = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property
    Public Property DrawColorBox As Boolean
        Get
            Return _DrawColorBox
        End Get
        Set(value As Boolean)
            _DrawColorBox = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property
    Public Property BoxSize As Integer
        Get
            Return _BoxSize
        End Get
        Set(value As Integer)
            _BoxSize = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
        End Set
    End Property
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            ' VB string = treats Nothing and "" as equal, so changing Name from Nothing to an
            ' empty string raises nothing.
            If Not _name = value Then
                _name = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property GradientColor As Color
        Get
            Return _GradientColor
        End Get
        Set(value As Color)
            If Not _GradientColor = value Then
                _GradientColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Public Property LineColor As Color
        Get
            Return _LineColor
        End Get
        Set(value As Color)
            If Not _LineColor = value Then
                _LineColor = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(""))
            End If
        End Set
    End Property
    Private maxStored As Integer
    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(num As Integer)
            _value = num
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
        End Set
    End Property
End Class
Public Class NotificationLineCollection
    Inherits Collection(Of NotificationLine)

    Public Event ItemAdded As EventHandler(Of NotificationLineCollectionEventArgs)
    Public Event ItemRemoving As EventHandler(Of NotificationLineCollectionEventArgs)

    ''' <summary>
    ''' ItemRemoving is raised once per line while all lines are still in the collection, and only
    ''' then is the collection emptied. An empty collection raises nothing.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each i As NotificationLine In Me
            RaiseEvent ItemRemoving(Me, New NotificationLineCollectionEventArgs(i))
        Next
        MyBase.ClearItems()
    End Sub

    ''' <summary>
    ''' The event fires after insertion, so a handler already finds the item at index.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As NotificationLine)
        MyBase.InsertItem(index, item)
        RaiseEvent ItemAdded(Me, New NotificationLineCollectionEventArgs(item))
    End Sub

    ''' <summary>
    ''' The event is raised before removal, so handlers still see the line at index. A bad index
    ''' throws from Me(index) before any event fires.
    ''' </summary>
    Protected Overrides Sub RemoveItem(index As Integer)
        RaiseEvent ItemRemoving(Me, New NotificationLineCollectionEventArgs(Me(index)))
        MyBase.RemoveItem(index)
    End Sub

    ''' <summary>
    ''' A replacement is reported as removal of the old line followed by addition of the new one. If
    ''' both are the same instance, both events carry it.
    ''' </summary>
    Protected Overrides Sub SetItem(index As Integer, item As NotificationLine)
        RaiseEvent ItemRemoving(Me, New NotificationLineCollectionEventArgs(Me(index)))
        MyBase.SetItem(index, item)
        RaiseEvent ItemAdded(Me, New NotificationLineCollectionEventArgs(item))
    End Sub
End Class
''' <summary>
''' Carries the single line that an ItemAdded or ItemRemoving event refers to. That line is fixed by
''' the constructor and exposed read-only.
''' </summary>
Public Class NotificationLineCollectionEventArgs
    Inherits EventArgs
    Private _item As NotificationLine
    Public ReadOnly Property Item As NotificationLine
        Get
            Return _item
        End Get
    End Property
    Public Sub New(item As NotificationLine)
        Me._item = item
    End Sub
End Class
