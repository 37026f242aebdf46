' Defines plain data holders for expiry reminders, template and chart save requests, fund lists
' and fact-sheet links, plus a font-name type converter and a favorites container. MyFavorite
' keeps a list and a dictionary keyed by Symbol in step. Its dictionary is empty until AddSymbol
' or InitialStartUp fills it, so after the list is loaded InitialStartUp must run before Contains
' or GetSymbolByName can find anything. AddSymbol keeps the list sorted and writes it out through
' Save. The fund comparison functions are written for List.Sort: they order by a name and break
' ties on a second key.
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.Serialization
Imports System.IO
Imports System.Xml.Serialization

Public Class RemindUserExpiredItem
    Public display_notify As Boolean = False
    Public dear As String = ""
    Public fullname As String = ""
    Public click_here_url As String = ""
    Public top_menu_url As String = ""
    Public contents As New List(Of RemindUserExpiredContent)
    Public is_trial_user As Boolean = False
    Public open_with_smart_browser As Boolean = True
    Public notify_remain_day As New List(Of String)
    Public remain_day As Integer = 0
    Public package As String = ""
    Public user_id As String = ""
    Public notify_url As String = ""
    Public width As Integer = 540
    Public height As Integer = 465
    Public subscribe_id As Integer = 0
    Public temp_value As String = ""
    Public support_new_design As Boolean = True

    Public Class RemindUserExpiredContent
        Public font_bold As Boolean = False
        Public value As String = ""
    End Class
End Class


Public Class clsFontNameList
    Inherits System.ComponentModel.StringConverter
    ''' <summary>
    ''' strFontList is filled only while it is empty, so installed fonts are listed on the first
    ''' call and every later call reuses the same names; a font installed after that first call
    ''' never appears.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        If strFontList.Count = 0 Then
            'populate the Font Name list

            Dim installedFontCollection As System.Drawing.Text.InstalledFontCollection = New  _
               System.Drawing.Text.InstalledFontCollection()

            ' Get the array of FontFamily objects.
            Dim fontFamilies() As System.Drawing.FontFamily = installedFontCollection.Families
            Dim fontFamily As System.Drawing.FontFamily
            For Each fontFamily In fontFamilies
                ' Families without a Regular style are skipped, so every listed name can be used
                ' to build a regular-style Font.
                If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Regular) Then
                    strFontList.Add(fontFamily.Name)
                End If
            Next fontFamily
        End If
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(strFontList)

    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True

    End Function
    ''' <summary>
    ''' Returning True restricts a property edited through this converter to the listed font names,
    ''' so free text is not accepted.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True

    End Function
End Class
Public Class MyFavorite
    Private strName As String
    ''' <summary>
    ''' oFavorite is the sorted list that gets serialized; dictFavorite indexes the same objects by
    ''' Symbol for lookups and, being private, is never saved, so it has to be rebuilt after
    ''' loading.
    ''' </summary>
    Private oFavorite As New List(Of FavoriteSymbol)
    Private dictFavorite As New Dictionary(Of String, FavoriteSymbol)
    Public Property Name As String
        Get
            Return strName
        End Get
        Set(value As String)
            If strName <> value Then
                strName = value
            End If
        End Set
    End Property

    Public Property Favorite As List(Of FavoriteSymbol)
        Get
            Return oFavorite
        End Get
        Set(value As List(Of FavoriteSymbol))
            ' Replacing the list leaves dictFavorite unchanged; InitialStartUp adds index entries
            ' for the new list's symbols.
            oFavorite = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing key makes ContainsKey throw; the exception is swallowed and the function falls
    ''' through to its default return value, False.
    ''' </summary>
    Public Function Contains(strRet) As Boolean
        Try
            Return dictFavorite.ContainsKey(strRet)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Removes from both collections but does not call Save, so the removal is only written to disk
    ''' by a later AddSymbol or Save.
    ''' </summary>
    Public Sub RemoveSymbol(oSymbol As FavoriteSymbol)
        Try
            Favorite.Remove(oSymbol)
            dictFavorite.Remove(oSymbol.Symbol)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub AddSymbol(strRet As String)
        Try
            Dim oListSymbol As New FavoriteSymbol
            oListSymbol.Symbol = strRet

            ' The dictionary is updated first, so a duplicate symbol throws here before the list
            ' changes; the add is then silently dropped and nothing is saved.
            dictFavorite.Add(strRet, oListSymbol)
            Favorite.Add(oListSymbol)
            ' The list is re-sorted and the whole file rewritten on every add, keeping the saved
            ' order by Symbol.
            Favorite.Sort(AddressOf Sort)
            Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Culture-aware string comparison, so "AOT" sorts before "PTT"; if either Symbol is Nothing
    ''' the exception is swallowed and the default return of 0 treats the pair as equal.
    ''' </summary>
    Public Function Sort(x As FavoriteSymbol, y As FavoriteSymbol) As Integer
        Try
            Return x.Symbol.CompareTo(y.Symbol)
        Catch ex As Exception

        End Try
    End Function


    Public Function GetSymbolByName(strRet As String) As FavoriteSymbol
        Try
            If dictFavorite.ContainsKey(strRet) Then
                Return dictFavorite(strRet)
            End If

        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The first entry for each symbol is kept and later duplicates are removed in a second pass,
    ''' because changing the list inside the For Each would throw; a list of "PTT", "AOT", "PTT"
    ''' ends with two entries.
    ''' </summary>
    Public Sub InitialStartUp()
        Try
            Dim oRemoveList As New List(Of FavoriteSymbol)
            For Each oSymbol In Favorite
                If Not dictFavorite.ContainsKey(oSymbol.Symbol) Then
                    dictFavorite.Add(oSymbol.Symbol, oSymbol)
                Else
                    oRemoveList.Add(oSymbol)
                End If
            Next

            For Each oSymbol In oRemoveList
                Favorite.Remove(oSymbol)
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes only the public Name and Favorite to
    ''' &lt;LocalFavoriteFolderPath&gt;\&lt;Name&gt;.xml, replacing any earlier file with that
    ''' name. Errors are logged, not rethrown.
    ''' </summary>
    Public Sub Save()
        ' The folder path is read before the Try, so a failure here is not caught by this method's
        ' handler.
        Dim strFilePath As String = MainConfig.LocalFavoriteFolderPath
        Try
            strFilePath = strFilePath & "\" & Name & ".xml"
            Dim ser As XmlSerializer = New XmlSerializer(GetType(MyFavorite))
            Dim sw As StreamWriter = New StreamWriter(strFilePath)

            ser.Serialize(sw, Me)
            sw.Close()
            sw = Nothing
            ser = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class

