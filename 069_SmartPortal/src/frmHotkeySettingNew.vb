''' <summary>
''' Creates a frmDialogHotkey control in code, docks it to fill pnlMain and keeps it in a WithEvents
''' field so handlers can attach to its events; errors during creation are logged instead of thrown.
''' </summary>
Public Class frmHotKeySettingNew

    Private Sub NewControl()

        Try

            With Me
                .wcHotKeySetting = New TorneRel.Windows.Forms.Hotkey.frmDialogHotkey
                .wcHotKeySetting.Name = "fenriVanBuySell1"
                .pnlMain.Controls.Add(Me.wcHotKeySetting)
                Me.wcHotKeySetting.Dock = DockStyle.Fill
                .AllowDrop = False
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Stays Nothing until NewControl assigns it.
    ''' </summary>
    Friend WithEvents wcHotKeySetting As TorneRel.Windows.Forms.Hotkey.frmDialogHotkey = Nothing

End Class
