' Prepares the settings dialog on its first load: it builds the category tree, takes working
' setting objects from the global general, font and connection settings, and fills the proxy and
' domain controls from the connection object. Closing the form always saves the theme list. The
' bLoaded flag ties the pieces together: the first-load block runs only while it is false, and
' bConnectionChanged accepts writes only once it is true. Any exception during Load is logged, not
' rethrown.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class frmDialogSetting
    Inherits MasterForm

    Public Property bConnectionChanged() As Boolean
        Get
            Return _bConnectionChanged
        End Get
        Set(ByVal Value As Boolean)
            ' A write made before bLoaded becomes true is dropped, so the flag keeps whatever
            ' value it already had.
            If bLoaded Then
                _bConnectionChanged = Value
            End If
        End Set
    End Property
    Private Sub frmDialogSetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, whether or not the user confirmed any changes.
        SaveListThemes()
    End Sub
    Private Sub frmDialogSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' This guard stops a repeated Load from adding duplicate root nodes and from reloading
            ' the working objects.
            If (Not bLoaded) Then
                'Create Root Notes
                TreeView1.Nodes.Add(My.Resources.resSettingMenu.TEXT_SETTING_GENERAL, My.Resources.resSettingMenu.TEXT_SETTING_GENERAL)

                NodeTheme = TreeView1.Nodes.Add(My.Resources.resSettingMenu.TEXT_SETTING_THEME, My.Resources.resSettingMenu.TEXT_SETTING_THEME)
                TreeView1.Nodes.Add(My.Resources.resSettingMenu.TEXT_SETTING_FONT, My.Resources.resSettingMenu.TEXT_SETTING_FONT)
                ' Node order matters here: the connection node is the fourth root, at index 3, and
                ' the IsConnectionLoad branch selects it by that position.
                TreeView1.Nodes.Add(My.Resources.resSettingMenu.TEXT_SETTING_CONNECTION, My.Resources.resSettingMenu.TEXT_SETTING_CONNECTION)
                TreeView1.Nodes.Add(My.Resources.resSettingMenu.TEXT_SETTING_DEFAULT, My.Resources.resSettingMenu.TEXT_SETTING_DEFAULT)

                CreateListThemeItem()


                TreeView1.ExpandAll()


                'Copy gia tri hien tai
                ObjGeneral = New clsGeneralSetting()
                ' The object created on the line above is replaced at once by the result of Clone
                ' on the global setting.
                ObjGeneral = mdlMain.MainGeneral.Clone()

                ObjFont = New clsFontSetting()
                ObjFont = mdlMain.MainFont.Clone()
                If ObjFont.doChangeAllTemplate Then
                    rb_font_all.Checked = True
                Else
                    rb_font_current.Checked = True
                End If
                ObjConnection = New clsConnectionSetting()
                ObjConnection = mdlMain.MainConnection.Clone()

                ' The test trims and lowercases the name, so " ms sans serif" also becomes
                ' "Microsoft Sans Serif" before the property grid shows it.
                If ObjFont.FontName.Trim().ToLower() = "MS Sans Serif".Trim().ToLower() Then
                    ObjFont.FontName = "Microsoft Sans Serif"
                End If
                PropertyGridFont.SelectedObject = ObjFont

                HideAllPanel()
                GroupBoxGeneral.Visible = True


                'Load Connection
                UpdateGeneral()
                ' Only the exact string "Y" counts as using a firewall. Any other value, including
                ' "y" or an empty string, disables the whole proxy group.
                If ObjConnection.Firewall = "Y" Then
                    RadioButton_NotUsingFirewall.Checked = False
                    RadioButton_UsingFirewall.Checked = True

                    GroupBox_Proxy.Enabled = True
                    ComboBox_ProxyType.Enabled = True
                    TextBox_ProxyAddress.Enabled = True
                    TextBox_ProxyPort.Enabled = True

                    ' Authentication is read only when the firewall is on. When it is off, the
                    ' whole proxy group is disabled instead.
                    If ObjConnection.Authentication = "Y" Then
                        CheckBox_Authentication.Checked = True
                        TextBox_ProxyUsername.Enabled = True
                        TextBox_ProxyPassword.Enabled = True
                        tbDomain.Enabled = True
                        GroupBoxAuthenDomain.Enabled = True
                    Else
                        TextBox_ProxyUsername.Enabled = False
                        TextBox_ProxyPassword.Enabled = False
                        tbDomain.Enabled = False
                        GroupBoxAuthenDomain.Enabled = False
                    End If
                Else
                    RadioButton_NotUsingFirewall.Checked = True
                    RadioButton_UsingFirewall.Checked = False

                    GroupBox_Proxy.Enabled = False
                    tbDomain.Enabled = False
                    GroupBoxAuthenDomain.Enabled = False
                End If

                ' When IsConnectionLoad is set, the dialog opens on the connection page rather
                ' than the general page.
                If IsConnectionLoad Then
                    TreeView1.SelectedNode = TreeView1.Nodes.Item(3)
                    GroupBoxConnection.BringToFront()
                    GroupBoxConnection.Visible = True
                End If

                '  load cau hinh
                ComboBox_ProxyType.Text = ObjConnection.ProxyType
                TextBox_ProxyAddress.Text = ObjConnection.ProxyAddress
                TextBox_ProxyPort.Text = ObjConnection.ProxyPort
                TextBox_ProxyUsername.Text = ObjConnection.ProxyUsername
                TextBox_ProxyPassword.Text = ObjConnection.ProxyPassword
                tbDomain.Text = ObjConnection.ProxyUsernameOptional

                ' Any value other than username selects the second option.
                If ObjConnection.WebServiceDomain = clsConnectionSetting.DomainAuthenTypes.username Then
                    rb_ws_1.Checked = True
                Else
                    rb_ws_2.Checked = True
                End If

                If ObjConnection.RealtimeDomain = clsConnectionSetting.DomainAuthenTypes.username Then
                    rb_bc_1.Checked = True
                Else
                    rb_bc_2.Checked = True
                End If

                If ObjConnection.ByPassWebService = "Y" Then
                    cbBpWebService.Checked = True
                Else
                    cbBpWebService.Checked = False
                End If
                If ObjConnection.ByPassRealtime = "Y" Then
                    cbBpRealtime.Checked = True
                Else
                    cbBpRealtime.Checked = False
                End If


                ' Button2 starts disabled on first load.
                Button2.Enabled = False


            End If
            ' bLoaded is set only after all controls are filled, which turns on the
            ' bConnectionChanged setter.
            Me.bLoaded = True
            Me.userResizable = False


            ' The lines from here on run on every Load, not just the first.
            UpdateCheckBoxValue(Me.CheckBox_All_NewsBar, mdlMain.MainGeneral.NewsBar)

            If Not mdlMain.SupportBCS Then
                CheckBox_BCS_NewsBar.Enabled = False
                chkAlwaysUseDefault.Visible = False
            End If

            ' These controls are hidden here regardless of SupportBCS, so SupportBCS only affects
            ' whether CheckBox_BCS_NewsBar is enabled.
            CheckBox_BCS_NewsBar.Visible = False
            chkAlwaysUseDefault.Visible = False
            cbuseSmartbrowser.Visible = False
        Catch ex As Exception
            ' The log entry records the declaring type, the method, the exception message and the
            ' line number from GetErrorLineNumber.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
