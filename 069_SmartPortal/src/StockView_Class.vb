''' <summary>
''' Defines setting holders for series, panels, price styles and startup templates. Most members
''' only store values. Panel holds the logic: it fills its Tools and AnotationTexts lists by parsing
''' delimited strings. AddTool splits entries on '|' and fields on ','. AddAnotation splits entries
''' on character code 2 and fields on character code 1. Both parsers append to the existing lists,
''' so loading the same text twice without calling ClearTools first leaves duplicate entries, and
''' each parser catches and logs its own exceptions, keeping any entries added before the failure.
''' </summary>
Public Class Serie
    Private _Name As String = ""
    Private _Visible As Boolean
    Private _FieldName As String = ""
    Private _Panel As Integer
    ''' <summary>
    ''' Public fields with no property wrapper, so callers read and write them directly; both start
    ''' at -99 instead of the Integer default of 0.
    ''' </summary>
    Public _DisplayType As Integer = -99
    Public _LineSize As Integer = -99
    Private _DisplayName As String = ""
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal Value As String)
            _FieldName = Value
        End Set
    End Property

    Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal Value As Boolean)
            _Visible = Value
        End Set
    End Property

    Property Panel() As Integer
        Get
            Return _Panel
        End Get
        Set(ByVal Value As Integer)
            _Panel = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal Value As String)
            _DisplayName = Value
        End Set
    End Property
End Class

