''' <summary>
''' Holds the data and Windows Forms controls for one status entry shown by ucFundamentalStatus.
''' clsCollectionStatus pairs a name, group mode and grade unit with a clsStatusValue, which carries
''' the value, grade, level, color and numeric grade, and with a clsControls set. clsControls builds
''' labels and docked panels styled from the user control's font. It tags the level label with an ID
''' so the user control's double-click handler can tell which entry was clicked. DrawGauge paints a
''' bordered box filled with the entry's grade color, reading the entry from a PictureBox's Tag.
''' </summary>
Public Class clsCollectionStatus
    Public ValueStatus As clsStatusValue
    Public ControlsStatus As clsControls
    Public GroupMode As String
    Public Name As String
    Public GradeUnit As Integer

    ''' <summary>
    ''' Only Name and ValueStatus get values here, so ControlsStatus and GroupMode stay Nothing and
    ''' GradeUnit stays zero until assigned.
    ''' </summary>
    Public Sub New()
        Name = ""
        ValueStatus = New clsStatusValue()
    End Sub
End Class

Public Class clsStatusValue
    Public Value As String
    Public Grade As String
    Public Level As String
    Public GradeColor As Color
    Public GradeValue As Integer

    ''' <summary>
    ''' The color starts transparent, so a gauge painted before any grade is set fills with nothing
    ''' visible.
    ''' </summary>
    Public Sub New()
        Value = ""
        Grade = ""
        Level = ""
        GradeColor = Color.Transparent
    End Sub
End Class

Public Class clsControls
    Public lblName As Label
    Public lblValue As Label
    Public lblLevel As Label
    Public GagueBar As Panel
    Public GagueText As Panel

    ''' <summary>
    ''' Any failure while building the controls is rethrown as a plain Exception whose message is
    ''' prefixed with "Sub New clsControls".
    ''' </summary>
    Public Sub New(uc As ucFundamentalStatus, oStatus As clsCollectionStatus, ID As String)
        Try
            lblName = GetlblStatus(uc.FontName, uc.FontSize + 1)
            lblValue = GetlblStatus(uc.FontName, uc.FontSize + 1)
            lblValue = GetlblStatus(uc.FontName, uc.FontSize + 1)
            ' The level label uses a fixed 10-point size, while the other labels use the user
            ' control's size plus one.
            lblLevel = GetlblStatus(uc.FontName, 10)

            GagueBar = GetGagueBarLayout()
            GagueText = GetGagueStringLayout()
            lblLevel.Cursor = Cursors.Hand

            ' All level labels share one double-click handler, so this ID in Tag is what
            ' identifies the clicked entry.
            lblLevel.Tag = ID
            AddHandler lblLevel.MouseDoubleClick, AddressOf uc.lblLavel_dbclick

        Catch ex As Exception
            Throw New Exception("Sub New clsControls " & ex.Message)
        End Try
    End Sub

    Private Function GetlblStatus(ByVal FontName As String, FontSize As Integer) As Label

        Dim lbl = New Label()
        lbl.Font = New Drawing.Font(FontName, FontSize, FontStyle.Bold, GraphicsUnit.Point, CType(222, Byte))
        lbl.Dock = DockStyle.Fill
        lbl.TextAlign = ContentAlignment.MiddleLeft
        lbl.ForeColor = Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Return lbl
    End Function

    Private Function GetGagueStatus() As PictureBox
        Dim pic As New PictureBox
        pic.Width = 120
        pic.Height = 15

        Return pic
    End Function

    Private Function GetGagueBarLayout() As Panel
        Dim oPanel As New Panel
        ' With Dock set to Fill, the parent layout resizes the panel, so the Size below is only
        ' its starting size.
        oPanel.Dock = DockStyle.Fill
        oPanel.BackgroundImageLayout = ImageLayout.Zoom
        oPanel.Size = New Size(270, 100)

        Return oPanel
    End Function

    Private Function GetGagueStringLayout() As Panel
        Dim oPanel As New Panel
        oPanel.Dock = DockStyle.Fill
        oPanel.BackgroundImageLayout = ImageLayout.Zoom
        oPanel.Size = New Size(34, 100)

        Return oPanel
    End Function


    Private Sub DrawGauge(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim graphics As Graphics = e.Graphics
            ' The sender must be a PictureBox whose Tag holds a clsCollectionStatus, or the cast
            ' throws.
            Dim oStatus As clsCollectionStatus = CType(CType(sender, PictureBox).Tag, clsCollectionStatus)
            Dim borderPen As Pen = New Pen(Brushes.Black, 2)
            Dim fillBrush As SolidBrush = New SolidBrush(oStatus.ValueStatus.GradeColor)

            graphics.DrawRectangle(borderPen, 0, 0, sender.Width, sender.Height)

            ' The fill is inset by one pixel on each side. For a 120×15 box it covers 118×13
            ' starting at (1,1), leaving a thin border ring visible.
            graphics.FillRectangle(fillBrush, 1, 1, sender.Width - 2, sender.Height - 2)
        Catch ex As Exception
            Throw New Exception("Sub DrawGauge " & ex.Message)
        End Try
    End Sub
    Private Sub ResizeGauge(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            If Not sender Is Nothing Then
                ' Refresh repaints at once, so the gauge is redrawn at its current size.
                CType(sender, PictureBox).Refresh()
            End If

        Catch ex As Exception
            Throw New Exception("Sub ResizeGauge " & ex.Message)
        End Try
    End Sub

End Class
