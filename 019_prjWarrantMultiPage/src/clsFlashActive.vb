''' <summary>
''' Flashes one changed cell of a warrant column (row 4 the warrant price, row 6 the stock price): the cell turns
''' FlashColor when this is created, if Flash is on, and gets the background back when its timer elapses.
''' </summary>
Public Class clsFlashActive
    Private _wcWar As wcWarrant
    Private _Row As Integer
    Private _Col As Integer

    Public Sub New(ByVal wcWar As wcWarrant, ByVal war As Warrant, ByVal Row As Integer, ByVal Col As Integer)
        _wcWar = wcWar
        _Row = Row
        _Col = Col
        If _wcWar.Flash Then _wcWar.RefreshBgColor(_Row, _Col, _wcWar.FlashColor)
    End Sub

    ''' <summary>
    ''' Elapsed handler of the one-shot timer, on a pool thread: stops the timer and restores the cell on the UI thread
    ''' once the widget has a window; before that only the colour is restored, as Timer1 would never tick if started here.
    ''' </summary>
    Public Sub FlashActive(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Dispose()
            If _wcWar.IsHandleCreated Then
                _wcWar.BeginInvoke(New MethodInvoker(AddressOf RestoreBgColor))
            Else
                _wcWar.gridlist.BackColorMatrix(_Row, _Col) = _wcWar.BgColor
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub RestoreBgColor()
        _wcWar.RefreshBgColor(_Row, _Col, _wcWar.BgColor)
    End Sub
End Class