Public Class Panel
    Private _Index As Integer
    Private _PanelY1 As Double
    Private _PanelY2 As Double
    Private _PanelMax As Double
    Private _PanelMin As Double
    Private _Inc As Double
    Private _AutoScale As Boolean
    Private _ScaleType As Integer
    ''' <summary>
    ''' Both lists are created with each Panel, so AddTool and AddAnotation can append at once. The
    ''' property setters can still swap in another list or Nothing, and ClearTools checks for
    ''' Nothing.
    ''' </summary>
    Private _Tools As New List(Of Tool)
    Private _AnotationTexts As New List(Of AnotationText)
    ''' <summary>
    ''' Starts True, unlike the other Boolean settings here, which default to False.
    ''' </summary>
    Private _DisplayPanelTitle As Boolean = True
    ''' <summary>
    ''' Public field read and written directly; it starts False.
    ''' </summary>
    Public SupportFixIndicators As Boolean = False
    Private _MajorUnit As Double

    Property DisplayPanelTitle() As Boolean
        Get
            Return _DisplayPanelTitle
        End Get
        Set(ByVal value As Boolean)
            _DisplayPanelTitle = value
        End Set
    End Property

    Property MajorUnit() As Double
        Get
            Return _MajorUnit
        End Get
        Set(ByVal value As Double)
            _MajorUnit = value
        End Set
    End Property

    Property AnotationTexts() As List(Of AnotationText)
        Get
            Return _AnotationTexts
        End Get
        Set(ByVal value As List(Of AnotationText))
            _AnotationTexts = value
        End Set
    End Property
    Property Tools() As List(Of Tool)
        Get
            Return _Tools
        End Get
        Set(ByVal Value As List(Of Tool))
            _Tools = Value
        End Set
    End Property
    Property AutoScale() As Boolean
        Get
            Return _AutoScale
        End Get
        Set(ByVal Value As Boolean)
            _AutoScale = Value
        End Set
    End Property

    Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal Value As Integer)
            _Index = Value
        End Set
    End Property

    Property PanelY1() As Double
        Get
            Return _PanelY1
        End Get
        Set(ByVal Value As Double)
            _PanelY1 = Value
        End Set
    End Property
    Property PanelY2() As Double
        Get
            Return _PanelY2
        End Get
        Set(ByVal Value As Double)
            _PanelY2 = Value
        End Set
    End Property

    Property PanelMax() As Double
        Get
            Return _PanelMax
        End Get
        Set(ByVal Value As Double)
            If Not (_PanelMax = Value) Then
                _PanelMax = Value
            End If
        End Set
    End Property

    Property PanelMin() As Double
        Get
            Return _PanelMin
        End Get
        Set(ByVal Value As Double)

            If Not (_PanelMin = Value) Then
                _PanelMin = Value
            End If
        End Set
    End Property

    Property Inc() As Double
        Get
            Return _Inc
        End Get
        Set(ByVal Value As Double)
            _Inc = Value
        End Set
    End Property

    Property ScaleType() As Integer
        Get
            Return _ScaleType
        End Get
        Set(ByVal Value As Integer)
            _ScaleType = Value
        End Set
    End Property

    ''' <summary>
    ''' Parses annotation text in which entries are separated by character code 2 and fields within
    ''' an entry by character code 1. Each entry must have at least 16 fields, at indices 0 to 15,
    ''' which fill the annotation in a fixed order. Any fields after index 15 are ignored.
    ''' </summary>
    Public Sub AddAnotation(ByVal strTextList As String)
        Dim strAll() As String
        Dim strSplitArr() As String

        Dim iCount As Integer
        Dim oListText As AnotationText
        Try
            ' Both an empty string and Nothing compare equal to "" in Visual Basic, so either one
            ' adds nothing and raises no error.
            If (Not strTextList = "") Then
                ' Char.Parse turns the one-character string from Chr into the Char that Split
                ' needs.
                strAll = strTextList.Split(Char.Parse(Chr(2)))
                For iCount = 0 To strAll.GetUpperBound(0)
                    strSplitArr = strAll(iCount).Split(Char.Parse(Chr(1)))
                    oListText = New AnotationText

                    With oListText
                        .Key = strSplitArr(0)
                        .x = strSplitArr(1)
                        .y = strSplitArr(2)
                        .Caption = strSplitArr(3)
                        .FontName = strSplitArr(4)
                        .FontSize = strSplitArr(5)
                        .ForeColor = strSplitArr(6)

                        ' CBool accepts "True", "False" or numeric text; any other text throws
                        ' InvalidCastException, which abandons this entry and every entry after
                        ' it.
                        .Border = CBool(strSplitArr(7))
                        .FontBold = CBool(strSplitArr(8))
                        .FontItalic = CBool(strSplitArr(9))
                        .FontUnderline = CBool(strSplitArr(10))
                        .FontStrikeOut = CBool(strSplitArr(11))
                        .StartRecord = strSplitArr(12)
                        .StartValue = strSplitArr(13)
                        .StartDateCarlendar = strSplitArr(14)
                        ' Index 15 is the last field read. An entry with fewer than 16 fields
                        ' throws IndexOutOfRangeException here or earlier.
                        .RecordCountFormSimple = strSplitArr(15)

                    End With

                    ' The annotation is added only after all its fields are assigned, so a failing
                    ' entry is never half-added. Entries from earlier loop passes stay in the
                    ' list.
                    AnotationTexts.Add(oListText)
                Next
            End If
        Catch ex As Exception
            ' The whole input string is written to the log, so the failing entry can be found in
            ' it.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", Param : " & strTextList)
        End Try
    End Sub
    ''' <summary>
    ''' Parses tool text in which tools are separated by '|' and fields within a tool by ','. Fields
    ''' 0 to 14 are required. Fields 15 to 49 are optional and read only when the entry is long
    ''' enough, so entries of any length from 15 fields upward load, and any missing later fields
    ''' keep their defaults.
    ''' </summary>
    Public Sub AddTool(ByVal strToolList As String)
        Dim strAllTool() As String
        Dim strToolSplitArr() As String

        Dim iCount As Integer
        Dim oListtool As Tool
        Try

            ' An empty string or Nothing adds no tools.
            If (Not strToolList = "") Then
                ' A trailing '|' yields a final empty entry. That entry splits into a single
                ' field, so reading field 1 throws; the error is logged, and the tools before it
                ' are already in the list.
                strAllTool = strToolList.Split(Char.Parse("|"))
                For iCount = 0 To strAllTool.GetUpperBound(0)
                    ' No quoting is applied, so a comma inside any value shifts every later field
                    ' of that tool by one position.
                    strToolSplitArr = strAllTool(iCount).Split(Char.Parse(","))
                    oListtool = New Tool

                    With oListtool
                        .ToolName = strToolSplitArr(0)
                        .ToolType = strToolSplitArr(1)
                        .StartRecord = strToolSplitArr(2)
                        .StartValue = strToolSplitArr(3)
                        .EndRecord = strToolSplitArr(4)
                        .EndValue = strToolSplitArr(5)
                        .LineColor = strToolSplitArr(6)
                        .LineStyle = strToolSplitArr(7)
                        .LineWeight = strToolSplitArr(8)
                        .SnapType = strToolSplitArr(9)
                        ' TryParse sets the target to False for text it cannot parse and raises no
                        ' error, unlike the CBool calls in AddAnotation.
                        Boolean.TryParse(strToolSplitArr(10), .ExtLeft)
                        Boolean.TryParse(strToolSplitArr(11), .ExtRight)
                        .MethodType = strToolSplitArr(12)
                        .Params = strToolSplitArr(13)
                        ' Field 14 is the last required field; an entry with fewer than 15 fields
                        ' throws IndexOutOfRangeException and stops the loop.
                        .Linked = strToolSplitArr(14)
                        ' GetUpperBound(0) is the field count minus one. Example: an entry with 18
                        ' fields has an upper bound of 17, so StartTimeStamp is read at index 17,
                        ' and EndTimeStamp and everything after it are skipped.
                        If strToolSplitArr.GetUpperBound(0) >= 15 Then
                            ' Writes the public field _DisplayStartValue directly rather than
                            ' through a property.
                            Boolean.TryParse(strToolSplitArr(15), ._DisplayStartValue)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 16 Then
                            Boolean.TryParse(strToolSplitArr(16), .Revert)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 17 Then
                            .StartTimeStamp = strToolSplitArr(17)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 18 Then
                            .EndTimeStamp = strToolSplitArr(18)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 19 Then
                            .OverRecordToolList = strToolSplitArr(19)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 20 Then
                            .FixBugTimeStamp = strToolSplitArr(20)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 21 Then
                            .StartDateCarlendar = strToolSplitArr(21)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 22 Then
                            .RecordCountSimple = strToolSplitArr(22)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 23 Then
                            .StartValueCustom = strToolSplitArr(23)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 24 Then
                            .EndValueCustom = strToolSplitArr(24)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 25 Then
                            .EndDateCarlendar = strToolSplitArr(25)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 26 Then
                            .X3Value = strToolSplitArr(26)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 27 Then
                            .Y3Value = strToolSplitArr(27)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 28 Then
                            .EndTimeStamp2 = strToolSplitArr(28)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 29 Then
                            .SLideGX = strToolSplitArr(29)
                        End If


                        If strToolSplitArr.GetUpperBound(0) >= 30 Then
                            .X4Value = strToolSplitArr(30)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 31 Then
                            .Y4Value = strToolSplitArr(31)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 32 Then
                            .EndTimeStamp3 = strToolSplitArr(32)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 33 Then
                            .X5Value = strToolSplitArr(33)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 34 Then
                            .Y5Value = strToolSplitArr(34)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 35 Then
                            .EndTimeStamp4 = strToolSplitArr(35)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 36 Then
                            .X6Value = strToolSplitArr(36)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 37 Then
                            .Y6Value = strToolSplitArr(37)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 38 Then
                            .EndTimeStamp5 = strToolSplitArr(38)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 39 Then
                            .strText = strToolSplitArr(39)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 40 Then
                            .FontSize = strToolSplitArr(40)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 41 Then
                            .FontColor = strToolSplitArr(41)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 42 Then
                            .Display_TEXT_Right = strToolSplitArr(42)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 43 Then
                            .Display_PL_Value = strToolSplitArr(43)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 44 Then
                            .DisplayValue = strToolSplitArr(44)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 45 Then
                            .listOfPararelle = strToolSplitArr(45)
                        End If

                        If strToolSplitArr.GetUpperBound(0) >= 46 Then
                            .VolumeTrade = strToolSplitArr(46)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 47 Then
                            .accountTrade = strToolSplitArr(47)
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 48 Then
                            .pin = ""
                        End If
                        If strToolSplitArr.GetUpperBound(0) >= 49 Then
                            .doMoreBuySell = strToolSplitArr(49)
                        End If
                    End With

                    ' The tool is appended only after all present fields are assigned, so a tool
                    ' that fails partway is not added.
                    Tools.Add(oListtool)
                Next
            End If
        Catch ex As Exception
            ' The log line carries the full input string along with the message and line number.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", Param : " & strToolList)
        End Try
    End Sub
    ''' <summary>
    ''' Empties both lists in place instead of replacing them, so any other code holding these list
    ''' objects sees them become empty.
    ''' </summary>
    Public Sub ClearTools()
        Try
            ' Needed because the Tools and AnotationTexts setters accept Nothing; without these
            ' checks, Clear would throw on a list set to Nothing.
            If (Not Tools Is Nothing) Then
                Tools.Clear()

            End If
            If (Not AnotationTexts Is Nothing) Then
                AnotationTexts.Clear()

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class

