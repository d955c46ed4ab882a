''' <summary>
''' Fundamental summary of the current symbol from the "094" reply, and its latest headline from
''' the reply or from live news.
''' </summary>
Public Class clsFundamental
    ''' <summary>
    ''' Every field starts as an empty string and every property is a plain pass-through with no
    ''' parsing or checks, so numeric figures such as the recommendation counts and the Qnet values
    ''' stay text until a caller converts them.
    ''' </summary>
    Private _Id246 As String = ""
    Private _No_RecBuy As String = ""
    Private _No_RecSell As String = ""
    Private _LastUpdate As String = ""
    Private _Qnet_Forecast As String = ""
    Private _Qnet_Ty As String = ""
    Private _Qnet_Py As String = ""
    Private _PFleeFloat As String = ""
    Private _CateIDNews As String = ""
    Private _TimeNews As String = ""
    Private _Language As String = ""
    Private _Title As String = ""

    Public Property Id246() As String
        Get
            Return _Id246
        End Get
        Set(ByVal value As String)
            _Id246 = value
        End Set
    End Property

    Public Property No_RecBuy() As String
        Get
            Return _No_RecBuy
        End Get
        Set(ByVal value As String)
            _No_RecBuy = value
        End Set
    End Property

    Public Property No_RecSell() As String
        Get
            Return _No_RecSell
        End Get
        Set(ByVal value As String)
            ' An empty string here means no count was set, which is not the same as a count of
            ' zero.
            _No_RecSell = value
        End Set
    End Property

    ''' <summary>dd/MM/yy HH:mm:ss</summary>
    Public Property LastUpdate() As String
        Get
            Return _LastUpdate
        End Get
        Set(ByVal value As String)
            ' LastUpdate holds date and time in dd/MM/yy HH:mm:ss, a different layout from
            ' TimeNews, so the two must be parsed with separate formats before being compared.
            _LastUpdate = value
        End Set
    End Property

    Public Property Qnet_Forecast() As String
        Get
            Return _Qnet_Forecast
        End Get
        Set(ByVal value As String)
            _Qnet_Forecast = value
        End Set
    End Property

    Public Property Qnet_Ty() As String
        Get
            Return _Qnet_Ty
        End Get
        Set(ByVal value As String)
            _Qnet_Ty = value
        End Set
    End Property

    Public Property Qnet_Py() As String
        Get
            Return _Qnet_Py
        End Get
        Set(ByVal value As String)
            _Qnet_Py = value
        End Set
    End Property

    Public Property PFleeFloat() As String
        Get
            Return _PFleeFloat
        End Get
        Set(ByVal value As String)
            _PFleeFloat = value
        End Set
    End Property

    Public Property CateIDNews() As String
        Get
            Return _CateIDNews
        End Get
        Set(ByVal value As String)
            ' Nothing links the headline fields CateIDNews, TimeNews, Language and Title: each
            ' setter changes only its own field, so replacing the headline means setting all four,
            ' or stale values from the earlier headline remain.
            _CateIDNews = value
        End Set
    End Property

    ''' <summary>yyyy/MM/dd</summary>
    Public Property TimeNews() As String
        Get
            Return _TimeNews
        End Get
        Set(ByVal value As String)
            ' In yyyy/MM/dd, comparing two values as text gives the same order as comparing the
            ' dates.
            _TimeNews = value
        End Set
    End Property

    Public Property Language() As String
        Get
            Return _Language
        End Get
        Set(ByVal value As String)
            _Language = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property
End Class
