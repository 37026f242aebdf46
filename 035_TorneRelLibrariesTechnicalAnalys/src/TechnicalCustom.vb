' Runs a small line-based script, held as text in SourceControl, that defines a custom indicator
' over the price database. Calculate makes two passes over the script lines. The first pass
' handles DEFINE and SERIE lines and finds the block between BEGIN and END. The second pass
' evaluates that block once per record with a Script object. DoDefine sets Name or Symbol,
' AddLineSerie registers a display series, and each accepted series gets a Field that SETVALUE
' lines fill per record; the fields join Result only after all records are processed.
Imports TorneRel.Libraries.Portfolio
Imports System.Drawing

Public Class TechnicalCustom
    Inherits Technical

    Public CUSTOM_STRING As String = "Custom"
    ''' <summary>
    ''' Script text read by Calculate, with lines separated by line feeds. When it is empty,
    ''' Calculate leaves Result untouched.
    ''' </summary>
    Public SourceControl As String = ""

    ''' <summary>
    ''' Sets defaults only; a DEFINE(NAME,...) or DEFINE(SYMBOL,...) line in the script overrides
    ''' Name and Symbol during Calculate.
    ''' </summary>
    Public Sub New()
        Name = "Custom Indicator"
        Symbol = "Custom"
        Group = Technical.GroupTypes.Custom
        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
    End Sub
    Public Overrides Sub Calculate()

        If SourceControl <> "" Then
            Dim strScriptSource As String = SourceControl
            Dim arrScriptSourceLine As String()

            ' Splitting on line feed alone leaves any carriage return at the end of each line,
            ' which the Trim below removes.
            arrScriptSourceLine = strScriptSource.Split(vbLf)

            Dim i As Integer
            Dim FieldOpen As String = "OPEN", FieldClose As String = "CLOSE", FieldHigh As String = "HIGH", FieldLow As String = "LOW", FieldVolume As String = "VOLUME"
            Dim dbSource As Database = Db
            Dim nRecords As Integer = dbSource.GetRecordCount
            Dim nRecord As Integer = 0

            Dim nLine As Integer
            ' Keyed by series name, it holds a Field for each series that AddLineSerie accepted,
            ' so SETVALUE can write only to series declared by a SERIE line.
            Dim AdditionalSeriesList As New Dictionary(Of String, Field)
            Dim strScriptLine As String = "'"

            ' Result is replaced before parsing, so each Exit Sub below leaves an empty Recordset
            ' as the result.
            Result = New Recordset

            Dim nFunctionBegin As Integer = 0, nFunctionEnd As Integer = 0
            For nLine = 0 To arrScriptSourceLine.GetUpperBound(0)

                'Trime Script First
                strScriptLine = UCase(arrScriptSourceLine(nLine)).Trim

                If strScriptLine <> "" Then
                    ' Lines are uppercased first, so every defined value, series name and variable
                    ' name ends up uppercase; for example, DEFINE(Name,"My Line") sets Name to MY
                    ' LINE.
                    If InStr(strScriptLine, "DEFINE(", CompareMethod.Text) = 1 Then
                        Dim strTempDefine As String, arrTempDefine As String()
                        Dim strDefineVar As String, strDefineValue As String

                        strTempDefine = ""
                        ' Replace removes every occurrence of the markers, not just the outer
                        ' ones. The remainder must split into exactly two comma-separated parts,
                        ' or the whole calculation stops.
                        strTempDefine = strScriptLine.Replace("DEFINE(", "")
                        strTempDefine = strTempDefine.Replace(")", "")
                        arrTempDefine = strTempDefine.Split(",")

                        If arrTempDefine.GetUpperBound(0) = 1 Then
                            strDefineVar = arrTempDefine(0).Replace("""", "")
                            strDefineValue = arrTempDefine(1).Replace("""", "")

                            'Action DEFINE
                            DoDefine(strDefineVar, strDefineValue)
                        Else
                            Exit Sub
                        End If
                    ElseIf InStr(strScriptLine, "SERIE(", CompareMethod.Text) = 1 Then
                        Dim strTempSerie As String, arrTempSerie As String()

                        strTempSerie = ""
                        strTempSerie = strScriptLine.Replace("SERIE(", "")
                        strTempSerie = strTempSerie.Replace(")", "")
                        arrTempSerie = strTempSerie.Split(",")

                        ' Quotes are stripped from every argument, so SERIE("A",...) and
                        ' SERIE(A,...) both give the name A.
                        For i = 0 To arrTempSerie.GetUpperBound(0)
                            arrTempSerie(i) = arrTempSerie(i).Replace("""", "")
                        Next

                        If arrTempSerie.GetUpperBound(0) >= 0 Then
                            'Action SERIE
                            Dim SerieName As String = "", SerieColor As Color = Color.White, SerieSize As Technical.LineSizes = Technical.LineSizes.Thin, SerieType As LineSerie.LineSerieTypes = LineSerie.LineSerieTypes.Line
                            Dim SerieDisplayName As String = ""

                            If arrTempSerie(0) <> "" Then
                                SerieName = arrTempSerie(0)
                            Else
                                Exit Sub
                            End If

                            If arrTempSerie.GetUpperBound(0) >= 1 AndAlso arrTempSerie(1) <> "" Then
                                Try
                                    ' Accepts HTML colour text such as #FF0000; text it cannot
                                    ' translate throws, and the calculation stops.
                                    SerieColor = ColorTranslator.FromHtml(arrTempSerie(1))
                                Catch ex As Exception
                                    Exit Sub
                                End Try
                            End If

                            Dim nSerieType As Integer
                            ' Only 0, 1 or 2 is accepted as the type; any other or missing value
                            ' keeps the Line default.
                            If arrTempSerie.GetUpperBound(0) >= 2 AndAlso arrTempSerie(2) <> "" AndAlso IsNumeric(arrTempSerie(2)) AndAlso Integer.TryParse(arrTempSerie(2), nSerieType) AndAlso nSerieType >= 0 AndAlso nSerieType <= 2 Then
                                SerieType = CType(nSerieType, LineSerie.LineSerieTypes)
                            End If

                            If arrTempSerie.GetUpperBound(0) >= 3 AndAlso arrTempSerie(3) <> "" Then
                                SerieDisplayName = arrTempSerie(3)
                            Else
                                ' Without a fourth argument, the display name is the series name
                                ' with a leading dot, so SERIE(MA) shows as .MA.
                                SerieDisplayName = "." & SerieName
                            End If

                            ' SerieSize is always Thin here, because the script has no argument
                            ' for it.
                            Dim bOK As Boolean = AddLineSerie(SerieName, SerieColor, SerieSize, SerieType, SerieDisplayName)

                            ' A rejected name gets no Field, so later SETVALUE lines for it are
                            ' skipped without error.
                            If bOK Then
                                Dim NewField As New Field(SerieName)
                                AdditionalSeriesList.Add(SerieName, NewField)
                            End If
                        Else
                            Exit Sub
                        End If
                    ElseIf strScriptLine = "BEGIN" Then
                        nFunctionBegin = nLine + 1
                    ElseIf strScriptLine = "END" Then
                        nFunctionEnd = nLine - 1
                        Exit For
                    End If
                End If

            Next


            'script source
            Dim BasicScript As New Script

            ' The five price names are seeded so block expressions can use them. Variables
            ' assigned in the block go into the same table and keep their value from one record to
            ' the next until reassigned.
            BasicScript.MappingTable.Add(FieldHigh, 0)
            BasicScript.MappingTable.Add(FieldClose, 0)
            BasicScript.MappingTable.Add(FieldLow, 0)
            BasicScript.MappingTable.Add(FieldOpen, 0)
            BasicScript.MappingTable.Add(FieldVolume, 0)

            ' BEGIN directly followed by END makes the start exceed the end, so no record is
            ' evaluated and the series stay empty.
            If nFunctionBegin >= 0 AndAlso nFunctionEnd >= 0 AndAlso nFunctionBegin <= nFunctionEnd Then


                ' Records are indexed from 1 to the record count, and the same index is used when
                ' writing series values.
                For nRecord = 1 To nRecords

                    BasicScript.MappingTable(FieldHigh) = dbSource.GetRecordSet.GetField("High").GetValue(nRecord)
                    BasicScript.MappingTable(FieldLow) = dbSource.GetRecordSet.GetField("Low").GetValue(nRecord)
                    BasicScript.MappingTable(FieldOpen) = dbSource.GetRecordSet.GetField("Open").GetValue(nRecord)
                    BasicScript.MappingTable(FieldClose) = dbSource.GetRecordSet.GetField("Close").GetValue(nRecord)
                    BasicScript.MappingTable(FieldVolume) = dbSource.GetRecordSet.GetField("Volume").GetValue(nRecord)

                    'Process Code Block
                    For nLine = nFunctionBegin To nFunctionEnd

                        'Trime Script First
                        strScriptLine = UCase(arrScriptSourceLine(nLine)).Trim

                        If strScriptLine <> "" Then

                            Dim strCompileVariables As String()

                            ' An assignment splits at the first "=", so the expression may
                            ' contain further "=" signs. The name part is trimmed.
                            If strScriptLine.IndexOf("=") <> -1 Then
                                Dim CharPosition As Integer = strScriptLine.IndexOf("=")

                                strCompileVariables = New String(1) {"", ""}
                                strCompileVariables(0) = strScriptLine.Substring(0, CharPosition).Trim 'Variable
                                strCompileVariables(1) = strScriptLine.Substring(CharPosition + 1, strScriptLine.Length - CharPosition - 1) 'value

                                ' A numeric left side is ignored, so a line such as 1 = X assigns
                                ' nothing.
                                If Not IsNumeric(strCompileVariables(0)) Then 'if variable is not a number > assign the value
                                    ' The expression runs after Reset, and its Execute result is
                                    ' stored under the variable name; for example, AVG =
                                    ' (HIGH+LOW)/2 stores the current record's midpoint under AVG.
                                    BasicScript.Reset()
                                    BasicScript.ScriptText = strCompileVariables(1)
                                    If BasicScript.MappingTable.ContainsKey(strCompileVariables(0)) Then
                                        BasicScript.MappingTable(strCompileVariables(0)) = BasicScript.Execute()
                                    Else
                                        BasicScript.MappingTable.Add(strCompileVariables(0), BasicScript.Execute)
                                    End If
                                End If
                            End If

                            If InStr(strScriptLine, "SETVALUE(", CompareMethod.Text) = 1 Then
                                'Action PLOT
                                Dim strTempSerie As String, arrTempSerie As String()
                                Dim strSerieName As String, strSerieValue As Double

                                strTempSerie = ""
                                ' Every closing parenthesis is removed, so the second argument
                                ' must be a plain variable name rather than an expression; it is
                                ' looked up in MappingTable.
                                strTempSerie = strScriptLine.Replace("SETVALUE(", "")
                                strTempSerie = strTempSerie.Replace(")", "")
                                arrTempSerie = strTempSerie.Split(",")
                                If arrTempSerie.GetUpperBound(0) <> 1 Then Exit Sub

                                strSerieName = arrTempSerie(0).Replace("""", "")
                                Dim strSerieSource As String = arrTempSerie(1).Replace("""", "")

                                strSerieValue = 0
                                ' A value is written only when the source variable exists and is
                                ' non-empty and the series was declared; otherwise that record
                                ' keeps whatever the Field already holds.
                                If BasicScript.MappingTable.ContainsKey(strSerieSource.Trim) AndAlso BasicScript.MappingTable(strSerieSource.Trim) <> "" Then 'contain value
                                    strSerieValue = Double.Parse(BasicScript.MappingTable(strSerieSource.Trim)) 'Calcolated value
                                    If AdditionalSeriesList.ContainsKey(strSerieName.Trim) Then 'Valid Serie
                                        ' IsNotNullResult becomes True once any written value
                                        ' differs from NULL_VALUE, and nothing here resets it.
                                        If Not IsNotNullResult AndAlso strSerieValue <> NULL_VALUE Then
                                            IsNotNullResult = True
                                        End If
                                        AdditionalSeriesList(strSerieName.Trim).SetValue(nRecord, Double.Parse(strSerieValue)) 'Set the value
                                    End If
                                End If
                            End If
                        End If
                    Next 'Code Block

                Next nRecord 'Record
            End If

            'Assign Fields
            For Each SerieField As Field In AdditionalSeriesList.Values
                Result.AddField(SerieField)
            Next
        End If
    End Sub

    'Default Sub for All Indicators
    Private Sub DefineName(ByVal IndicatorName As String)
        ' An empty value keeps the current Name; DefineSymbol treats Symbol the same way.
        If IndicatorName <> "" Then
            Me.Name = IndicatorName
        End If
    End Sub
    Private Sub DefineSymbol(ByVal IndicatorSymbol As String)
        If IndicatorSymbol <> "" Then
            Me.Symbol = IndicatorSymbol
        End If
    End Sub
    'custom Defined procedures
    Private Sub DoDefine(ByVal Varname As String, ByVal Value As String)
        ' Only NAME and SYMBOL are recognised; other names are ignored without stopping the
        ' calculation.
        Select Case UCase(Varname)
            Case "NAME"
                DefineName(Value)
            Case "SYMBOL"
                DefineSymbol(Value)
        End Select
    End Sub
    Private Function AddLineSerie(ByVal LineName As String, ByVal LineColor As Color, ByVal LineSize As Technical.LineSizes, ByVal DisplayType As LineSerie.LineSerieTypes, ByVal DisplayName As String) As Boolean
        Dim NewLineSerie As New LineSerie(LineName, LineColor)

        NewLineSerie.DisplayType = DisplayType
        NewLineSerie.DisplayName = DisplayName
        NewLineSerie.LineSize = LineSize

        ' The new series is built before the check, but it is added only when no entry already in
        ' LineSeries has the same name. A match returns False and discards it.
        For Each LS As LineSerie In LineSeries
            If LS.Name = LineName Then
                Return False
            End If
        Next
        LineSeries.Add(NewLineSerie)
        Return True
    End Function

End Class
