''' <summary>
''' A ranking type of ParaPermission: the value sent to the service, the name shown in the combo and the
''' periods it can be ranked over.
''' </summary>
Public Class clsRankingType
    Private strName As String = ""
    Private strValue As String = ""
    Private oPeroids As New List(Of String)

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return strValue
        End Get
        Set(ByVal value As String)
            strValue = value
        End Set
    End Property

    Public ReadOnly Property Peroids() As List(Of String)
        Get
            Return oPeroids
        End Get
    End Property

    ''' <summary>
    ''' The combo box shows the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strName
    End Function
End Class