Public Class LoadTemplateParamItem
    Public type As String = ""
    Public locked As Boolean = False
End Class
''' <summary>
''' Carries one template together with its owner, while SaveTemplateParamDataList states user_id and
''' broker_id once for many SaveTemplateParamDataItem entries.
''' </summary>
Public Class SaveTemplateParamItem
    Public user_id As String = ""
    Public broker_id As Integer = 0
    Public template_name As String = ""
    Public template_hotkey As String = ""
    Public template_hotkeycode As Integer = 0
    Public template As String = ""
    Public type As enumTemplateTypeId
    Public customizable As Boolean = False
    Public description As String = ""
End Class

Public Class SaveTemplateParamDataItem
    Public template_name As String = ""
    Public template_hotkey As String = ""
    Public template_hotkeycode As Integer = 0
    Public template As String = ""
    Public type As enumTemplateTypeId
    Public customizable As Boolean = False
    Public description As String = ""
End Class
Public Class SaveTemplateParamDataList
    Public user_id As String = ""
    Public broker_id As Integer = 0
    ''' <summary>
    ''' Starts as Nothing, so a list must be assigned before items are added.
    ''' </summary>
    Public template_lists As List(Of SaveTemplateParamDataItem)
End Class

Public Class FundDataModelItem
    Public Property default_symbol As String = ""
    ''' <summary>
    ''' All four lists start as Nothing until assigned.
    ''' </summary>
    Public Property fund_tax_allowance As List(Of fund_tax_allowance) = Nothing
    Public Property fund_category As List(Of fund_category) = Nothing
    Public Property fund_broker As List(Of fund_broker) = Nothing
    Public Property fund_symbols As List(Of fund_symbols) = Nothing

    ''' <summary>
    ''' Parameters arrive as (y, x) and the code compares y to x, so names sort ascending. Names
    ''' that are present come before missing ones; VB's "= Nothing" also treats "" as missing. Equal
    ''' names fall back to x.sPCID compared with y.sPCID, which reverses the order, so IDs "2" and
    ''' "1" sort as "2" first.
    ''' </summary>
    Public Function SortBrokerByNameAsc(y As fund_broker, x As fund_broker) As Integer

        Dim xNameEn As String = Nothing
        Dim yNameEn As String = Nothing

        xNameEn = x.sPCNameEn
        yNameEn = y.sPCNameEn
        If xNameEn = Nothing AndAlso yNameEn <> Nothing Then
            Return -1
        ElseIf xNameEn <> Nothing AndAlso yNameEn = Nothing Then
            Return 1
        Else
            Dim retval As Integer = yNameEn.CompareTo(xNameEn)

            If retval <> 0 Then
                Return retval
            Else
                Return x.sPCID.CompareTo(y.sPCID)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same ordering as SortBrokerByNameAsc, keyed on sAIMC, with equal values ordered by
    ''' sAIMCBroad descending.
    ''' </summary>
    Public Function SortCategoryByNameAsc(y As fund_category, x As fund_category) As Integer

        Dim xNameEn As String = Nothing
        Dim yNameEn As String = Nothing

        xNameEn = x.sAIMC
        yNameEn = y.sAIMC
        If xNameEn = Nothing AndAlso yNameEn <> Nothing Then
            Return -1
        ElseIf xNameEn <> Nothing AndAlso yNameEn = Nothing Then
            Return 1
        Else
            Dim retval As Integer = yNameEn.CompareTo(xNameEn)

            If retval <> 0 Then
                Return retval
            Else
                Return x.sAIMCBroad.CompareTo(y.sAIMCBroad)
            End If
        End If
    End Function

    Public Function SortTaxAllowanceByNameAsc(y As fund_tax_allowance, x As fund_tax_allowance) As Integer

        Dim xNameEn As String = Nothing
        Dim yNameEn As String = Nothing

        xNameEn = x.sTaxNameEn
        yNameEn = y.sTaxNameEn
        If xNameEn = Nothing AndAlso yNameEn <> Nothing Then
            Return -1
        ElseIf xNameEn <> Nothing AndAlso yNameEn = Nothing Then
            Return 1
        Else
            ' String.Compare accepts Nothing and places it before any string, so this comparer,
            ' unlike the two above, also handles two missing names.
            Dim retval As Integer = String.Compare(yNameEn, xNameEn)

            If retval <> 0 Then
                Return retval
            Else
                ' Ties on name order by sTaxType descending, because the second argument is passed
                ' first.
                Return String.Compare(x.sTaxType, y.sTaxType)
            End If
        End If
    End Function
