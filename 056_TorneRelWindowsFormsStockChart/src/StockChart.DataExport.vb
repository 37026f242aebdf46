' Exports the chart's bar data and indicator values to a fixed-width text file or a tab-separated
' file, or saves the chart as a picture, and opens a data manager form. ExportChart is the entry
' point: it sets up ExportDialog for the chosen file type, shows it, and passes the chosen path to
' one of the two data writers or to the picture path. Both data writers walk the same structure in
' the same order: a header line, then one line per record of the first symbol's data. Each line
' holds a timestamp, then Open, High, Low and Close for every symbol, then every shown indicator
' series. Each writer probes the target file for an exclusive lock before writing. Both writers
' share the class-level RS record set, which they overwrite as they go.
Option Strict Off
Option Explicit On
Imports System.Text
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.TechnicalAnalysis


Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Chart that every export routine reads for symbols, period type, panels, data and indicators;
    ''' WithEvents lets Handles clauses in the class react to its events.
    ''' </summary>
    Public WithEvents ActiveChart As Chart

    ''' <summary>
    ''' Writes a fixed-width text file: one header line, then one line per bar of the first symbol.
    ''' Returns False when the lock check fails or an error occurs while writing. Errors while writing are logged.
    ''' </summary>
    Private Function ExportDataToTextFile(ByVal Filename As String) As Boolean
        Dim FI As System.IO.FileInfo
        Dim FS As System.IO.FileStream

        Try
            FI = New System.IO.FileInfo(Filename)

            If FI.Exists Then
                ' Opening an existing file with FileShare.None throws if another process holds it
                ' open, and the stream is closed at once, so this only probes the lock. On failure
                ' the user sees the message, the error is logged, and False is returned before
                ' anything is written.
                FS = System.IO.File.Open(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                FS.Close()
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Failed to export", MessageBoxButtons.OK)
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
            Return False
        End Try

        Dim SW As System.IO.StreamWriter = Nothing
        Try
            ' The single-argument constructor creates the file or truncates an existing one, so
            ' the old contents are lost as soon as this line succeeds, even if a later step fails.
            SW = New System.IO.StreamWriter(Filename)

            Dim FileBuffer As String
            FileBuffer = ""
            ' Timestamp and price columns are 15 characters wide and indicator columns 20; a
            ' timestamp with the time of day (Minute and Intraday) takes 20. Row fields use the
            ' same widths so values line up under their headers.
            FileBuffer += NormalizeExportField("Timestamp", TextAlignments.Left, If(ActiveChart.PeriodType = Chart.Period.Minute OrElse ActiveChart.PeriodType = Chart.Period.Intraday, 20, 15))
            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                FileBuffer += NormalizeExportField(ActiveChart.Symbols(i) + ".Open", TextAlignments.Right, 15)
                FileBuffer += NormalizeExportField(ActiveChart.Symbols(i) + ".High", TextAlignments.Right, 15)
                FileBuffer += NormalizeExportField(ActiveChart.Symbols(i) + ".Low", TextAlignments.Right, 15)
                FileBuffer += NormalizeExportField(ActiveChart.Symbols(i) + ".Close", TextAlignments.Right, 15)
            Next
            For Each objIndicator As Indicator In ActiveChart.Indicators
                For Each objSerie As Serie In objIndicator.Series
                    Dim ShowSeries As Boolean = True
                    ' Series whose field name contains ".Buy" or ".Sell" appear only when the
                    ' indicator's Technical object has Simulation set. The row loop repeats
                    ' exactly this test, so header and data columns stay in step; change both
                    ' together.
                    If objSerie.FieldName.IndexOf(".Buy") <> -1 OrElse objSerie.FieldName.IndexOf(".Sell") <> -1 Then
                        If Not DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).Simulation Then ShowSeries = False
                    End If
                    If ShowSeries Then
                        FileBuffer += NormalizeExportField(objSerie.DisplayName, TextAlignments.Right, 20)
                    End If
                Next
            Next

            SW.WriteLine(FileBuffer)

            Dim DB As Database
            ' The first symbol's data sets the number of rows, and index i is used for every other
            ' symbol and every series as well, so each of them must hold at least as many records
            ' as Data(0).
            DB = ActiveChart.Data(0)

            Dim TimeStampz As String
            Dim BudistTimestampFlag As Boolean
            Dim DisplayFormat As String
            TimeStampz = ""
            BudistTimestampFlag = False
            DisplayFormat = ""

            For i As Integer = 0 To CInt(DB.GetRecordCount() - 1)
                FileBuffer = ""
                ' RS is a member of the class, not a local, so this assignment replaces whatever
                ' other code last left in it; here it supplies the Date field for row i.
                RS = DB.GetRecordSet()

                If ActiveChart.PeriodType = Chart.Period.Minute OrElse ActiveChart.PeriodType = Chart.Period.Intraday Then
                    BudistTimestampFlag = False

                    ' When booBudistDate is set, the raw date string is passed to
                    ' FormatDateForDateTimeServer with the display pattern and its result is
                    ' written as is. Otherwise the string is parsed with CDate and formatted here.
                    If booBudistDate Then
                        DisplayFormat = "dd/MM/yyyy HH:mm:ss"
                        TimeStampz = FormatDateForDateTimeServer(CStr(RS.GetField("Date").Items(i)), DisplayFormat)
                        BudistTimestampFlag = True
                    Else
                        TimeStampz = CStr(RS.GetField("Date").Items(i))
                    End If
                    ' If CDate cannot parse the stored date, the error is logged with a "-001" tag
                    ' and the row is written without its timestamp field, so that row's remaining
                    ' fields start one column early.
                    Try
                        If Not BudistTimestampFlag Then
                            DisplayFormat = "dd/MM/yyyy HH:mm:ss"
                            FileBuffer += NormalizeExportField(Format(CDate(TimeStampz), DisplayFormat), TextAlignments.Left, 20)
                        Else
                            FileBuffer += NormalizeExportField(TimeStampz, TextAlignments.Left, 20)
                        End If
                    Catch ex As System.Exception
                        AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + "-001, " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
                    End Try
                Else
                    BudistTimestampFlag = False

                    If booBudistDate Then
                        ' For periods other than Minute and Intraday, the timestamp is date-only
                        ' with a two-digit year ("dd/MM/yy") in a 15-character field. The
                        ' tab-separated export uses a four-digit year instead.
                        TimeStampz = FormatDateForDateTimeServer(CStr(RS.GetField("Date").Items(i)), "dd/MM/yy")
                        BudistTimestampFlag = True
                    Else
                        TimeStampz = CStr(RS.GetField("Date").Items(i))
                    End If

                    Try
                        If Not BudistTimestampFlag Then
                            FileBuffer += NormalizeExportField(Format(CDate(TimeStampz), "dd/MM/yy"), TextAlignments.Left, 15)
                        Else
                            FileBuffer += NormalizeExportField(TimeStampz, TextAlignments.Left, 15)
                        End If
                    Catch ex As System.Exception
                        AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + "-002, " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
                    End Try
                End If
                For x As Integer = 0 To ActiveChart.Symbols.Count - 1
                    ' The first panel's scale type decides whether prices come from the raw data
                    ' or from the percent-change copy in DataPChg. Any other scale type leaves RS
                    ' as it was, so the previous record set would be read.
                    Select Case ActiveChart.Panels(0).ScaleType
                        Case Panel.UserScaleType.Linear
                            RS = ActiveChart.Data(x).GetRecordSet()
                        Case Panel.UserScaleType.PChange
                            RS = ActiveChart.DataPChg(x).GetRecordSet()
                    End Select

                    ' FormatNumber gives three decimals, and TriState.True forces a leading zero.
                    ' Digit grouping follows regional settings, so with en-US settings 1234.5
                    ' becomes "1,234.500" and 0.5 becomes "0.500".
                    FileBuffer += NormalizeExportField(FormatNumber(RS.GetValue("Open", i), 3, TriState.True, , ), TextAlignments.Right, 15)
                    FileBuffer += NormalizeExportField(FormatNumber(RS.GetValue("High", i), 3, TriState.True, , ), TextAlignments.Right, 15)
                    FileBuffer += NormalizeExportField(FormatNumber(RS.GetValue("Low", i), 3, TriState.True, , ), TextAlignments.Right, 15)
                    FileBuffer += NormalizeExportField(FormatNumber(RS.GetValue("Close", i), 3, TriState.True, , ), TextAlignments.Right, 15)
                Next

                Dim DecimalPlaces As Integer = 0
                For Each objIndicator As Indicator In ActiveChart.Indicators
                    ' Decimal places come from each indicator's Technical object and apply to
                    ' every series of that indicator.
                    DecimalPlaces = DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).DecimalPlaces
                    For Each objSerie As Serie In objIndicator.Series
                        Dim ShowSeries As Boolean = True
                        If objSerie.FieldName.IndexOf(".Buy") <> -1 OrElse objSerie.FieldName.IndexOf(".Sell") <> -1 Then
                            If Not DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).Simulation Then ShowSeries = False
                        End If
                        If ShowSeries Then
                            ' Bars where the series has no value, such as the warm-up bars of a
                            ' moving average, hold NULL_VALUE. These are written as a blank
                            ' 20-wide field so that later columns keep their alignment.
                            If objSerie.Data.GetValue(i) = Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                                FileBuffer += NormalizeExportField("  ", TextAlignments.Right, 20)
                            ElseIf DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).LabelName <> "" Then
                                FileBuffer += NormalizeExportField(DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).LabelName, TextAlignments.Right, 20)
                            Else
                                FileBuffer += NormalizeExportField(FormatNumber(objSerie.Data.GetValue(i), DecimalPlaces, TriState.True, , ), TextAlignments.Right, 20)
                            End If
                        End If
                    Next
                Next

                SW.WriteLine(FileBuffer)
            Next

            SW.Close()

        Catch ex As System.Exception
            ' Closing the writer on failure releases the file handle, but the partially written
            ' file is left on disk.
            If SW IsNot Nothing Then SW.Close()
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the whole output in a StringBuilder as tab-separated text, one line per record, and
    ''' only then probes and writes the file, so an existing file is untouched if building fails.
    ''' The content is plain text whatever extension is chosen. File errors show a message box
    ''' without logging, while other errors are logged without a message; both cases return False.
    ''' </summary>
    Private Function ExportDataToExcelFile(ByVal Filename As String) As Boolean
        Try

            Dim dt As DataTable
            dt = New DataTable
            Dim fieldList As StringBuilder
            fieldList = New StringBuilder

            ' Header names are trimmed, so header cells carry no padding. Row cells below keep
            ' their 20-character padding, and each cell, header or row, is followed by a tab,
            ' which leaves a trailing tab before every line break.
            fieldList.Append(NormalizeExportField("Timestamp", TextAlignments.Right, 20).Trim).Append(vbTab)
            dt.Columns.Add(NormalizeExportField("Timestamp", TextAlignments.Right, 20).Trim)
            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                fieldList.Append(NormalizeExportField(ActiveChart.Symbols(i) + ".Open", TextAlignments.Right, 20).Trim).Append(vbTab)
                fieldList.Append(NormalizeExportField(ActiveChart.Symbols(i) + ".High", TextAlignments.Right, 20).Trim).Append(vbTab)
                fieldList.Append(NormalizeExportField(ActiveChart.Symbols(i) + ".Low", TextAlignments.Right, 20).Trim).Append(vbTab)
                fieldList.Append(NormalizeExportField(ActiveChart.Symbols(i) + ".Close", TextAlignments.Right, 20).Trim).Append(vbTab)
            Next
            Dim fieldCount As Integer
            For Each objIndicator As Indicator In ActiveChart.Indicators
                For Each objSerie As Serie In objIndicator.Series
                    Dim ShowSeries As Boolean = True
                    ' Same ".Buy"/".Sell" visibility rule as in the row loop below; the two must
                    ' agree or values shift under the wrong headers.
                    If objSerie.FieldName.IndexOf(".Buy") <> -1 OrElse objSerie.FieldName.IndexOf(".Sell") <> -1 Then
                        If Not DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).Simulation Then ShowSeries = False
                    End If
                    If ShowSeries Then
                        fieldCount = fieldCount + 1
                        Dim SeriesName As String
                        SeriesName = NormalizeExportField(objSerie.DisplayName, TextAlignments.Right, 20).Trim

                        ' Dots are removed from series names only, so "X.Y" becomes "XY" in the
                        ' header, while symbol columns keep names like "SYM.Open".
                        SeriesName = SeriesName.Trim.Replace(".", "")

                        fieldList.Append(SeriesName).Append(vbTab)
                    End If
                Next
            Next
            fieldList.AppendLine()

            Dim TimeStampz As String
            Dim BudistTimestampFlag As Boolean
            Dim DisplayFormat As String
            TimeStampz = ""
            BudistTimestampFlag = False
            DisplayFormat = ""

            Dim DB As Database
            ' As in the text export, the first symbol's record count decides how many rows are
            ' produced.
            DB = ActiveChart.Data(0)

            Dim rowIndex As Integer
            rowIndex = 0
            For i As Integer = 0 To CInt(DB.GetRecordCount() - 1)
                Dim row As DataRow
                row = dt.NewRow()

                RS = DB.GetRecordSet()

                If ActiveChart.PeriodType = Chart.Period.Minute OrElse ActiveChart.PeriodType = Chart.Period.Intraday Then
                    BudistTimestampFlag = False

                    ' Intraday timestamps use the same full date-and-time pattern as the text
                    ' export, but here the field is followed by a tab.
                    If booBudistDate Then
                        DisplayFormat = "dd/MM/yyyy HH:mm:ss"
                        TimeStampz = FormatDateForDateTimeServer(CStr(RS.GetField("Date").Items(i)), DisplayFormat)
                        BudistTimestampFlag = True
                    Else
                        TimeStampz = CStr(RS.GetField("Date").Items(i))
                    End If
                    Try
                        If Not BudistTimestampFlag Then
                            DisplayFormat = "dd/MM/yyyy HH:mm:ss"
                            fieldList.Append(NormalizeExportField(Format(CDate(TimeStampz), DisplayFormat), TextAlignments.Left, 20)).Append(vbTab)
                        Else
                            fieldList.Append(NormalizeExportField(TimeStampz, TextAlignments.Left, 20)).Append(vbTab)
                        End If
                    Catch ex As System.Exception
                        ' A timestamp that fails to parse is logged with a "-001" tag and no cell
                        ' is appended, so the row has one tab-separated cell fewer than the
                        ' header.
                        AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + "-001, " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
                    End Try
                Else
                    BudistTimestampFlag = False

                    If booBudistDate Then
                        ' Daily and longer periods get a four-digit year here, unlike the
                        ' two-digit year in the text export.
                        DisplayFormat = "dd/MM/yyyy"
                        TimeStampz = FormatDateForDateTimeServer(CStr(RS.GetField("Date").Items(i)), DisplayFormat)
                        BudistTimestampFlag = True
                    Else
                        TimeStampz = CStr(RS.GetField("Date").Items(i))
                    End If

                    Try
                        If Not BudistTimestampFlag Then
                            DisplayFormat = "dd/MM/yyyy"
                            fieldList.Append(NormalizeExportField(Format(CDate(TimeStampz), DisplayFormat), TextAlignments.Left, 20)).Append(vbTab)
                        Else
                            fieldList.Append(NormalizeExportField(TimeStampz, TextAlignments.Left, 20)).Append(vbTab)
                        End If
                    Catch ex As System.Exception
                        AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + "-002, " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
                    End Try
                End If
                For x As Integer = 0 To ActiveChart.Symbols.Count - 1
                    ' Same scale-type choice as the text export: Linear reads Data(x), PChange
                    ' reads DataPChg(x).
                    Select Case ActiveChart.Panels(0).ScaleType
                        Case Panel.UserScaleType.Linear
                            RS = ActiveChart.Data(x).GetRecordSet()
                        Case Panel.UserScaleType.PChange
                            RS = ActiveChart.DataPChg(x).GetRecordSet()
                    End Select

                    ' Prices keep three decimals and regional digit grouping, padded to 20
                    ' characters before the tab.
                    fieldList.Append(NormalizeExportField(FormatNumber(RS.GetValue("Open", i), 3, TriState.True, , ), TextAlignments.Right, 20)).Append(vbTab)
                    fieldList.Append(NormalizeExportField(FormatNumber(RS.GetValue("High", i), 3, TriState.True, , ), TextAlignments.Right, 20)).Append(vbTab)
                    fieldList.Append(NormalizeExportField(FormatNumber(RS.GetValue("Low", i), 3, TriState.True, , ), TextAlignments.Right, 20)).Append(vbTab)
                    fieldList.Append(NormalizeExportField(FormatNumber(RS.GetValue("Close", i), 3, TriState.True, , ), TextAlignments.Right, 20)).Append(vbTab)
                Next


                Dim fieldCountShadow As Integer = 1
                Dim DecimalPlaces As Integer = 0
                For Each objIndicator As Indicator In ActiveChart.Indicators
                    DecimalPlaces = DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).DecimalPlaces
                    For Each objSerie As Serie In objIndicator.Series
                        Dim ShowSeries As Boolean = True
                        If objSerie.FieldName.IndexOf(".Buy") <> -1 OrElse objSerie.FieldName.IndexOf(".Sell") <> -1 Then
                            If Not DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).Simulation Then ShowSeries = False
                        End If
                        If ShowSeries Then

                            If objSerie.Data.GetValue(i) = Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                                ' Missing values are written as "-" here, while the text export
                                ' leaves a blank field.
                                fieldList.Append("-").Append(vbTab)
                            ElseIf DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).LabelName <> "" Then
                                ' The label is appended without padding, unlike numeric values.
                                fieldList.Append(DirectCast(objIndicator.ObjProperty, Libraries.TechnicalAnalysis.Technical).LabelName).Append(vbTab)
                            Else
                                fieldList.Append(NormalizeExportField(FormatNumber(objSerie.Data.GetValue(i), DecimalPlaces, TriState.True, , ), TextAlignments.Right, 20)).Append(vbTab)
                            End If

                            fieldCountShadow = fieldCountShadow + 1
                        End If
                    Next
                Next

                fieldList.AppendLine()
            Next

            Dim fi As System.IO.FileInfo

            Try
                fi = New System.IO.FileInfo(Filename)

                If fi.Exists Then
                    Dim fs As System.IO.FileStream
                    ' The same exclusive-open probe as the text export; here it runs only after
                    ' all rows have been built.
                    fs = System.IO.File.Open(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                    fs.Close()
                End If

                Dim AX As System.IO.StreamWriter

                ' Passing False overwrites any existing file instead of appending to it.
                AX = New System.IO.StreamWriter(Filename, False)
                AX.Write(fieldList.ToString)
                AX.Close()
            Catch ex As System.Exception
                MessageBox.Show(ex.Message, "Failed to export", MessageBoxButtons.OK)
                Return False
            End Try

        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Configures ExportDialog for the requested file type, shows it, and sends the chosen path to
    ''' the matching writer. The completion message appears only when a data writer returns True.
    ''' </summary>
    Public Sub ExportChart(ByVal FileType As FileTypes)
        Dim Success As Boolean = False

        Try
            With ExportDialog
                .InitialDirectory = CachePath
                ' Clearing FileName before ShowDialog means a cancelled dialog leaves it empty,
                ' which the check below treats as "nothing to do"; the dialog's return value is
                ' not read.
                .FileName = ""
                Select Case FileType
                    Case FileTypes.TextFile
                        .Title = "Export Text File"
                        .DefaultExt = "txt"
                        .Filter = "Text files(*.txt)|*.txt"
                    Case FileTypes.ExcelFile
                        .Title = "Export Excel File"
                        .DefaultExt = "xls"
                        .Filter = "Excel files(*.xls, *.xlsx)|*.xls;*.xlsx"
                    Case FileTypes.PictureFile
                        .Title = "Export Picture File"
                        .DefaultExt = "JPEG"
                        ' The filter chosen in the dialog is not read; the image format is taken
                        ' from the file's extension below.
                        .Filter = "JPEG files(*.JPEG)|*.JPEG|GIF files(*.gif)|*.gif|Bitmap files(*.bmp)|*.bmp|Png files(*.png)|*.png|Tiff files(*.tiff)|*.tiff|Wmf files(*.wmf)|*.wmf"
                End Select

                .ShowDialog()

                If .FileName <> "" Then
                    Select Case FileType
                        Case FileTypes.TextFile
                            Success = ExportDataToTextFile(.FileName)
                        Case FileTypes.ExcelFile
                            Success = ExportDataToExcelFile(.FileName)
                        Case FileTypes.PictureFile
                            Try

                                Dim FI As System.IO.FileInfo

                                FI = New System.IO.FileInfo(.FileName)

                                If FI.Exists Then
                                    Dim FS As System.IO.FileStream
                                    FS = System.IO.File.Open(.FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                                    FS.Close()
                                End If

                                Dim ImgFormat As System.Drawing.Imaging.ImageFormat
                                ImgFormat = System.Drawing.Imaging.ImageFormat.Jpeg

                                ' The extension is uppercased and its dot removed, so "chart.png"
                                ' becomes "PNG" and selects Png. An extension not listed, such as
                                ' ".jpg", keeps the Jpeg default.
                                Select Case UCase(FI.Extension).TrimStart("."c)
                                    Case "JPEG"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                                    Case "GIF"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Gif
                                    Case "BMP"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Bmp
                                    Case "PNG"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Png
                                    Case "TIFF"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Tiff
                                    Case "WMF"
                                        ImgFormat = System.Drawing.Imaging.ImageFormat.Wmf
                                End Select
                                ' The picture path never sets Success, so no completion message is
                                ' shown after saving an image; failures show a message box instead
                                ' of being logged.
                                SaveChartToImage(AxStockChartX1, .FileName, ImgFormat, False)
                            Catch ex As System.Exception
                                MessageBox.Show(ex.Message, "Failed to export", MessageBoxButtons.OK)
                            End Try

                    End Select

                    ' Success stays False when a writer fails or for pictures, so the message
                    ' appears only for a completed text or tab-separated export.
                    If Success Then
                        MessageBox.Show("Export process has completed.", ExportDialog.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End With
        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    Public Sub ShowData()
        Try
            If frmData Is Nothing Then
                frmData = New frmDataManager
                frmData.MainChart = Me
            End If

            ' A new data manager form is created on every call, linked back to this control
            ' through MainChart, and shown modally; ShowDialog blocks until the form closes.
            frmData = New frmDataManager
            frmData.MainChart = Me
            frmData.ShowDialog()

        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    
End Class
