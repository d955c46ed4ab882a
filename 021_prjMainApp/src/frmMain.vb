''' <summary>
''' The main app: one tab page a widget, and a log of the errors and requests the widgets report.
''' </summary>
Public Class frmMain
    Public ServiceUrl As String = My.Settings.ServiceUrl
    Public FeedUrl As String = My.Settings.FeedUrl
    Public KeyAuth As String = My.Settings.KeyAuth

    Public Sub AddLog(ByVal SubName As String, ByVal ErrorMsg As String)
        Me.lstLog.Items.Add(Now.ToString("HH:mm:ss") & "  " & SubName & ": " & ErrorMsg)
        Me.lstLog.TopIndex = Me.lstLog.Items.Count - 1
    End Sub

    Public Function AddPage(ByVal Title As String, ByVal Widget As Control) As TabPage
        Dim page As New TabPage(Title)
        Widget.Dock = DockStyle.Fill
        page.Controls.Add(Widget)
        Me.tcWidgets.TabPages.Add(page)
        Return page
    End Function

    Public Function AddMostActiveByPeriodPage() As prjMostActiveByPeriod.wcMostActiveByPeriod
        Dim widget As New prjMostActiveByPeriod.wcMostActiveByPeriod()
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        Me.AddPage("Most Active by Period", widget)
        Return widget
    End Function

    Public Function AddComparativeRelativeStrengthPage() As ComparativeRelativeStrength.ucComparativeRelativeStrength
        Dim widget As New ComparativeRelativeStrength.ucComparativeRelativeStrength()
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        Me.AddPage("Comparative Relative Strength", widget)
        Return widget
    End Function

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.AddMostActiveByPeriodPage()
        Me.AddComparativeRelativeStrengthPage()
    End Sub
End Class
