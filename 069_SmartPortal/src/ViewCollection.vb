' Holds the parameters, symbols, panels, indicators and price styles that describe a chart view,
' plus a smaller collection that has only parameters. AddPanel splits one comma-separated record
' into a Panel and appends it to Panels. AddInciator builds an Indicator from a record in the same
' way but only returns it. Both methods log parse errors and return a partly filled object instead
' of throwing. ClearAllTool walks Panels and asks each one to clear its tools.
Imports System
Imports System.Collections.Generic
Imports TorneRel.Libraries.Serialization

''' <summary>
''' Unlike ChartViewCollection it does not inherit SerializeProvider and carries only a parameter
''' list.
''' </summary>
Public Class MatrixViewCollection
    Private _Parameters As List(Of Parameter) = New List(Of Parameter)

    Public Property Parameters As List(Of Parameter)
        Get
            Return _Parameters
        End Get
        Set(ByVal value As List(Of Parameter))
            _Parameters = value
        End Set
    End Property
End Class
Public Class ChartViewCollection
    Inherits SerializeProvider

    ''' <summary>
    ''' Every list starts empty rather than Nothing, so callers can add to it right away. The
    ''' setters accept any list, including Nothing, which would make later loops over it fail.
    ''' </summary>
    Private _Parameters As List(Of Parameter) = New List(Of Parameter)
    Private _Symbols As List(Of String) = New List(Of String)
    Private _Panels As List(Of Panel) = New List(Of Panel)
    Private _Indicators As List(Of Indicator) = New List(Of Indicator)
    Private _Indicators27 As List(Of Indicator) = New List(Of Indicator)
    Private _TemplateVersion As String = ""

    Public Property TemplateVersion As String
        Get
            Return _TemplateVersion
        End Get
        Set(ByVal value As String)
            _TemplateVersion = value
        End Set
    End Property

    Private _PriceStyles As List(Of PriceStyle) = New List(Of PriceStyle)
    Public Property PriceStyles As List(Of PriceStyle)
        Get
            Return _PriceStyles
        End Get
        Set(ByVal value As List(Of PriceStyle))
            _PriceStyles = value
        End Set

    End Property

    Public Property Symbols As List(Of String)
        Get
            Return _Symbols
        End Get
        Set(ByVal value As List(Of String))
            _Symbols = value
        End Set
    End Property
    Public Property Parameters As List(Of Parameter)
        Get
            Return _Parameters
        End Get
        Set(ByVal value As List(Of Parameter))
            _Parameters = value
        End Set
    End Property
    Public Property Panels As List(Of Panel)
        Get
            Return _Panels
        End Get
        Set(ByVal value As List(Of Panel))
            _Panels = value
        End Set
    End Property
    Public Property Indicators As List(Of Indicator)
        Get
            Return _Indicators
        End Get
        Set(ByVal value As List(Of Indicator))
            _Indicators = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as a list separate from Indicators. Nothing in this class moves items between the two
    ''' lists.
    ''' </summary>
    Public Property Indicators27 As List(Of Indicator)
        Get
            Return _Indicators27
        End Get
        Set(ByVal value As List(Of Indicator))
            _Indicators27 = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the parsed indicator without adding it to Indicators, Indicators27 or any other list
    ''' here.
    ''' </summary>
    Public Function AddInciator(strIndicatorList As String) As Indicator
        Dim _Indicator As New Indicator
        Try
            Dim strIndicatorDetails() As String = Nothing
            ' Fields 0 to 6 are required. For example, "RSI,14#3,0,0,Close,Close,Red;Blue" gives
            ' Name "RSI", Parameter1 "14", Parameter2 "3", both MA types "0", both sources
            ' "Close", and Color1 "Red", Color2 "Blue". Because that record ends at index 6, none
            ' of the optional fields are read.
            strIndicatorDetails = strIndicatorList.Split(","c)
            With _Indicator
                .Name = strIndicatorDetails(0)
                ' Up to six '#'-separated values fill Parameter1 to Parameter6 in order. Any extra
                ' values are silently ignored, and missing ones leave their properties unset.
                Dim strParameters() As String = strIndicatorDetails(1).Split("#"c)
                For i As Integer = 0 To strParameters.GetUpperBound(0)
                    If i = 0 Then
                        .Parameter1 = strParameters(i)
                    ElseIf i = 1 Then
                        .Parameter2 = strParameters(i)
                    ElseIf i = 2 Then
                        .Parameter3 = strParameters(i)
                    ElseIf i = 3 Then
                        .Parameter4 = strParameters(i)
                    ElseIf i = 4 Then
                        .Parameter5 = strParameters(i)
                    ElseIf i = 5 Then
                        .Parameter6 = strParameters(i)
                    End If
                Next
                .MAType1 = strIndicatorDetails(2)
                .MAType2 = strIndicatorDetails(3)
                .Source1 = strIndicatorDetails(4)
                .Source2 = strIndicatorDetails(5)
                ' Up to seven ';'-separated colours fill Color1 to Color7. A colour list with no
                ' ';' fills only Color1.
                Dim _colors() As String = strIndicatorDetails(6).Split(";"c)
                For i As Integer = 0 To _colors.GetUpperBound(0)
                    If i = 0 Then
                        .Color1 = _colors(i)
                    ElseIf i = 1 Then
                        .Color2 = _colors(i)
                    ElseIf i = 2 Then
                        .Color3 = _colors(i)
                    ElseIf i = 3 Then
                        .Color4 = _colors(i)
                    ElseIf i = 4 Then
                        .Color5 = _colors(i)
                    ElseIf i = 5 Then
                        .Color6 = _colors(i)
                    ElseIf i = 6 Then
                        .Color7 = _colors(i)
                    End If

                Next
                ' Each optional field is read only if the record reaches that index, so older,
                ' shorter records still parse. A record ending at index 9 sets LineSize,
                ' DisplayTick and DecimalPoint but nothing after them.
                If strIndicatorDetails.GetUpperBound(0) >= 7 Then
                    .LineSize = CInt(strIndicatorDetails(7))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 8 Then
                    .DisplayTick = CBool(strIndicatorDetails(8))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 9 Then
                    ' Int32.Parse rejects a decimal text such as "2.0". CInt, used for LineSize,
                    ' accepts it and rounds it.
                    .DecimalPoint = Int32.Parse(strIndicatorDetails(9))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 10 Then
                    .Simulate = CBool(strIndicatorDetails(10))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 11 Then
                    .SignalPrice = CBool(strIndicatorDetails(11))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 12 Then
                    .Alert = CBool(strIndicatorDetails(12))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 13 Then
                    .EnabledRealtimePortalMethod = CBool(strIndicatorDetails(13))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 14 Then
                    .DisplayUpDownColor = CBool(strIndicatorDetails(14))
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 15 Then
                    .DisplayUpDownType = strIndicatorDetails(15)
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 16 Then
                    .strNameBI = strIndicatorDetails(16)
                End If
                If strIndicatorDetails.GetUpperBound(0) >= 17 Then
                    .useSymbol = strIndicatorDetails(17)
                End If


            End With

        Catch ex As Exception
            ' A record with fewer than seven fields, or a value that CBool or CInt cannot convert,
            ' lands here. Every field after the failing one is skipped, and the partly filled
            ' indicator is still returned.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", " & "Param : " & strIndicatorList)
        End Try
        Return _Indicator
    End Function
    ''' <summary>
    ''' Fields 0 to 9 are required: index, two Y positions, max, min, increment, auto-scale flag,
    ''' scale type, major unit and title flag. Field 10 is optional.
    ''' </summary>
    Public Function AddPanel(strPanel As String) As Panel
        Dim _Panel As New Panel
        Try

            Dim strDetails() As String
            strDetails = strPanel.Split(","c)
            _Panel.Index = CInt(strDetails(0))
            ' The Y positions are kept only when they differ. For example, "1,0.5,0.5,..." leaves
            ' PanelY1 and PanelY2 at the Panel's own defaults.
            If CDbl(strDetails(1)) <> CDbl(strDetails(2)) Then
                _Panel.PanelY1 = CDbl(strDetails(1))
                _Panel.PanelY2 = CDbl(strDetails(2))
            End If

            _Panel.PanelMax = CDbl(strDetails(3))
            _Panel.PanelMin = CDbl(strDetails(4))
            _Panel.Inc = CDbl(strDetails(5))
            _Panel.AutoScale = CBool(strDetails(6))
            _Panel.ScaleType = CInt(strDetails(7))
            _Panel.MajorUnit = CDbl(strDetails(8))
            _Panel.DisplayPanelTitle = CBool(strDetails(9))
            ' This has its own Try so that a bad SupportFixIndicators value is logged but the
            ' panel is still added below.
            Try
                If strDetails.Length > 10 Then
                    _Panel.SupportFixIndicators = CBool(strDetails(10))
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", " & "Param : " & strPanel)
            End Try
            ' The panel is appended only if fields 0 to 9 all parsed.
            Panels.Add(_Panel)
        Catch ex As Exception
            ' After a failure in fields 0 to 9, the panel is not added to Panels, but the partly
            ' filled object is still returned to the caller.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex) & ", " & "Param : " & strPanel)
        End Try
        Return _Panel
    End Function
    ''' <summary>
    ''' A failure in one panel's ClearTools ends the loop, so the panels after it are not visited.
    ''' The error is logged rather than thrown.
    ''' </summary>
    Public Sub ClearAllTool()
        Try
            For Each _panel As Panel In Panels
                _panel.ClearTools()

            Next


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
