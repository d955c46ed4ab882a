''' <summary>
''' Holds one key and its text as a plain pair; Proxy.Push fills these from its sorted list and
''' Proxy.Pop reads them back.
''' </summary>
Public Class ProxyItem
    Private _key As Double
    Private _value As String
    Public Property Value() As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            Me._value = value
        End Set
    End Property

    Public Property Key() As Double
        Get
            Return Me._key
        End Get
        Set(ByVal value As Double)
            Me._key = value
        End Set
    End Property

End Class
