' Keeps text values keyed by Double, sorted by key, and saves them through the serialization base
' class. Lookups and updates work on a private sorted list, while the public Items list is the
' form that gets saved. Push copies the sorted list into Items and runs before every Save. Pop
' does the reverse, so after Items is filled from outside, Pop must run before the lookup methods
' see those entries.
Imports TorneRel.Libraries.Serialization

Public Class Proxy
    Inherits SerializeProvider

    ''' <summary>
    ''' Saved copy of WorkingItems; the two match only right after Push or Pop.
    ''' </summary>
    Private _Items As New List(Of ProxyItem)
    Private _Title As String
    Private _StartDate As String
    Private _EndDate As String
    Private _StartDateRetrieve As String
    Private _EndDateRetrieve As String
    Private _SymbolBroadcastIndex As Integer
    Private _SymbolType As Integer
    Private _BoardLot As Int16
    Private _Multiplier As Integer
    Private _ConversionRatio As Double

    ''' <summary>
    ''' Sorted by key in ascending order, so position 0 holds the smallest key. For example, adding
    ''' keys 3, 1, 2 puts key 1 at Values(0) and key 3 at the last position.
    ''' </summary>
    Private WorkingItems As New SortedList(Of Double, String)

    Public Sub New()
    End Sub

    Public Property ConversionRatio() As Double
        Get
            Return Me._ConversionRatio
        End Get
        Set(ByVal value As Double)
            Me._ConversionRatio = value
        End Set
    End Property

    Public Property Multiplier() As Integer
        Get
            Return Me._Multiplier
        End Get
        Set(ByVal value As Integer)
            Me._Multiplier = value
        End Set
    End Property

    Public Property BoardLot() As Int16
        Get
            Return Me._BoardLot
        End Get
        Set(ByVal value As Int16)
            Me._BoardLot = value
        End Set
    End Property

    Public Property SymbolType() As Integer
        Get
            Return Me._SymbolType
        End Get
        Set(ByVal value As Integer)
            Me._SymbolType = value
        End Set
    End Property

    Public Property SymbolBroadcastIndex() As Integer
        Get
            Return Me._SymbolBroadcastIndex
        End Get
        Set(ByVal value As Integer)
            Me._SymbolBroadcastIndex = value
        End Set
    End Property

    Public Property EndDateRetrieve() As String
        Get
            Return Me._EndDateRetrieve
        End Get
        Set(ByVal value As String)
            Me._EndDateRetrieve = value
        End Set
    End Property

    Public Property StartDateRetrieve() As String
        Get
            Return Me._StartDateRetrieve
        End Get
        Set(ByVal value As String)
            Me._StartDateRetrieve = value
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return Me._EndDate
        End Get
        Set(ByVal value As String)
            Me._EndDate = value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return Me._StartDate
        End Get
        Set(ByVal value As String)
            Me._StartDate = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As String)
            Me._Title = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this list leaves WorkingItems unchanged until Pop is called.
    ''' </summary>
    Public Property Items() As List(Of ProxyItem)
        Get
            Return Me._Items
        End Get
        Set(ByVal value As List(Of ProxyItem))
            Me._Items = value
        End Set
    End Property

    Public Sub Push()
        ' Clearing first makes Items an exact copy in key order and discards anything added to it
        ' directly.
        Me.Items.Clear()
        For index As Integer = 0 To Me.WorkingItems.Count - 1
            Dim item As New ProxyItem()
            item.Value = Me.WorkingItems.Values(index)
            item.Key = Me.WorkingItems.Keys(index)
            Me.Items.Add(item)
        Next
    End Sub

    Public Sub Pop()
        ' Entries go through UpdateValue, so when Items holds the same key twice, the later
        ' entry's text wins instead of raising an error.
        Me.WorkingItems.Clear()
        For Each item As ProxyItem In Me.Items
            Me.UpdateValue(item.Key, item.Value)
        Next
    End Sub

    Public Overrides Sub Save(ByVal filename As String)
        ' Pushing first makes the saved Items reflect the latest updates.
        Me.Push()
        MyBase.Save(filename)
    End Sub

    ''' <summary>
    ''' Tests the keys, not the stored text.
    ''' </summary>
    Public Function ContainsValue(ByVal Key As Double) As Boolean
        If Me.WorkingItems.ContainsKey(Key) Then Return True
        Return False
    End Function

    Public Sub UpdateValue(ByVal Key As Double, ByVal Text As String)
        ' Overwrites an existing key or adds a new one, so a repeated key never raises a
        ' duplicate-key exception.
        If Me.ContainsValue(Key) Then
            Me.WorkingItems.Item(Key) = Text
        Else
            Me.WorkingItems.Add(Key, Text)
        End If
    End Sub

    Public Function GetItemCount() As Integer
        Return Me.WorkingItems.Count
    End Function

    Public Function GetItem(ByVal Key As Double) As String
        If Me.WorkingItems.ContainsKey(Key) Then
            Return Me.WorkingItems.Item(Key)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' An Integer argument picks this positional overload, so GetItem(3) reads position 3 while
    ''' GetItem(3.0) looks up key 3. An index outside the list throws, except on an empty list,
    ''' which returns Nothing.
    ''' </summary>
    Public Function GetItem(ByVal Index As Integer) As String
        If Me.WorkingItems.Count > 0 Then
            Return Me.WorkingItems.Values(Index)
        Else
            Return Nothing
        End If
    End Function


    Public Function GetFirstItem() As String
        If Me.WorkingItems.Count > 0 Then
            Dim LastIndex As Integer = Me.WorkingItems.Count - 1
            Return Me.WorkingItems.Values(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the text stored under the largest key, or Nothing when the list is empty.
    ''' </summary>
    Public Function GetLastItem() As String
        If Me.WorkingItems.Count > 0 Then
            Dim LastIndex As Integer = Me.WorkingItems.Count - 1
            Return Me.WorkingItems.Values(LastIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Splits on commas, so "1.5,2,3" gives three strings. The list must not be empty, since Split
    ''' would then be called on Nothing.
    ''' </summary>
    Public Function GetItemArray(ByVal Index As Integer) As String()
        Dim result() As String = Nothing
        result = Me.GetItem(Index).Split(New Char() {","c})
        Return result
    End Function

    Public Function GetLastItemArray() As String()
        Dim result() As String = Nothing
        result = Me.GetLastItem.Split(New Char() {","c})
        Return result
    End Function

    Public Sub Delete()
        ' Uses the Visual Basic Kill statement on the inherited Filename, which raises an error if
        ' no such file exists.
        Kill(Me.Filename)
    End Sub
End Class
