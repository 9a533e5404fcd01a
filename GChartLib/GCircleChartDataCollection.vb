' Keeps an ordered list of GCircleChartData, raising ItemAdded after an item enters and
' ItemRemoving before one leaves, so a listener can attach to and detach from each item. Replacing
' an item raises ItemRemoving for the old one, then ItemAdded for the new one.
Imports System.Collections.ObjectModel

Public Class GCircleChartDataCollection
    Inherits Collection(Of GCircleChartData)

    Public Event ItemAdded As EventHandler(Of GCircleChartDataCollectionEventArgs)
    Public Event ItemRemoving As EventHandler(Of GCircleChartDataCollectionEventArgs)

    Protected Overrides Sub ClearItems()

        ' Each current item is announced while it is still in the list, before the base clears it.
        For Each item As GCircleChartData In Me
            RaiseEvent ItemRemoving(Me, New GCircleChartDataCollectionEventArgs(item))
        Next
        MyBase.ClearItems()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GCircleChartData)
        MyBase.InsertItem(index, item)
        RaiseEvent ItemAdded(Me, New GCircleChartDataCollectionEventArgs(item))
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        RaiseEvent ItemRemoving(Me, New GCircleChartDataCollectionEventArgs(Me(index)))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As GCircleChartData)
        RaiseEvent ItemRemoving(Me, New GCircleChartDataCollectionEventArgs(Me(index)))

        MyBase.SetItem(index, item)

        RaiseEvent ItemAdded(Me, New GCircleChartDataCollectionEventArgs(item))
    End Sub
End Class
