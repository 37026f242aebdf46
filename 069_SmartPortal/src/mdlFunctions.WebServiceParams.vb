' Defines the request and reply shapes exchanged with the template and favorite web service, plus
' helpers that remove favorites, check the customize-template quota and prepare template text for
' transfer. RemoveFavorite deletes each named favorite locally, then asks the server to delete its
' copy, logging server failures one name at a time. CheckSaveCustomizeTemplateLimit adds the
' planned templates to the current count and compares the sum with a limit read from the
' permission value. ConvertStringDataTypeToXML compresses outgoing xml_compress text, and
' ConvertXMLTypeToString uncompresses any non-empty incoming text.
Imports System.Xml
Imports System.IO
Imports TorneRel.Libraries.WebService
Imports System.Xml.Serialization
Imports TorneRel.Libraries.WebServiceTemplate

Partial Module mdlFunctions
#Region "Function related save template to server"

    Enum ParameterString
        TEXT_ATO_ATC_TIME
        TEXT_MP_TIME
        TEXT_TIME_HILIGHT_PO
    End Enum

    ''' <summary>
    ''' Request for deleting one template; every field starts as an empty string or zero, so an
    ''' unset value is never Nothing.
    ''' </summary>
    Class ParamDeleteTemplateFromServer
        Public user_id As String = ""
        Public template_name As String = ""
        Public broker_id As Integer = 0
        Public type As Integer = 0
    End Class
    ''' <summary>
    ''' Request that updates favorite templates in one call, with separate name lists for custom,
    ''' standard and deleted entries; each list starts empty rather than Nothing.
    ''' </summary>
    Private Class AddRemoveFavoriteTemplateParam
        Public user_id As String = ""
        Public broker_id As Integer = 0
        Public custom_list As List(Of String) = New List(Of String)
        Public standard_list As List(Of String) = New List(Of String)
        Public delete_list As List(Of String) = New List(Of String)
    End Class
    ''' <summary>
    ''' Request carrying a batch of name/value configuration pairs for one user and broker.
    ''' </summary>
    Private Class SaveConfigToServerParam

        Public user_id As String = ""
        Public broker_id As Integer = 0
        Public template_configs As List(Of SaveConfigToServerParamItem) = New List(Of SaveConfigToServerParamItem)
    End Class
    Private Class SaveConfigToServerParamItem
        Public name As String = ""
        Public value As String = ""
    End Class
    ''' <summary>
    ''' Request that assigns hotkeys to templates; each item defaults to the customize template type
    ''' unless set.
    ''' </summary>
    Private Class SaveHotKeySettingParam
        Public user_id As String = ""
        Public broker_id As Integer = 0
        Public template_list As List(Of SaveHotKeySettingParamItem) = New List(Of SaveHotKeySettingParamItem)
    End Class
    Private Class SaveHotKeySettingParamItem
        Public template_name As String = ""
        Public hotkey_code As String = 0
        Public type As enumTemplateTypeId = enumTemplateTypeId.customize_template
    End Class
    Private Class ParamGetAllTemplateDataInfo
        Public user_id As String = ""
        Public package As String = ""
        ''' <summary>
        ''' Takes the running application's product version when the object is created.
        ''' </summary>
        Public version As String = Application.ProductVersion
    End Class

    Public Class LoadMasterHotKeysResultItem
        Public iHotKeyCode As Integer = 0
        Public sHotKeys As String = ""
    End Class
    Public Class LoadMasterHotKeysResultData
        Public hotkeys As List(Of LoadMasterHotKeysResultItem) = New List(Of LoadMasterHotKeysResultItem)
        Public remove_old_templates As List(Of String) = New List(Of String)
    End Class
    ''' <summary>
    ''' Reply for master hotkeys; data starts as an empty container, so hotkeys and
    ''' remove_old_templates can be read without a null check.
    ''' </summary>
    Public Class LoadMasterHotKeysResult
        Public msg As String = ""
        Public status As Boolean = False
        Public data As LoadMasterHotKeysResultData = New LoadMasterHotKeysResultData
        ''' <summary>
        ''' Holds the creation time in 24-hour yyyy-MM-dd HH:mm:ss form until overwritten.
        ''' </summary>
        Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Class
    Public Class HotkeyDescItem
        Public template_hotkey As String = ""
        Public template_hotkeycode As Integer = 0
    End Class

#End Region

#Region "Function related to Watchlist criteria value"

    Private Class GetFavoriteTotalScanCriteriaParam
        Public user_id As String = ""
    End Class
    ''' <summary>
    ''' Result of a scan-criteria query; data starts as Nothing, so callers must check it before
    ''' reading rows.
    ''' </summary>
    Private Class GetFavoriteTotalScanCriteriaResult
        Public data As DataTable = Nothing
        Public status As Boolean = False
        ''' <summary>
        ''' Both timestamps take the creation time, so they are equal until overwritten.
        ''' </summary>
        Public start_timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Public end_timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Public msg As String = ""
    End Class
    Private Class DeleteFavoriteTotalScanCriteriaParam
        Public user_id As String = ""
        Public name As String = ""
    End Class
    Private Class SaveFavoriteTotalScanCriteriaParam
        Public user_id As String = ""
        Public name As String = ""
        Public value As String = ""
    End Class

