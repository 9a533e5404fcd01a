Imports GChartLib.GHexaChartDataCollectionEventArgs
Imports System.Collections.ObjectModel

''' <summary>
''' Represents a GHexaChartDataCollection with which you are able to add, edit, remove, find or arrange GHexaChartData objects.
''' </summary>
Public Class GHexaChartDataCollection
    Inherits Collection(Of GHexaChartData)

    ''' <summary>
    ''' Occurs when a new item was added to the collection.
    ''' </summary>
    Public Event ItemAdded As EventHandler(Of GHexaChartDataCollectionEventArgs)
    ''' <summary>
    ''' Occurs when an item is going to be removed.
    ''' </summary>
    Public Event ItemRemoving As EventHandler(Of GHexaChartDataCollectionEventArgs)

    ''' <summary>
    ''' Every item is reported through ItemRemoving before the base clears the list, so handlers
    ''' can still read the collection. No event follows the clear itself.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each item As GHexaChartData In Me
            RaiseEvent ItemRemoving(Me, New GHexaChartDataCollectionEventArgs(item))
        Next
        MyBase.ClearItems()
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GHexaChartData)
        ' ItemAdded is raised only after the insert, so handlers already find the item in the
        ' collection.
        MyBase.InsertItem(index, item)
        RaiseEvent ItemAdded(Me, New GHexaChartDataCollectionEventArgs(item))
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        ' Reading Me(index) first means an invalid index throws before any event is raised.
        RaiseEvent ItemRemoving(Me, New GHexaChartDataCollectionEventArgs(Me(index)))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As GHexaChartData)
        ' A replacement is reported as removing the old item followed by adding the new one.
        RaiseEvent ItemRemoving(Me, New GHexaChartDataCollectionEventArgs(Me(index)))
        MyBase.SetItem(index, item)
        RaiseEvent ItemAdded(Me, New GHexaChartDataCollectionEventArgs(item))
    End Sub

End Class
''' <summary>
''' Represents the arguments given by the events from the GHexaChartDataCollection.
''' </summary>
Public Class GHexaChartDataCollectionEventArgs
    Inherits EventArgs

    Private _item As GHexaChartData
    ''' <summary>
    ''' Represents the item that was added or will be removed.
    ''' </summary>
    Public ReadOnly Property Item() As GHexaChartData
        Get
            Return _item
        End Get
    End Property

    Public Sub New(item As GHexaChartData)
        _item = item
    End Sub


End Class
