Imports TorneRel.Windows.Forms.AlertPopup

''' <summary>
''' The Alert Popup window (View > Alert Popup): it hosts 007 wcAlertPopup, the list of alerts
''' that frmAlertSetting and the charts raise; its size is kept in AlertPopup.xml (FilePath).
''' </summary>
Public Class frmAlertPopup
    Inherits MasterForm

    Public WithEvents wcPopup As wcAlertPopup
    Public FilePath As String = ""

    Public Sub New()
        pnlClient = New System.Windows.Forms.Panel
        Controls.Add(pnlClient)
        wcPopup = New wcAlertPopup With {.Dock = DockStyle.Fill}
        pnlClient.Controls.Add(wcPopup)
        Text = "Alert Popup"
        ' The width the list's default column widths (percentages of it) were laid out for, so the
        ' prices and changes fit their columns (a narrower list cuts off their first characters).
        Width = 967
        ResizepnlClient()
    End Sub

    ''' <summary>The list is built (columns, colours, font) when the window first loads.</summary>
    Protected Overrides Sub MasterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        SetFontValue()
        SetColorValue()
        wcPopup.LoadControls()
        MyBase.MasterForm_Load(sender, e)
    End Sub

    ''' <summary>True once the window has been shown (it is placed in the panel once before its first show).</summary>
    Public ReadOnly Property oVisibled() As Boolean
        Get
            Return IsHandleCreated
        End Get
    End Property

    Public Sub SwapPageIdx(ByVal intIdx As Integer)
        wcPopup.SwapPageIdx(intIdx)
    End Sub

    Public Sub SetFontValue()
        wcPopup.FontName = MainFont.FontName
        wcPopup.FontSize = MainFont.FontSize
    End Sub

    Public Sub SetColorValue()
        With wcPopup
            .BgColor = MainColor.Bg
            .GridColor = MainColor.Grid
            .HeadBgColor = MainColor.HeaderBg
            .FontHeadColor = MainColor.FontHeader
            .UpColor = MainColor.Up
            .DownColor = MainColor.Down
            .NoChgColor = MainColor.NoChg
            .NormalColor = MainColor.Normal
            .DateTimeColor = MainColor.DateTime
            .VolumeColor = MainColor.Volume
            .ValueColor = MainColor.Value
            .BuyColor = MainColor.Buy
            .SellColor = MainColor.Sell
        End With
    End Sub

    ''' <summary>The size the user gives the window is saved to FilePath.</summary>
    Private Sub frmAlertPopup_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        If FilePath = "" OrElse wcPopup.oAlertPopupSize Is Nothing Then Exit Sub
        wcPopup.oAlertPopupSize.ControlWidth = Width
        wcPopup.oAlertPopupSize.ControlHeight = Height
        Using fs As New IO.FileStream(FilePath, IO.FileMode.Create)
            Call New Xml.Serialization.XmlSerializer(GetType(AlertPopupSize)).Serialize(fs, wcPopup.oAlertPopupSize)
        End Using
    End Sub

    Private Sub frmAlertPopup_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class
