''' <summary>
''' The sectors of the latest "013" reply, in reply order.
''' </summary>
Public Class clsListOfSector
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
