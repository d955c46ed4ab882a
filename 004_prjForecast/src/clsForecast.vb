''' <summary>
''' One broker's forecast from the "095" reply (broker#recommend#target#short name#date), plus the
''' category and date of the latest headline.
''' </summary>
Public Class clsForecast
    ''' <summary>
    ''' Every field starts as an empty string, so a getter returns "" rather than Nothing for any
    ''' value the reply did not set.
    ''' </summary>
    Private _Broker As String = ""
    Private _Recommend As String = ""
    Private _Target As String = ""
    Private _BrokerShortName As String = ""
    Private _StrDate As String = ""
    Private _CateIDNews As String = ""
    Private _TimeNews As String = ""

    Public Property Broker() As String
        Get
            Return _Broker
        End Get
        Set(ByVal value As String)
            _Broker = value
        End Set
    End Property

    ''' <summary>B, S, H, C, T, N or F.</summary>
    Public Property Recommend() As String
        Get
            Return _Recommend
        End Get
        Set(ByVal value As String)
            ' The setter stores any text; the letters listed above are not checked here.
            _Recommend = value
        End Set
    End Property

    Public Property Target() As String
        Get
            Return _Target
        End Get
        Set(ByVal value As String)
            ' Target is kept as text as received; the empty default does not parse as a number, so
            ' callers that convert it must allow for that.
            _Target = value
        End Set
    End Property

    Public Property BrokerShortName() As String
        Get
            Return _BrokerShortName
        End Get
        Set(ByVal value As String)
            _BrokerShortName = value
        End Set
    End Property

    ''' <summary>dd/MM/yy</summary>
    Public Property StrDate() As String
        Get
            Return _StrDate
        End Get
        Set(ByVal value As String)
            _StrDate = value
        End Set
    End Property

    Public Property CateIDNews() As String
        Get
            Return _CateIDNews
        End Get
        Set(ByVal value As String)
            _CateIDNews = value
        End Set
    End Property

    ''' <summary>yyyy/MM/dd</summary>
    Public Property TimeNews() As String
        Get
            Return _TimeNews
        End Get
        Set(ByVal value As String)
            ' TimeNews, in yyyy/MM/dd, orders correctly when compared as text, while StrDate in
            ' dd/MM/yy does not; compare the two only after parsing each with its own format.
            _TimeNews = value
        End Set
    End Property
End Class
