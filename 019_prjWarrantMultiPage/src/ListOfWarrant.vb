''' <summary>
''' One page: its warrants in column order (warrant I sits in grid column I + 2).
''' </summary>
Public Class ListOfWarrant
    Private _Warrants As New List(Of Warrant)

    Public ReadOnly Property Warrants() As List(Of Warrant)
        Get
            Return _Warrants
        End Get
    End Property
End Class
