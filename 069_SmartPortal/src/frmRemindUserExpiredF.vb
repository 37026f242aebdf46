' Shows an account-expiry reminder dialog and acts on the user's choices in it. InitialValue
' rebuilds the content panel as one centered label row per content entry. The button passes the
' item's click-here URL to the main form and closes the dialog with OK. The checkbox writes or
' deletes a marker file named after the application's product version. The caller must set
' oParamRemineUserExpired and frmMainRef before the button is clicked, because InitialValue does
' not set them.
Imports System.IO
Imports System.Reflection

Public Class frmRemindUserExpiredF

    ''' <summary>
    ''' Read only by the button handler. If it is Nothing, the exception is logged and the dialog
    ''' stays open.
    ''' </summary>
    Public oParamRemineUserExpired As RemindUserExpiredItem = Nothing
    ''' <summary>
    ''' Public so the caller can read the URL that was passed on after the dialog closes.
    ''' </summary>
    Public ClinkedUrl As String = ""
    Public frmMainRef As mdiPortal = Nothing

    Public Sub InitialValue(ByVal _RemindUserExpired As RemindUserExpiredItem)
        Dim TitleDescription As String = ""
        Try

            lblDear.Text = _RemindUserExpired.dear
            lblCustomerName.Text = _RemindUserExpired.fullname

            ' Every row gets this fixed height, and AutoSize is off, so long text cannot grow a
            ' row.
            Dim DefaultHeightContent As Double = 32
            Dim DefaultFontContent As Single = 0
            Dim DefaultForeColor As Color
            ' Takes the colour and font size from the first designer label before Clear removes
            ' it. The new rows then match the designed look.
            For Each oCtrl As Object In pnlContent.Controls
                If TypeOf (oCtrl) Is Label Then
                    DefaultForeColor = CType(oCtrl, Label).ForeColor
                    DefaultFontContent = CType(oCtrl, Label).Font.Size
                    Exit For
                End If
            Next
            pnlContent.Controls.Clear()

            Dim oContentNews As RemindUserExpiredItem.RemindUserExpiredContent = Nothing
            ' Walks the list backwards because top-docked controls added later are placed above
            ' earlier ones. For contents A, B, C, the order of adding is C, B, A, and A shows at
            ' the top.
            For Idx As Integer = _RemindUserExpired.contents.Count - 1 To 0 Step -1
                oContentNews = _RemindUserExpired.contents(Idx)
                Dim itmLbl As New Label
                With itmLbl
                    .Text = oContentNews.value
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .Dock = DockStyle.Top
                    .ForeColor = DefaultForeColor
                    .BackColor = System.Drawing.Color.Transparent
                    .AutoSize = False
                    If oContentNews.font_bold = True Then
                        ' Bold rows use a fixed 11-point size, while regular rows use the captured
                        ' designer size.
                        .Font = New Font(.Font.FontFamily.Name, 11.0, FontStyle.Bold)
                    Else
                        .Font = New Font(.Font.FontFamily.Name, DefaultFontContent, FontStyle.Regular)
                    End If
                    .Height = CInt(DefaultHeightContent)
                End With
                pnlContent.Controls.Add(itmLbl)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + MethodInfo.GetCurrentMethod.ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnClickHere_Click(sender As Object, e As EventArgs) Handles btnClickHere.Click
        Try
            ClinkedUrl = oParamRemineUserExpired.click_here_url
            frmMainRef.ClickedUrlRemindUserExpired(ClinkedUrl)
            ' Setting DialogResult closes a modal form. It is reached only if the main-form call
            ' did not throw.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + MethodInfo.GetCurrentMethod.ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub chkNotDisplayAgian_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotDisplayAgian.CheckedChanged
        Dim localConfigFolder As String = MainConfig.LocalConfigRemindUserExpiredPath
        ' The same product version always maps to the same marker file.
        Dim FilenameCheckReminding As String = Application.ProductVersion.ToString().Trim().ToLower + ".ini"
        ' A fresh GUID is written each time, so the file's content differs on every write.
        Dim mdtValue As String = System.Guid.NewGuid().ToString.Trim


        Try
            ' Creating the folder first keeps the later write from failing on a missing directory.
            If System.IO.Directory.Exists(MainConfig.LocalConfigRemindUserExpiredPath) = False Then
                System.IO.Directory.CreateDirectory(MainConfig.LocalConfigRemindUserExpiredPath)
            End If
            localConfigFolder = System.IO.Path.Combine(localConfigFolder, FilenameCheckReminding)

            If chkNotDisplayAgian.Checked Then
                If System.IO.File.Exists(localConfigFolder) = False Then
                Else
                    FileIO.FileSystem.DeleteFile(localConfigFolder, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                End If
                ' The file is deleted just before this write, so the append flag still leaves a
                ' single GUID in it.
                My.Computer.FileSystem.WriteAllText(localConfigFolder, mdtValue, True)
            Else
                ' Unchecking removes the marker, and nothing happens if it is already gone.
                If System.IO.File.Exists(localConfigFolder) = True Then
                    FileIO.FileSystem.DeleteFile(localConfigFolder, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + MethodInfo.GetCurrentMethod.ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmRemindUserExpiredF_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' Centers the button in Panel2 once the form is shown. For example, a panel width of
            ' 400 and a button width of 120 give X = 200 - 60 = 140, and Y is left unchanged.
            btnClickHere.Location = New Point(CInt((Panel2.Width / 2) - (btnClickHere.Width / 2)), btnClickHere.Location.Y)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString + ", " + MethodInfo.GetCurrentMethod.ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
