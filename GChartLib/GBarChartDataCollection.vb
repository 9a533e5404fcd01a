' Raises events when bar chart data items enter or leave the list. It overrides the Collection(Of
' T) hooks behind every insert, remove, replace and clear. ItemRemoving fires while the old item
' is still stored, and ItemAdded fires after the new one is stored, so a listener can unhook one
' item and hook the other.
Imports System.Collections.ObjectModel
Public Class GBarChartDataCollection
    Inherits Collection(Of GBarChartData)

    ' Public Events to Let The Chart Know That Items Have Been Added and / or Removed
    Public Event ItemAdded As EventHandler(Of GBarChartDataCollectionEventArgs)
    Public Event ItemRemoving As EventHandler(Of GBarChartDataCollectionEventArgs)

#Region "Overrides"

    ''' <summary>
    ''' Clear raises ItemRemoving once per item before the list is emptied.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each s In Me
            RaiseEvent ItemRemoving(Me, New GBarChartDataCollectionEventArgs(s))
        Next
        MyBase.ClearItems()
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GBarChartData)
        MyBase.InsertItem(index, item)
        RaiseEvent ItemAdded(Me, New GBarChartDataCollectionEventArgs(item))
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        RaiseEvent ItemRemoving(Me, New GBarChartDataCollectionEventArgs(Me(index)))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As GBarChartData)
        ' Replacing an item reports the old one as removed, then the new one as added.
        RaiseEvent ItemRemoving(Me, New GBarChartDataCollectionEventArgs(Me(index)))
        MyBase.SetItem(index, item)
        RaiseEvent ItemAdded(Me, New GBarChartDataCollectionEventArgs(item))
    End Sub

#End Region

End Class
