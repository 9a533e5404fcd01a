' Makes every insert, replace, remove and clear of block chart data announce itself: ItemAdded
' fires after an item enters and ItemRemoving fires while the outgoing item is still in the
' collection. A listener can therefore attach to items on arrival and detach before they leave.
Imports System.Collections.ObjectModel

''' <summary>
''' Stellt die Datensammlung eines <see cref="GBlockChart" /> dar.
''' </summary>
Public Class GBlockChartDataCollection
	Inherits Collection(Of GBlockChartData)

	Public Event ItemAdded As EventHandler(Of GBlockChartDataCollectionEventArgs)
	Public Event ItemRemoving As EventHandler(Of GBlockChartDataCollectionEventArgs)

	Protected Overrides Sub ClearItems()
		' Raised per item before the base clear, since the items are gone afterwards.
		For Each item As GBlockChartData In Me
			RaiseEvent ItemRemoving(Me, New GBlockChartDataCollectionEventArgs(item))
		Next
		MyBase.ClearItems()
	End Sub

	Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GBlockChartData)
		MyBase.InsertItem(index, item)
		RaiseEvent ItemAdded(Me, New GBlockChartDataCollectionEventArgs(item))
	End Sub

	Protected Overrides Sub RemoveItem(ByVal index As Integer)
		RaiseEvent ItemRemoving(Me, New GBlockChartDataCollectionEventArgs(Me(index)))
		MyBase.RemoveItem(index)
	End Sub

	Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As GBlockChartData)
		' A replacement is reported as removing the old item, then adding the new one.
		RaiseEvent ItemRemoving(Me, New GBlockChartDataCollectionEventArgs(Me(index)))
		MyBase.SetItem(index, item)
		RaiseEvent ItemAdded(Me, New GBlockChartDataCollectionEventArgs(item))
	End Sub

End Class

''' <summary>
''' Stellt die EventArgs für Manipulationen der Datensammlung eines <see cref="GBlockChart" /> dar.
''' </summary>
Public Class GBlockChartDataCollectionEventArgs
	Inherits EventArgs

	Private _item As GBlockChartData

	Public ReadOnly Property Item() As GBlockChartData
		Get
			Return _item
		End Get
	End Property

	Public Sub New(ByVal item As GBlockChartData)
		_item = item
	End Sub

End Class