Public Class PriceStyle
    Private _UpColor As String = ""
    Private _DownColor As String = ""
    Private _NoChgColor As String = ""
    Private _UseCandleOutline As Boolean
    Private _UpOutlineColor As String = ""
    Private _DownOutlineColor As String = ""
    Private _UpBgOutlineColor As String = ""
    Private _DownBgOutlineColor As String = ""
    Private _Weight As Integer
    ''' <summary>
    ''' A new empty list is created for each PriceStyle, so instances never share parameter values
    ''' unless the setter is handed the same list.
    ''' </summary>
    Private _Params As New List(Of Double)
    Private _Style As Integer
    ''' <summary>
    ''' Starts True, while the other flags in these classes, apart from DisplayPanelTitle, start
    ''' False.
    ''' </summary>
    Private _AutoParam As Boolean = True

    Public Property AutoParam() As Boolean
        Get
            Return _AutoParam
        End Get
        Set(ByVal Value As Boolean)
            _AutoParam = Value
        End Set
    End Property

    Property Style() As Integer
        Get
            Return _Style
        End Get
        Set(ByVal Value As Integer)
            _Style = Value
        End Set
    End Property


    Property Params() As List(Of Double)
        Get
            Return _Params
        End Get
        Set(ByVal Value As List(Of Double))
            _Params = Value
        End Set
    End Property

    Property Weight() As Integer
        Get
            Return _Weight
        End Get
        Set(ByVal Value As Integer)
            _Weight = Value
        End Set
    End Property

    Property DownBgOutlineColor() As String
        Get
            Return _DownBgOutlineColor
        End Get
        Set(ByVal Value As String)
            _DownBgOutlineColor = Value
        End Set
    End Property

    Property UpBgOutlineColor() As String
        Get
            Return _UpBgOutlineColor
        End Get
        Set(ByVal Value As String)
            _UpBgOutlineColor = Value
        End Set
    End Property

    Property DownOutlineColor() As String
        Get
            Return _DownOutlineColor
        End Get
        Set(ByVal Value As String)
            _DownOutlineColor = Value
        End Set
    End Property

    Property UpOutlineColor() As String
        Get
            Return _UpOutlineColor
        End Get
        Set(ByVal Value As String)
            _UpOutlineColor = Value
        End Set
    End Property
    Property UseCandleOutline() As Boolean
        Get
            Return _UseCandleOutline
        End Get
        Set(ByVal Value As Boolean)
            _UseCandleOutline = Value
        End Set
    End Property

    Property NoChgColor() As String
        Get
            Return _NoChgColor
        End Get
        Set(ByVal Value As String)
            _NoChgColor = Value
        End Set
    End Property

    Property DownColor() As String
        Get
            Return _DownColor
        End Get
        Set(ByVal Value As String)
            _DownColor = Value
        End Set
    End Property

    Property UpColor() As String
        Get
            Return _UpColor
        End Get
        Set(ByVal Value As String)
            _UpColor = Value
        End Set
    End Property


End Class

Public Class StartupTemplate

    Private _NameTemplate As String = ""
    ''' <summary>
    ''' Starts False until set through AlwaysUseDefault.
    ''' </summary>
    Private bAlwaysUseDefault As Boolean
    Property NameTemplate() As String
        Get
            Return _NameTemplate
        End Get
        Set(ByVal Value As String)
            _NameTemplate = Value
        End Set
    End Property
    Property AlwaysUseDefault() As Boolean
        Get
            Return bAlwaysUseDefault
        End Get
        Set(ByVal Value As Boolean)
            bAlwaysUseDefault = Value
        End Set
    End Property


End Class
