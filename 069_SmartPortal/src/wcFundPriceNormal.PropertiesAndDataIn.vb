' Builds the fund price grid control inside this module form. It applies display settings from the
' controller and filters incoming text messages before they reach the base form. NewControl
' creates wcPriceFund1 and wires it to the service URL, proxy and context menu. RefreshProperties
' pushes colours, font and link flags into the control and marks the active link entries in the
' menu. DataInText forwards to the base handler only messages whose type passes CheckMsg and whose
' symbol, if any, is held on a page of the control.
Imports nsoftware
Imports TorneRel.Windows.Forms.PriceFundMultiPage
Imports System.ComponentModel

Partial Public Class wcFundPriceNormal : Inherits frmMainModule

    Public Overrides Sub RefreshProperties()
        Try
            ' Returns quietly when called before NewControl has created the control, so no setting
            ' is applied to a missing grid.
            If Me.wcPriceFund1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            UpdateFlash()

            ' Colour settings are HTML strings such as "#FF0000", converted here to Color values.
            wcPriceFund1.FlashColor = ColorTranslator.FromHtml(Me.Controller.FlashColor)

            wcPriceFund1.BgColor = ColorTranslator.FromHtml(Me.Controller.BgColor)
            wcPriceFund1.GridColor = ColorTranslator.FromHtml(Me.Controller.GridColor)

            wcPriceFund1.FontSize = CInt(Controller.FontSize)
            wcPriceFund1.FontName = Controller.FontName

            wcPriceFund1.BidOffVolUpColor = BidOffVolUpColor
            wcPriceFund1.BidOffVolDownColor = BidOffVolDownColor

            FormLink = Me.Controller.Link1
            FormLink2 = Me.Controller.Link2
            FormLink3 = Me.Controller.Link3
            FormLink4 = Me.Controller.Link4

            ' Menu entries are matched by their localized text. Each link item shows image 3 of
            ' ImageList1 when its flag is set and no image otherwise. An entry whose text matches
            ' none of the four resources is left unchanged.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If

                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub InitialDisplayPOVolume()
        Try
            ' Reset first so the column stays hidden unless the permission table holds the PO
            ' volume feature.
            wcPriceFund1.DisplayPOVol = False
            If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then
                wcPriceFund1.DisplayPOVol = True
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try

            ' If the check itself throws, the exception is swallowed and the message is still
            ' forwarded to the base handler.
            Try
                If CheckMsg(MsgType) = False Then Exit Sub

                ' An empty symbol skips the filter. A non-empty one is searched in every page's
                ' symbol list. A match uses Exit Try to jump past the Exit Sub to the base call,
                ' so a symbol held only on page 2 still passes. No match ends the method.
                If Symbol <> "" Then
                    For i As Integer = 0 To wcPriceFund1.oPages.ListOfSymbols.Count - 1
                        If wcPriceFund1.oPages.ListOfSymbols(i).ListOfSymbol.ContainsKey(Symbol) Then
                            Exit Try
                        End If
                    Next
                    Exit Sub
                End If

            Catch exCheck As Exception
            End Try

            MyBase.DataInText(Text, MsgType, Symbol)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub NewControl()
        Try
            ' Designer components such as ToolStripPrice, ContextMenuStrip1 and ImageList1 are
            ' created first, since the lines below read them.
            Me.InitializeComponent()

            With Me

                Me.wcPriceFund1 = New TorneRel.Windows.Forms.PriceFundMultiPage.ucPriceFundMultiPage

                Me.wcPriceFund1.Name = "wcPriceFund1"
                Me.wcPriceFund1.KeyAuth = MainConfig.UserID

                Me.wcPriceFund1.SetIProxy = MainConfig.Myproxy
                Me.wcPriceFund1.SetMyKeepAlive = MainConfig.KeepAlive
                Me.wcPriceFund1.SetMyTimeOut = MainConfig.TimeoutWS

                Me.wcPriceFund1.URL = MainConfig.WebServiceFundUrl
                Me.wcPriceFund1.ContextMenuStrip = ContextMenuStrip1

                Me.AddControl(Me.wcPriceFund1)
                Me.wcPriceFund1.Top = ToolStripPrice.Height + 1
                Me.wcPriceFund1.Dock = System.Windows.Forms.DockStyle.Fill

                Me.wcPriceFund1.TimeServer = MainConfig.DateTimeServer

                ' The grid list starts one pixel below the price toolbar.
                Me.wcPriceFund1.oGridList.TopPos = ToolStripPrice.Height + 1

                RefControl = Me.wcPriceFund1
                MyBase.AddContextMenu()

                UseQueue(1, False)
                AddSetColorControls()

            End With

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