#End Region


#Region "watchlist function, from serverCloud"
    ''' <summary>
    ''' Accepts several favorite names separated by semicolons; for example "A; B" becomes the files
    ''' A.xml and B.xml, because each name is trimmed.
    ''' </summary>
    Sub RemoveFavorite(ByVal strFavoriteName As String)
        Try
            Dim arrTemplateName() As String
            Dim strFile, strFolder, strTemplateServerName As String
            Dim i As Integer = 0
            strTemplateServerName = ""

            strFolder = MainConfig.LocalFavoriteFolderPath

            ' A limit of -1 splits on every semicolon, with no cap on the number of parts.
            arrTemplateName = Split(strFavoriteName, ";", -1, CompareMethod.Text)

            For i = 0 To UBound(arrTemplateName)
                strFile = strFolder
                strFile = strFile & "\" & arrTemplateName(i).Trim & ".xml"

                ' Dir returns an empty string when the file is absent, so a missing local file is
                ' skipped but the server delete below still runs. An existing file goes to the
                ' recycle bin, and only error dialogs are shown.
                If Dir(strFile) <> "" Then
                    FileIO.FileSystem.DeleteFile(strFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                End If


                'delete template from server
                Try
                    ' The server path is the MyFavorite folder plus the file name, for example
                    ' MyFavorite\A.xml. This inner Try keeps one failed server delete from
                    ' stopping the remaining names, while the outer Try ends silently on any other
                    ' failure.
                    strTemplateServerName = IO.Path.Combine("MyFavorite", arrTemplateName(i).Trim & ".xml")
                    DeleteTemplateFormServer(strTemplateServerName)
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try

            Next

        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "Function related to check save template to server"
    ''' <summary>
    ''' Returns False and warns the user when saving intNumber more customize templates would pass
    ''' the permitted total. Example: a limit of 10 with 9 saved and intNumber 2 gives 11 &gt; 10,
    ''' so the save is refused; with intNumber 1 the sum is 10, which is allowed.
    ''' </summary>
    Function CheckSaveCustomizeTemplateLimit(Optional intNumber As Integer = 1) As Boolean
        Dim strCustomizeTemplateNumber, total As String
        total = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "LIMIT_TEMPLATE_CUSTOMIZE_NUMBER"))
        strCustomizeTemplateNumber = GetCustomizeTemplateNumber()

        ' Set before the check, so an empty, non-numeric or negative limit, or an exception while
        ' parsing the count, leaves the save allowed.
        CheckSaveCustomizeTemplateLimit = True

        Try
            If total <> "" AndAlso IsNumeric(total) AndAlso (CInt(total) >= 0) AndAlso ((CInt(strCustomizeTemplateNumber) + intNumber)) > CInt(total) Then
                'xt el?n gi?i h?n template ???c save rùi thì không cho save n?a
                MsgBox("Your customize template number usage is limit (" & CInt(strCustomizeTemplateNumber + intNumber).ToString("#,##0") & " / " & CInt(total).ToString("#,##0") & ") !", MsgBoxStyle.Exclamation, "Warning !")
                CheckSaveCustomizeTemplateLimit = False
                Exit Function
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function
#End Region


#Region "Function related to watchlist criteria value"

    Sub AddNewFavorite(ByVal strName As String)
        Try
            Dim fav As MyFavorite = New MyFavorite

            fav.Name = strName

            fav.Save()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Function related to template"

    ''' <summary>
    ''' Returns the uncompressed text of a server template. Nothing or blank input returns an empty
    ''' string, and so does any failure, since the result is set to empty first.
    ''' </summary>
    Function ConvertXMLTypeToString(ByVal strRet As String) As String
        ConvertXMLTypeToString = ""


        Dim ret As XmlDocument = Nothing
        Try

            If strRet Is Nothing Then
                strRet = ""
            End If
            strRet = strRet.Trim

            If strRet <> "" Then
                strRet = UnCompressDataTemplateServer(strRet)
                ConvertXMLTypeToString = strRet

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            If ret IsNot Nothing Then
                ret = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Prepares template text for upload: xml_compress content is compressed, any other type is
    ''' returned unchanged, and Nothing gives an empty string. On the way back,
    ''' ConvertXMLTypeToString passes all non-empty text to UnCompressDataTemplateServer whatever
    ''' its type.
    ''' </summary>
    Function ConvertStringDataTypeToXML(ByVal oTempateDataType As enumTemplateDataType, ByVal oitem As String) As String
        ConvertStringDataTypeToXML = ""
        Try
            If oitem IsNot Nothing Then
                Select Case oTempateDataType
                    Case enumTemplateDataType.xml_compress
                        ConvertStringDataTypeToXML = CompressDataTemplateServer(oitem)
                    Case Else
                        ConvertStringDataTypeToXML = oitem
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function

#End Region


End Module
