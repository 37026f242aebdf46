' Handles drops onto the user panel, hover focus for four panels, and the template-sync checkbox.
' A drop calls UploadTemplate only when its text payload equals ListViewTemplate.Name, so a drag
' source must supply that name as text. The checkbox writes a Y/N flag into MainGeneral only while
' b_load is True. The drag and checkbox handlers log exceptions instead of rethrowing them.
Partial Public Class frmDialogTemplate
    Inherits SmartPortal.MasterForm

    Private Sub pnlUser_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            ' Copy is offered for any payload; the payload is checked only on drop.
            e.Effect = DragDropEffects.Copy
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                           System.Reflection.MethodBase.GetCurrentMethod.ToString & _
                           " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub pnlUser_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim aString As String = CStr(e.Data.GetData(DataFormats.Text))

            ' Any other dropped text is ignored.
            If aString = ListViewTemplate.Name Then
                UploadTemplate()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                           System.Reflection.MethodBase.GetCurrentMethod.ToString & _
                           " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub pnlUser_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focusing the panel on hover lets it take keyboard input without a click.
        pnlUser.Focus()
    End Sub

    Private Sub pnlBroker_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        pnlBroker.Focus()
    End Sub

    Private Sub pnlSpecial_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        pnlSpecial.Focus()
    End Sub

    Private Sub pnlSystem_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        pnlSystem.Focus()
    End Sub

    Private Sub cbAlwayChecktemplateserver_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' While b_load is not True, toggling the box leaves MainGeneral unchanged.
            If b_load = True Then
                If cbAlwayChecktemplateserver.Checked = True Then
                    MainGeneral.AlwaysSyncTemplateToServer = "Y"
                Else
                    MainGeneral.AlwaysSyncTemplateToServer = "N"
                End If
                ' Filename is set again after each accepted change, pointing MainGeneral at the
                ' local general config file.
                MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                           System.Reflection.MethodBase.GetCurrentMethod.ToString & _
                           " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
