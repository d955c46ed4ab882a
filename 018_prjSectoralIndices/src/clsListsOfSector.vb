''' <summary>
''' The sectors of one list of the latest "023" reply (sector board, most value, gainers or losers), in reply order.
''' </summary>
Public Class clsListsOfSector
    Private _Sectors As New List(Of clsSector)

    Public Property Sectors() As List(Of clsSector)
        Get
            Return _Sectors
        End Get
        Set(ByVal value As List(Of clsSector))
            _Sectors = value
        End Set
    End Property

End Class
