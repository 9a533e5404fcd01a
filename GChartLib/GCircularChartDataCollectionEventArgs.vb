''' <summary>
''' Carries the single GCircularChartData item that a collection event concerns, fixed at
''' construction.
''' </summary>
Public Class GCircularChartDataCollectionEventArgs
    Inherits EventArgs

    Private _item As GCircularChartData

    Public ReadOnly Property Item() As GCircularChartData
        Get
            Return _item
        End Get
    End Property

    Public Sub New(ByVal item As GCircularChartData)
        _item = item
    End Sub

End Class
