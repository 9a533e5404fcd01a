''' <summary>
''' Carries the one bar chart data item that was added to, or is being removed from, a collection.
''' </summary>
Public Class GBarChartDataCollectionEventArgs
    Inherits EventArgs

    Dim _item As GBarChartData
    Public ReadOnly Property Item As GBarChartData
        Get
            Return _item
        End Get
    End Property

    Public Sub New(item As GBarChartData)
        _item = item
    End Sub

End Class
