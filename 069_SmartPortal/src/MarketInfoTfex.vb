''' <summary>
''' Hosts a market-information grid control inside the portal's module frame and relays that
''' control's events to the main window and the base class. NewControl creates the control, copies
''' connection settings from MainConfig, docks it and attaches the context menu. Once the Controller
''' is assigned while Authorize is True, LoadTemplate asks the control to load its data.
''' RefreshProperties and UpdateColor push controller settings and the MainColor palette onto the
''' control. Symbols from double-click, open-with and drag events are trimmed and given a "_CON"
''' suffix before being passed on, and most methods log exceptions through AddErrorToLog instead of
''' letting them propagate.
''' </summary>
Public Class MarketInfoTfex
   Inherits frmMainModule

   Public Overrides Sub NewControl()
      Try

         With Me
            ' The control must exist before LoadTemplate runs, because LoadTemplate does not check
            ' for Nothing. If construction fails here, the later Nothing guards make the other
            ' updates exit quietly.
            Me.wcMarKetInfoTfex = New TorneRel.Windows.Forms.MarketInfoTfex.wcMarketInfoTfex
            .wcMarKetInfoTfex.Name = "wcMarKetInfoTfex"

            .wcMarKetInfoTfex.KeyAuth = MainConfig.UserID
            .wcMarKetInfoTfex.SetIProxy = MainConfig.Myproxy
            .wcMarKetInfoTfex.SetMyHttpVersion = MainConfig.ProtocalVersion
            .wcMarKetInfoTfex.SetMyKeepAlive = MainConfig.KeepAlive
            .wcMarKetInfoTfex.SetMySoapVersion = MainConfig.SoapVersion
            .wcMarKetInfoTfex.SetMyTimeOut = MainConfig.TimeoutWS
            .wcMarKetInfoTfex.Url = MainConfig.WebService
            .wcMarKetInfoTfex.ContextMenuStrip = ContextMenuStrip1
            .AddControl(.wcMarKetInfoTfex)
            ' RefControl and the context menu are set only after the control has been added to the
            ' frame, so the base class sees the hosted control when it builds the menu.
            Me.RefControl = .wcMarKetInfoTfex
            .wcMarKetInfoTfex.Dock = DockStyle.Fill
            MyBase.AddContextMenu()
            UseQueue(1)
            .AllowDrop = False

         End With

      Catch ex As Exception
         ' The log entry joins the declaring type, the method signature, the exception message and
         ' the error line, separated by commas.
         AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub


   <System.Xml.Serialization.XmlIgnore()> _
   Public Overrides Property Controller() As ModuleController
      Get
         Return MyBase.Controller
      End Get
      Set(ByVal Value As ModuleController)
         MyBase.Controller = Value
         ' Loading is triggered only by this setter. Assigning a Controller while Authorize is
         ' False stores it but loads nothing.
         If Authorize = True Then
            LoadTemplate()
         End If
      End Set
   End Property

   Public Overrides Sub LoadTemplate()
      Try

         Me.wcMarKetInfoTfex.LoadControl()

      Catch ex As Exception
         AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   Public Overrides Sub RefreshProperties()
      Try

         If wcMarKetInfoTfex Is Nothing Then Exit Sub

         ' FromHtml accepts values such as "#FFFFFF" or a colour name. An invalid string throws,
         ' the rest of this method is skipped, and font and link settings stay unapplied.
         Me.wcMarKetInfoTfex.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
         Me.wcMarKetInfoTfex.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
         ' CInt turns a text size such as "9" into 9, and non-numeric text throws.
         Me.wcMarKetInfoTfex.FontSize = CInt(Controller.FontSize)
         Me.wcMarKetInfoTfex.FontName = Controller.FontName
         FormLink = Controller.Link1
         FormLink2 = Controller.Link2
         FormLink3 = Controller.Link3
         FormLink4 = Controller.Link4

         Dim mnuItem As ToolStripItem
         ' Items are matched by their visible text against the resource strings, so an item whose
         ' text differs from those strings is never updated. For example, when FormLink2 is True,
         ' the second link item gets image 3 and the others are cleared.
         For Each mnuItem In Me.LinkToolStripMenuItem.DropDownItems
            Select Case mnuItem.Text
               Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                  If FormLink = True Then
                     mnuItem.Image = Me.ImageList1.Images(3)
                  Else
                     mnuItem.Image = Nothing
                  End If
               Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                  If FormLink2 = True Then
                     mnuItem.Image = Me.ImageList1.Images(3)
                  Else
                     mnuItem.Image = Nothing
                  End If
               Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                  If FormLink3 = True Then
                     mnuItem.Image = Me.ImageList1.Images(3)
                  Else
                     mnuItem.Image = Nothing
                  End If
               Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                  If FormLink4 = True Then
                     mnuItem.Image = Me.ImageList1.Images(3)
                  Else
                     mnuItem.Image = Nothing
                  End If

            End Select
         Next

      Catch ex As Exception
         AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub

   ''' <summary>
   ''' These palette colours also overwrite BgColor and GridColor set in RefreshProperties, so
   ''' whichever of the two runs last decides the result.
   ''' </summary>
   Public Overrides Sub UpdateColor()
      Try
         If wcMarKetInfoTfex Is Nothing Then Exit Sub
         With wcMarKetInfoTfex
            .VolumeColor = MainColor.Volume
            .BgColor = MainColor.Bg
            .GridColor = MainColor.Grid
            .HeaderBgColor = MainColor.HeaderBg
            .FontHeaderColor = MainColor.FontHeader
            .NormalColor = MainColor.Normal
            .DateTimeColor = MainColor.DateTime
            .SubHeaderBgColor = MainColor.SubHeaderBg
         End With
      Catch ex As Exception
         AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   Protected Overrides Sub AddContextMenu()
      MyBase.AddContextMenu()
   End Sub
   Public Overrides Sub UpdateAutoComplete()

   End Sub
   Public Overrides Sub UpdateFlash()

   End Sub

   Private Sub wcMarKetInfoTfex_Activated() Handles wcMarKetInfoTfex.Activated
      MyBase.Active()
   End Sub

   ''' <summary>
   ''' A blank or whitespace symbol does nothing, while " XYZ " opens the graph for "XYZ_CON".
   ''' </summary>
   Private Sub wcMarKetInfoTfex_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcMarKetInfoTfex.DoubleClickColumn
      Try
         If Symbol.Trim <> "" Then
            mdiPortal.OpenGraph(Symbol.Trim & "_CON")
         End If
      Catch ex As Exception
         AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub

   Private Sub wcMarKetInfoTfex_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcMarKetInfoTfex.SendErrorMsg
      Me.SendErrorMsg(SubName, ErrorMsg)
   End Sub

   Private Sub wcMarKetInfoTfex_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcMarKetInfoTfex.LoadComplete
      Me.LoadComplete(Symbol, TypeSymbol)
   End Sub
   Private Sub wcMarKetInfoTfex_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcMarKetInfoTfex.StartGetWs
      Me.StartGetWs(Symbol, TypeSymbol)
   End Sub

   Private Sub wcMarKetInfoTfex_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcMarKetInfoTfex.MouseLeaveColumn
      ' The guard stops a late event from reaching mdiPortal after the control has been released.
      If wcMarKetInfoTfex Is Nothing Then Exit Sub
      mdiPortal.MouseLeaveColumn(bTooltimActive)
   End Sub
   Private Sub wcMarKetInfoTfex_MouseOverColumn(ByVal strColumn As String) Handles wcMarKetInfoTfex.MouseOverColumn
      If wcMarKetInfoTfex Is Nothing Then Exit Sub
      mdiPortal.MouseOverColumn(Me.wcMarKetInfoTfex.PictureBox, strColumn)
   End Sub

   ''' <summary>
   ''' Unlike the other handlers, a blank symbol is still forwarded to the base class, as an empty
   ''' string without the suffix.
   ''' </summary>
   Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcMarKetInfoTfex.OpenWith

      If Symbol.Trim <> "" Then
         MyBase.SetValue_OpenWith(Symbol.Trim & "_CON")
      Else
         MyBase.SetValue_OpenWith(Symbol.Trim)
      End If
   End Sub

   ''' <summary>
   ''' The drag colour is passed through unchanged, and only non-blank symbols are forwarded.
   ''' </summary>
   Private Sub wcMarKetInfoTfex_Drag(ByVal strSymbol As String, ByVal Color As Color) Handles wcMarKetInfoTfex.Drag
      If strSymbol.Trim <> "" Then
         frmMainAppRef.Drag(strSymbol.Trim & "_CON", Color)
      End If
   End Sub

   ''' <summary>
   ''' The control's disable and enable events map to hiding and showing the frame's loading
   ''' indicator.
   ''' </summary>
   Private Sub wcMarKetInfoTfex_Disableloading() Handles wcMarKetInfoTfex.Disableloading
      SetHideLoading()
   End Sub

   Private Sub wcMarKetInfoTfex_EnableLoading() Handles wcMarKetInfoTfex.EnableLoading
      SetShowLoading()
   End Sub
End Class
