' Builds the all-symbols tree in frmAllSymbol.TreeViewCustom, loads chart templates into the chart
' combo boxes, and starts the symbol description work. ShowDescription starts a new
' BackgroundWorker for each call; its DoWork handler sends ShowDecscriptionProcess back to the
' form's thread, and its completion handler disposes the worker. SetChartTemplateToCombo calls the
' template web service, retrying it, and turns each returned row into a ModuleController. Each
' accepted row is added to both combo boxes and to dictChartTemplates. Each Create* method appends
' one or more top-level groups to the tree from lists held in the form's fields, so the order in
' which a caller runs them sets the order of the groups.
Imports System.Threading
Imports System.ComponentModel

Imports TorneRel.windows.Forms
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Libraries.WebService

Imports TorneRel.tordanoTradeHelper

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Declaration"
#End Region

#Region "Set Symbol Description"
    ''' <summary>
    ''' Runs once the worker finishes, so each worker made by ShowDescription is disposed after its
    ''' single run; setting sender to Nothing only clears this handler's own parameter.
    ''' </summary>
    Private Sub bgShowDescription_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a pool thread; ShowDecscriptionProcess works with the form, so it is marshalled to
    ''' the UI thread through Invoke, which blocks this worker until the call ends, so
    ''' RunWorkerCompleted only fires afterwards.
    ''' </summary>
    Private Sub bgShowDescription_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            If InvokeRequired Then
                Dim d As ShowDescriptionProcessHandler = AddressOf ShowDecscriptionProcess
                Invoke(d, New Object() {e.Argument})
            Else
                ' Taken when no marshalling is needed; the boxed Boolean that RunWorkerAsync
                ' passed in is converted back here.
                ShowDecscriptionProcess(CBool(e.Argument))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once; bAction travels as the worker's argument to DoWork, and the handlers are
    ''' attached before RunWorkerAsync so neither event can be missed.
    ''' </summary>
    Private Sub ShowDescription(ByVal bAction As Boolean)
        Try
            Dim bg As New BackgroundWorker()

            AddHandler bg.DoWork, AddressOf bgShowDescription_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgShowDescription_RunWorkerCompleted

            bg.RunWorkerAsync(bAction)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Set Tree Default"
    Public Sub SetChartTemplateToCombo()

        Try
            ' GetChartCriteriaParam
            Dim strResult As String = "", strResultJson As String = ""
            Dim numOfDisplay As Integer, retryCount As Integer, strParam As String = ""
            retryCount = 0
            ' numOfDisplay is used as the maximum number of web service attempts in the loop
            ' below, so at most 10 calls are made.
            numOfDisplay = 10
            strParam = ""
            Dim webservice As New wsRef.Service
            Dim params = New GetChartCriteriaParam

            Dim jsonResult As GetChartCriteriaResult = Nothing
            With webservice
                .Url = MainConfig.WebServiceTemplate
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
                .userAgent = GetKeyUserAgentTemplateWS()
                .UserAgent = GetKeyUserAgentTemplateWS()
            End With

            ' The user id inside the JSON payload is trimmed and lower-cased, while ReturnValue
            ' below receives MainConfig.UserID unchanged.
            params.user_id = MainConfig.UserID.Trim.ToLower()
            strParam = Newtonsoft.Json.JsonConvert.SerializeObject(params)

            ' The serialized parameters are sent as UTF-8 bytes encoded in Base64 rather than as
            ' raw JSON text.
            Dim bytesArray = System.Text.Encoding.UTF8.GetBytes(strParam)
            strResultJson = Convert.ToBase64String(bytesArray)

            Dim ex As Exception = Nothing
            ' Stops at the first non-empty reply that does not contain both "exception" and
            ' "error"; an empty reply, a thrown call or a reply with both words leads to another
            ' try. For example, ten replies of "Exception: error" make ten calls, and the last
            ' reply is still passed on below; a reply with only "error" in it is accepted at once.
            Do
                Try
                    retryCount += 1
                    AddLogsTaggingGetWS("NEW_TEMPLATE_0037", webservice.Url)
                    strResult = webservice.ReturnValue(MainConfig.UserID, "NEW_TEMPLATE_0037", strResultJson)
                Catch exx As Exception
                    strResult = ""
                    ex = exx
                End Try
                If strResult <> "" Then
                    ' Lower-casing and CompareMethod.Text both make the match case-insensitive, so
                    ' "EXCEPTION" and "Exception" are treated alike.
                    If InStr(strResult.ToLower, "exception", CompareMethod.Text) > 0 AndAlso InStr(strResult.ToLower, "error", CompareMethod.Text) > 0 Then

                    Else
                        Exit Do
                    End If
                End If
            Loop While retryCount < numOfDisplay

            ' Both combos are cleared before the result is checked, so if every attempt fails they
            ' stay empty, while dictChartTemplates keeps its previous entries.
            ComboBoxChart.Items.Clear()
            If Not frmToolsGraph Is Nothing Then
                frmToolsGraph.ComboBoxChart.Items.Clear()
            End If

            If Not strResult = "" Then
                ' A reply that is not valid JSON throws here and goes to the outer Catch, leaving
                ' the combos empty and dictChartTemplates as it was.
                jsonResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of GetChartCriteriaResult)(strResult)
                If dictChartTemplates Is Nothing Then
                    dictChartTemplates = New Dictionary(Of String, ChartTemplateItem)
                End If
                dictChartTemplates.Clear()
                If Not jsonResult Is Nothing AndAlso
                    Not jsonResult.data Is Nothing AndAlso
                    Not jsonResult.data.Rows Is Nothing AndAlso
                    jsonResult.data.Rows.Count > 0 Then

                    Dim rowName As String = ""
                    Dim rowValue As String = ""
                    Dim objctr As ModuleController
                    For Each row As DataRow In jsonResult.data.Rows
                        rowName = row("name").ToString()
                        rowValue = row("value").ToString()
                        ' Rows whose value cannot be converted to a ModuleController are skipped
                        ' entirely, so they appear in neither combo nor the dictionary.
                        objctr = CType(ConvertTemplateDataTypeToObject(rowValue, GetType(ModuleController), ""), ModuleController)
                        If objctr Is Nothing Then
                            Continue For
                        End If
                        ' Names are added to the combos before the duplicate check, so two rows
                        ' named "A" show "A" twice in each combo, while the dictionary holds only
                        ' the later row's data.
                        ComboBoxChart.Items.Add(rowName)
                        If Not frmToolsGraph Is Nothing Then
                            frmToolsGraph.ComboBoxChart.Items.Add(rowName)
                        End If
                        If Not dictChartTemplates.ContainsKey(rowName) Then
                            Dim templateItem As New ChartTemplateItem
                            With templateItem
                                .data = objctr
                                .binary = rowValue
                                .name = rowName
                                dictChartTemplates.Add(.name, templateItem)
                            End With
                        Else
                            ' A key can only already exist here because of an earlier row in this
                            ' same reply, since the dictionary was cleared above; the later row's
                            ' value and object replace the earlier ones.
                            With dictChartTemplates(rowName)
                                .binary = rowValue
                                .data = objctr
                            End With
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds three groups, Foreign Index, Foreign Exchange and Foreign Commodities, even when a list
    ''' is empty; each child gets a resource key naming its group and the symbol's FullName as text.
    ''' If an error occurs, groups already added stay in the tree.
    ''' </summary>
    Private Sub CreateTForeign()
        Dim myNode As TreeNode
        Try

            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add("Foreign Index")
            For Each objSmb As clsSymbolForeign In m_FOREIGN.ForeignIndex
                myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FOREIGN_INDEX, objSmb.FullName)
            Next

            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add("Foreign Exchange")
            For Each objSmb As clsSymbolForeign In m_FOREIGN.ForeignExchange
                myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FOREIGN_EXCHANGE, objSmb.FullName)
            Next

            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add("Foreign Commodities")
            For Each objSmb As clsSymbolForeign In m_FOREIGN.ForeignComodities
                myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FOREIGN_COMODITIES, objSmb.FullName)
            Next
            myNode = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Fund group is added only when m_Fund holds at least one item, and each child carries the
    ''' TEXT_FUND key with the fund symbol as its text.
    ''' </summary>
    Private Sub CreateTFundSymbol()
        Dim myNode As TreeNode
        Try
            myNode = Nothing
            If Not m_Fund Is Nothing AndAlso m_Fund.Count > 0 Then
                myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FUND)
                For Each objSmb As SymbolFundItem In m_Fund
                    myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FUND, objSmb.Symbol)
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Builds the TFEX group: the instrument list from service call "0022" gives the sub-groups,
    ''' then future and option symbols are placed under the sub-group matching their instrument type
    ''' id.
    ''' </summary>
    Private Sub CreateTTfex()
        Dim myNode As TreeNode
        Try

            Dim webservice As New wsRef.Service
            With webservice

                .Url = MainConfig.WebService
                .Proxy = MainConfig.Myproxy
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion

            End With
            Dim InstrumentList As String
            AddLogsTaggingGetWS("0022", webservice.Url)
            ' The call runs on the calling thread and waits up to the configured timeout before
            ' the tree can continue.
            InstrumentList = webservice.ReturnValue(MainConfig.UserID, "0022", "")

            Dim arrInstrumentType() As String = Nothing
            Dim arrInstrumentValue() As String = Nothing
            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add("Thailand Future Exchange(TFEX)")
            Dim dictState As New Dictionary(Of String, TreeNode)
            If Not InstrumentList = "" Then
                ' Entries are split on ";" and each entry on ","; field 0 is the sub-group text
                ' and field 1 the type id key. For example "Futures,1;Options,2" gives sub-groups
                ' Futures and Options under ids "1" and "2". A repeated id makes Dictionary.Add
                ' throw, which ends the tree build at the Catch with only part of it made.
                arrInstrumentType = InstrumentList.Split(CChar(";"))
                Dim i As Integer
                For i = 0 To arrInstrumentType.Length - 1
                    arrInstrumentValue = arrInstrumentType(i).Split(CChar(","))
                    dictState.Add(arrInstrumentValue(1), myNode.Nodes.Add(arrInstrumentValue(0)))

                Next
            End If

            ' Symbols whose instrument type id was not in the returned list are left out of the
            ' tree; with an empty list every symbol is left out and the TFEX group stays empty.
            For Each objSmb As clsSymbolTFEX In m_TFEX.SymbolFuture
                If dictState.ContainsKey(objSmb.InStrumentTypeID) Then
                    dictState(objSmb.InStrumentTypeID).Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLTFEX, objSmb.Symbol)
                End If

            Next
            For Each objSmb As clsSymbolTFEX In m_TFEX.SymbolOption
                If dictState.ContainsKey(objSmb.InStrumentTypeID) Then
                    dictState(objSmb.InStrumentTypeID).Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLTFEX, objSmb.Symbol)
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block, so an error here reaches the caller; the group node and each child use the
    ''' TEXT_SETHD key.
    ''' </summary>
    Private Sub CreateSETHD() '*** Set ***
        Dim myNode As TreeNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETHD, "SET High Dividend 30 Index (SETHD)")
        For Each strSymbol As String In strListSETHD
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETHD, strSymbol)
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as CreateSETHD, using the TEXT_SETCLMV key and strListSETCLMV.
    ''' </summary>
    Private Sub CreateSETCLMV() '*** Set ***
        Dim myNode As TreeNode = Nothing
        myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETCLMV, "SET CLMV Exposure Index (SETCLMV)")
        For Each strSymbol As String In strListSETCLMV
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETCLMV, strSymbol)
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' bIsSupportSETTHSIChangeName decides both the group's key and label and the key given to
    ''' every child, so the group and its children always share one key.
    ''' </summary>
    Private Sub CreateSETTHSI() '*** Set ***
        Dim myNode As TreeNode = Nothing
        If Not bIsSupportSETTHSIChangeName Then
            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETTHSI, "SET THSI Index (SETTHSI)")
        Else
            myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(strSETTHSIUseName, "SET ESG Index (SETESG)")
        End If
        For Each strSymbol As String In strListSETTHSI
            If Not bIsSupportSETTHSIChangeName Then
                myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETTHSI, strSymbol)
            Else
                myNode.Nodes.Add(strSETTHSIUseName, strSymbol)
            End If
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' The group is added only when bIsSupportSET50FF is set; strSET50FFUseName serves as the key
    ''' of the group and of every child and also appears in the label.
    ''' </summary>
    Private Sub CreateSET50FF()
        Dim myNode As TreeNode
        Try
            If bIsSupportSET50FF Then
                myNode = Nothing
                myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(strSET50FFUseName, "SET50 Free Float Adjusted Market Capitalization Weighted Index (" & strSET50FFUseName & ")")
                For Each strSymbol As String In strListSET50FF
                    myNode.Nodes.Add(strSET50FFUseName, strSymbol)
                Next
                myNode = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same as CreateSET50FF but driven by bIsSupportSET100FF, strSET100FFUseName and
    ''' strListSET100FF.
    ''' </summary>
    Private Sub CreateSET100FF()
        Dim myNode As TreeNode
        Try
            If bIsSupportSET100FF Then
                myNode = Nothing
                myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(strSET100FFUseName, "SET100 Free Float Adjusted Market Capitalization Weighted Index (" & strSET100FFUseName & ")")
                For Each strSymbol As String In strListSET100FF
                    myNode.Nodes.Add(strSET100FFUseName, strSymbol)
                Next
                myNode = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as CreateSETHD, using the TEXT_SETWB key and strListSETWB.
    ''' </summary>
    Private Sub CreateSETWB() '*** Set ***
        Dim myNode As TreeNode = Nothing
        myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETWB, "SET Well-Being Index (SETWB)")
        For Each strSymbol As String In strListSETWB
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SETWB, strSymbol)
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as CreateSETHD, using the TEXT_SSET key and strListsSET.
    ''' </summary>
    Private Sub CreateSSET()
        Dim myNode As TreeNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SSET, "sSET Index (sSET)")
        For Each strSymbol As String In strListsSET
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SSET, strSymbol)
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' Adds two groups, SET50 and then SET100; their children carry the TEXT_SYMBOLSET key rather
    ''' than the index's own key.
    ''' </summary>
    Private Sub CreateSET50SET100() '*** Set ***
        Dim myNode As TreeNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SET50, "SET 50 Index (SET50)")
        For Each objSmb As clsSymbol In m_SET.SET50.Symbols
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLSET, objSmb.Name)
        Next
        myNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SET100, "SET 100 Index (SET100)")
        For Each objSmb As clsSymbol In m_SET.SET100.Symbols
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLSET, objSmb.Name)
        Next
        myNode = Nothing
    End Sub

    ''' <summary>
    ''' MAI symbols go directly under the MAI group, followed by foreign and warrant sub-groups
    ''' whose texts come from the Name of those collections.
    ''' </summary>
    Private Sub CreateTMai()
        Dim myNode As TreeNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_MAI, "Market for Alternative Investment (MAI)")
        Dim myNodeParent As TreeNode
        Dim myNodeLeaf As TreeNode

        For Each objSmb As clsSymbol In m_MAI.Symbols
            myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLMAI, objSmb.Name)
        Next

        myNodeParent = myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_FOREIGN, m_MAI.Foreign.Name)
        For Each objSmb As clsSymbol In m_MAI.Foreign.Symbols
            myNodeLeaf = myNodeParent.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLFOREIGN, objSmb.Name)
        Next
        myNodeParent = myNode.Nodes.Add(My.Resources.resTypeSymbol.TEXT_WARRANT, m_MAI.Warrant.Name)
        For Each objSmb As clsSymbol In m_MAI.Warrant.Symbols
            myNodeLeaf = myNodeParent.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SYMBOLWARRANT, objSmb.Name)
        Next
        myNode = Nothing
        myNodeParent = Nothing
        myNodeLeaf = Nothing
    End Sub

    ''' <summary>
    ''' Builds the SET group: an Industry branch of industry, sector and symbol levels, followed by
    ''' one sub-group per share type from dictShareType.
    ''' </summary>
    Private Sub CreateTSet() '*** Set ***
        Dim myNode As TreeNode = frmAllSymbol.TreeViewCustom.Nodes.Add(My.Resources.resTypeSymbol.TEXT_MAI, "Stock Exchange of Thailand (SET)")
        Dim myNodeParent As TreeNode
        Dim myNodeLeaf As TreeNode

        ' The Industry branch node is given an empty key, while each symbol under a sector is
        ' keyed by its own SymbolType.
        myNodeParent = myNode.Nodes.Add("", "Industry")
        For Each objIdt As clsIndustry In m_SET.Industries.Values
            myNodeLeaf = myNodeParent.Nodes.Add(My.Resources.resTypeSymbol.TEXT_INDUSTRY, objIdt.Name)
            For Each objSc As clsSector In objIdt.Sectors
                Dim myNodeSector As TreeNode = myNodeLeaf.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SECTOR, objSc.Name)
                For Each objSmb As clsSymbol In objSc.Symbols
                    myNodeSector.Nodes.Add(objSmb.SymbolType, objSmb.Name)
                Next
            Next
        Next

        Dim strETF As String = ""
        Dim strIDX As String = ""
        Dim bKeepNode As Boolean = False
        ' Each share type gets a node first, which is removed below when bKeepNode is False. bKeepNode
        ' starts False for each key. It becomes True for ETF or when another type adds a symbol,
        ' and False at IDX, so an empty type is removed whatever the types before it.
        For Each strShareTypeKey As String In dictShareType.Keys
            bKeepNode = False
            ' The share type key is the node key and dictShareType's value is the shown text;
            ' nodes that are kept stay in the order of dictShareType's keys.
            myNodeParent = myNode.Nodes.Add(strShareTypeKey, dictShareType.Item(strShareTypeKey))
            If dictShareTypeSymbol.ContainsKey(strShareTypeKey) Then
                ' ETF gets four sub-groups: 1L from dictShareTypeSymbol("ETF"), then 2L, 1R and 2R
                ' from their own lists. This branch always sets bKeepNode.
                If strShareTypeKey = "ETF" Then
                    bKeepNode = True
                    strETF = str1L_ETFKey
                    Dim myETF As TreeNode
                    myETF = myNodeParent.Nodes.Add(strETF, str1L_ETFName)

                    For Each strSymbol As String In dictShareTypeSymbol(strShareTypeKey)
                        strIDX = strSymbol
                        myETF.Nodes.Add(strETF, strIDX)
                    Next

                    ' The 2L, 1R and 2R sub-groups are added even when their lists are empty, and
                    ' each child is keyed by its sub-group's key, so a child node tells which ETF
                    ' group it belongs to.
                    strETF = str2L_ETFKey
                    Dim myETF_2L As TreeNode
                    myETF_2L = myNodeParent.Nodes.Add(strETF, str2L_ETFName)

                    For Each strSymbol As String In arrListOfSymbol2L_LeveragedETFs
                        strIDX = strSymbol
                        myETF_2L.Nodes.Add(strETF, strIDX)
                    Next
                    strETF = str1R_ETFKey
                    Dim myETF_1R As TreeNode
                    myETF_1R = myNodeParent.Nodes.Add(strETF, str1R_ETFName)

                    For Each strSymbol As String In arrListOfSymbol1R_InverseETFs
                        strIDX = strSymbol
                        myETF_1R.Nodes.Add(strETF, strIDX)
                    Next

                    strETF = str2R_ETFKey
                    Dim myETF_2R As TreeNode
                    myETF_2R = myNodeParent.Nodes.Add(strETF, str2R_ETFName)

                    For Each strSymbol As String In arrListOfSymbol2R_LeveragedInverseETFs
                        strIDX = strSymbol
                        myETF_2R.Nodes.Add(strETF, strIDX)
                    Next
                Else
                    ' bKeepNode is only set inside this loop, so a share type with an empty symbol
                    ' list is removed below.
                    For Each strSymbol As String In dictShareTypeSymbol(strShareTypeKey)
                        strIDX = strSymbol
                        myNodeParent.Nodes.Add(strShareTypeKey, strIDX)
                        bKeepNode = True
                    Next
                End If
            End If

            If strShareTypeKey.Trim.ToUpper = "IDX".Trim.ToUpper Then
                bKeepNode = False
            End If

            If Not bKeepNode Then
                ' Removal happens after the node was added, so the share types that are kept hold
                ' their relative order.
                myNode.Nodes.Remove(myNodeParent)
            End If

        Next

        myNode = Nothing
        myNodeParent = Nothing
        myNodeLeaf = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Filled and cleared by SetChartTemplateToCombo together with frmToolsGraph.ComboBoxChart;
    ''' WithEvents lets handlers be bound to it with Handles clauses.
    ''' </summary>
    Public WithEvents ComboBoxChart As ComboBox
End Class
