' Marks percentage swing points on the chart and defines Field, the text-backed value list that
' all these technicals read and write. TechnicalZIGZAGEFIN.Calculate scans the source field
' together with High and Low. It first waits for a move of at least the percentage parameter away
' from the first record to fix a direction. It then tracks the running extreme, and once price
' reverses by that percentage from the extreme's source value, it writes the extreme's High or Low
' at its record index. Every record other than the first and the swing points stays NULL_VALUE.
' Field keeps values as strings, with NULL_VALUE for gaps, parses them in GetValue and grows the
' list in SetValue.
Imports System.Drawing

Public Class TechnicalZIGZAGEFIN
    Inherits Technical
    ''' <summary>
    ''' The trailing space is part of the default field name and of the series label.
    ''' </summary>
    Public Const ZIGZAG_STRING As String = "ZIGZAG [eFin] "
    Public Sub New()
        Me.Name = "ZIG ZAG EFIN"
        Me.Symbol = "ZIGZAG_EFIN"
        Me.Group = GroupTypes.General
        Me.Source = SourceTypes.Close

        Dim serie As LineSerie
        Dim param As Parameter
        ' The value is the reversal threshold in percent, used by every test in Calculate.
        param = New Parameter("ZIGZAG (eFin)%", 0.5, 65500, 0.01, 0.05)
        Me.Parameters.Add(param)

        serie = New LineSerie(ZIGZAG_STRING, Color.SkyBlue)
        serie.DisplayType = LineSerie.LineSerieTypes.ZigZagEFin
        LineSeries.Add(serie)
        Me.LineSize = LineSizes.Medium
        Me.CreateOnDefaultPanel = True
        Me.Description = "Simple Wave By Percent. eFin Displays"
        Me.UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        Dim high_old, low_old As Double
        Dim old_open, old_high, old_low As Double
        Dim dbSource As Database
        Dim resultField As Field
        Dim openField As Field
        Dim hightField As Field
        Dim lowField As Field
        Dim finishsearch As Boolean
        Dim low_curent_high As Integer = 0
        Dim current_perct As Single
        Dim pivot_open As Double
        Dim i As Integer
        Dim Length As Integer
        Dim start_point As Integer
        Dim UP As Boolean = True

        finishsearch = False
        On Error GoTo ErrorHandler
        Dim fieldName As String
        ' A FieldResult set by the caller supplies the result field's name; otherwise the constant
        ' is used.
        If Me.FieldResult Is Nothing Then
            fieldName = ZIGZAG_STRING
        Else
            fieldName = Me.FieldResult.Fieldname
        End If

        dbSource = Me.Db
        openField = Me.FieldSource
        hightField = Rs.GetField("High")
        lowField = Rs.GetField("Low")

        current_perct = Me.Parameters(0).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", ZIGZAG_STRING, current_perct, getOptionalString())

        Length = dbSource.GetRecordCount()
        start_point = current_perct - 1

        'Initialize Default
        resultField = Nothing
        ' In partial mode the cached field is reused and reset to NULL_VALUE for every record.
        ' The loop below still walks every record from 1.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(fieldName) AndAlso Me.CalculateFields.Item(fieldName) IsNot Nothing Then
            resultField = Me.CalculateFields.Item(fieldName)
            If Not Length = resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If
            resultField.Initialize(Length)
            start_point = Length - 1
        Else
            resultField = New Field(fieldName, Length)
        End If

        ' The first record always gets the first source value, so the line has a start point.
        pivot_open = openField.GetValue(0) 'OPEN CLOSE
        resultField.SetValue(0, pivot_open)
        old_open = pivot_open
        old_high = hightField.GetValue(0)
        old_low = lowField.GetValue(0)

        For i = 1 To Length - 1
            Dim current_open, current_high, current_low As Double
            current_open = openField.GetValue(i) 'OPEN CLOSE
            current_high = hightField.GetValue(i)
            current_low = lowField.GetValue(i)

            ' Once a direction is known, a rising leg takes any bar whose High equals or beats the
            ' extreme as the new extreme, and a falling leg does likewise with Low; pivot_open
            ' takes that bar's source value.
            If finishsearch Then
                'Process reverse
                If high_old <= current_high AndAlso UP <> False Then
                    'process back to UP
                    pivot_open = current_open
                    high_old = current_high
                    low_old = current_low
                    low_curent_high = i
                ElseIf low_old >= current_low AndAlso Not UP Then
                    'process back to Down
                    pivot_open = current_open
                    high_old = current_high
                    low_old = current_low
                    low_curent_high = i
                End If

                ' Only a bar that did not set a new extreme is tested for a reversal.
                If low_curent_high <> i Then
                    'begin ZIGZAGEFIN
                    If UP Then
                        'Current is UP
                        If (pivot_open - current_low) * 100 / pivot_open >= Me.Parameters(0).Value Then
                            ' The confirmed swing high goes at the extreme's index, not at the
                            ' current bar, which then starts the new leg.
                            resultField.SetValue(low_curent_high, high_old)
                            UP = False

                            'process back to DOWN
                            pivot_open = current_open
                            high_old = current_high
                            low_old = current_low
                            old_open = current_open
                            old_high = current_high
                            old_low = current_low
                            low_curent_high = i
                        End If
                    Else
                        'Current is down
                        If (current_high - pivot_open) * 100 / pivot_open >= Me.Parameters(0).Value Then
                            resultField.SetValue(low_curent_high, low_old)
                            UP = True

                            'process back to UP
                            pivot_open = current_open
                            high_old = current_high
                            low_old = current_low
                            old_open = current_open
                            old_high = current_high
                            old_low = current_low
                            low_curent_high = i
                        End If
                    End If
                End If
                'end ZIGZAGEFIN
            Else
                '//begin search Reverse point
                '//UP or DOWN Trade
                If old_open <= current_open Then
                    If (current_high - old_open) * 100 / current_high >= Me.Parameters(0).Value Then
                        '//On UP trend
                        finishsearch = True
                        UP = True
                        pivot_open = current_open
                        high_old = current_high
                        low_old = current_low
                        low_curent_high = i
                    End If
                    '//On DOWN trend
                Else
                    If old_open >= current_open Then
                        If (old_open - current_low) * 100 / old_open >= Me.Parameters(0).Value Then
                            finishsearch = True
                            UP = False
                            'set vars
                            pivot_open = current_open
                            high_old = current_high
                            low_old = current_low
                            low_curent_high = i
                        End If
                    End If
                End If
            End If 'finishsearch=true
            '//Set for End of possion
            If i = Length - 1 Then
                'End of Possion
                If low_curent_high <> 0 Then
                    ' On the last record, the pending extreme is written so the line ends at the
                    ' latest swing; nothing is written if no trend was ever found.
                    If (UP) Then
                        resultField.SetValue(low_curent_high, high_old)
                    Else
                        resultField.SetValue(low_curent_high, low_old)
                    End If    'end if UP
                End If    'End if low_current_high <>0
            End If '//End To Check end Possion
        Next i    'Loop

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        Dim rs_ZIGZAG As New Recordset()
        rs_ZIGZAG.AddField(resultField)

        ' The field is cached under its own name for a later partial run.
        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If
        Me.Result = rs_ZIGZAG
        Exit Sub
ErrorHandler:
        ' Any error after On Error is replaced by error 1105.
        Err.Raise(1105, "General.ZIGZAG.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class

Public Class Field : Implements IDisposable
    ''' <summary>
    ''' Values are held as text; SetValue converts numbers on write and GetValue parses them back.
    ''' </summary>
    Public Items As New List(Of String)
    Public Fieldname As String = ""
    Public usingOHLC As Boolean = False
    Public usingVolVal As Boolean = False
    Public Sub New(ByVal Name As String)
        'Set the field name
        Fieldname = Name
    End Sub
    ''' <summary>
    ''' Pre-fills RecordCount NULL_VALUE entries, so every index up to RecordCount - 1 can be read
    ''' and written.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal RecordCount As Integer)
        'Set the field name
        Fieldname = Name
        Initialize(RecordCount)
    End Sub
    Public Function GetRecordCount() As Integer
        Return Items.Count
    End Function

    Private Sub Clean()
        Try
            For Each item As String In Items
                If item.Equals("") OrElse item.Equals(Nothing) Then
                    item = Technical.NULL_VALUE
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shifts every later value down one index; an empty list is left as it is.
    ''' </summary>
    Public Sub RemoveFirst()
        If Items.Count > 0 Then
            Items.RemoveAt(0)
        End If
    End Sub
    ''' <summary>
    ''' Replaces all contents with RecordCount NULL_VALUE entries; a count of zero or less leaves
    ''' the list empty.
    ''' </summary>
    Public Sub Initialize(ByVal RecordCount As Integer)
        Try
            'Clear the data
            Items.Clear()

            'Inititialize the data
            For i As Integer = 1 To RecordCount
                Items.Add(Technical.NULL_VALUE)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An index outside the list returns NULL_VALUE, while stored text that does not parse as a
    ''' number yields 0, because TryParse sets its result to 0 on failure.
    ''' </summary>
    Public Function GetValue(ByVal Index As Integer) As Double
        'Return the value
        Dim tempValue As Double = Technical.NULL_VALUE
        If Index >= 0 AndAlso Index <= (Items.Count - 1) Then
            Try
                Double.TryParse(Items(Index), tempValue)
            Catch ex As Exception
                tempValue = 0
            End Try
        Else
            tempValue = Technical.NULL_VALUE
        End If
        Return tempValue
    End Function
    Public Sub SetName(ByVal Name As String)
        Fieldname = Name
    End Sub
    ''' <summary>
    ''' A negative index is ignored. Example: with three items and index 5, NULL_VALUE is appended
    ''' at 3, 4 and 5 before 5 is written. A NaN at any index above 0 repeats the previous item
    ''' instead.
    ''' </summary>
    Public Sub SetValue(ByVal Index As Integer, ByVal Value As Double)
        If Index >= 0 Then
            If Index > (Items.Count - 1) Then
                For i As Integer = Items.Count To Index
                    Items.Add(Technical.NULL_VALUE)
                Next
            End If
            If Index > 0 AndAlso Double.IsNaN(Value) Then
                'set last value to current value
                Items(Index) = Items(Index - 1)
            Else
                Items(Index) = Value
            End If

        End If
    End Sub

#Region "IDisposable Support"

    ''' <summary>
    ''' Dispose only sets this flag; Items is left as it is.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

#End Region
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
