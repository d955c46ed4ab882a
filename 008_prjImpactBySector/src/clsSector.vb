''' <summary>
''' One sector of the "013" reply (sector;impact): its name and its impact on the index.
''' </summary>
Public Class clsSector
    Private _Sector As String = ""
    Private _Impact As Double

    Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal value As String)
            _Sector = value
        End Set
    End Property

    Public Property Impact() As Double
        Get
            Return _Impact
        End Get
        Set(ByVal value As Double)
            _Impact = value
        End Set
    End Property

End Class
