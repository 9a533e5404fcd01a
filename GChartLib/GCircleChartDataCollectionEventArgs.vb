''' <summary>
''' Carries the single GCircleChartData item that a collection event concerns, fixed at
''' construction.
''' </summary>
Public Class GCircleChartDataCollectionEventArgs
    Inherits EventArgs

    Private _item As GCircleChartData

    Public ReadOnly Property Item() As GCircleChartData
        Get
            Return _item
        End Get
    End Property

    Public Sub New(ByVal item As GCircleChartData)
        _item = item
    End Sub

End Class