End Class

Public Class SaveChartDataParam
    Public user_id As String = ""
    ''' <summary>
    ''' chart_list starts as Nothing and must be assigned before use.
    ''' </summary>
    Public chart_list As List(Of SaveChartDataParamItem) = Nothing
End Class

Public Class SaveChartDataParamItem
    Public name As String = ""
    Public value As String = ""
End Class

Public Class SaveChartDataItem
    Public name As String = ""
    Public data As ModuleController = Nothing
End Class

Public Class SaveTemplateDataItem
    Public template As Template = Nothing
    Public hotkey_id As Integer = 0
End Class

''' <summary>
''' Unlike fund_symbols, these properties have no initial value and start as Nothing, a case
''' SortTaxAllowanceByNameAsc handles through String.Compare.
''' </summary>
Public Class fund_tax_allowance
    Public Property sTaxType As String
    Public Property sTaxNameEn As String
End Class
Public Class fund_symbols
    Public Property symbol As String = ""
    Public Property sNameEn As String = ""
    Public Property sNameTh As String = ""
    Public Property sPCID As String = ""
    Public Property sID As String = ""
    Public Property sAIMCID As String = ""
    Public Property sAIMC As String = ""
    Public Property sTaxType As String = ""
End Class

Public Class FundFactSheetUrl
    ''' <summary>
    ''' symbols starts as Nothing until a list is assigned.
    ''' </summary>
    Public symbols As List(Of FundFactSheetUrlItem) = Nothing
End Class
Public Class FundFactSheetUrlItem
    Public proj_id As String = ""
    Public symbol As String = ""
    Public url As String = ""
End Class
