Imports System.Collections.ObjectModel
Imports System.ComponentModel.Design.CollectionEditor
Imports System.ComponentModel.Design
''' <summary>
''' Fügt einem GCircularChart eine Auflistung von GCircularChartData's zu.
''' </summary>
''' <remarks>Diese Collection behebt auch das Problem, dass die CollectionEditor Properties
''' keine Events werfen. Durch die Verwendung der Collection mit Events wird das Problem gelöst.</remarks>
Public Class GCircularChartDataCollection
    Inherits Collection(Of GCircularChartData)

    ''' <summary>
    ''' ItemAdded and ItemRemoving make edits visible to listeners, including edits made through the
    ''' designer's collection editor.
    ''' </summary>
    Public Event ItemAdded As EventHandler(Of GCircularChartDataCollectionEventArgs)
    Public Event ItemRemoving As EventHandler(Of GCircularChartDataCollectionEventArgs)

    Protected Overrides Sub ClearItems()

        ' Raises one ItemRemoving per item before the base clears, while the items are still
        ' enumerable. Nothing is raised when the collection is empty.
        For Each item As GCircularChartData In Me
            RaiseEvent ItemRemoving(Me, New GCircularChartDataCollectionEventArgs(item))
        Next
        MyBase.ClearItems()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GCircularChartData)
        ' Raised after the base insert, so handlers find the item already in the collection.
        MyBase.InsertItem(index, item)
        RaiseEvent ItemAdded(Me, New GCircularChartDataCollectionEventArgs(item))
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' Raised before removal, so handlers can still reach the item at its index.
        RaiseEvent ItemRemoving(Me, New GCircularChartDataCollectionEventArgs(Me(index)))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As GCircularChartData)
        ' A replacement is reported as removing the old item followed by adding the new one.
        RaiseEvent ItemRemoving(Me, New GCircularChartDataCollectionEventArgs(Me(index)))

        MyBase.SetItem(index, item)

        RaiseEvent ItemAdded(Me, New GCircularChartDataCollectionEventArgs(item))
    End Sub
End Class
