' Turns real-time index lines into at most three coloured text rows of a user control. DataIn
' parses each line, keeps only the newest row for each message type in a shared sorted dictionary,
' and asks for a repaint. OnPaint later draws those rows on the UI thread. Both methods lock that
' dictionary, so lines may arrive on another thread.
Namespace Global.TorneRel.Windows.Forms

    ''' <summary>
    ''' The index bar of the main window (IndexBoardSET, IndexBoardTFEX): the latest index line of
    ''' each real-time index message it is given (IU and MIU: index, change, % change, value;
    ''' TFEX 38: deals and volume), one row each, coloured by the sign of the change.
    ''' </summary>
    Public Class IndexBoard
        Inherits UserControl

        ''' <summary>
        ''' Each value is the most rows OnPaint draws; BoardType passes it to Take.
        ''' </summary>
        Public Enum DisplayType
            One = 1
            Two = 2
            Three = 3
        End Enum

        Public Property BoardType As DisplayType = DisplayType.Three
        Public Property Authorize As Boolean
        Public Property Interval As Integer
        Public Property KeyAuth As String = ""
        Public Property Url As String = ""
        Public Property Status As String = ""
        Public Property strMarketStatus As String = ""
        Public Property FontName As String = "Tahoma"
        ''' <summary>
        ''' OnPaint uses 8 when this is zero or negative.
        ''' </summary>
        Public Property FontSize As Single = 8
        Public Property SetIProxy As System.Net.WebProxy
        Public Property SetMyHttpVersion As Version
        Public Property SetMyKeepAlive As Boolean
        Public Property SetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion
        Public Property SetMyTimeOut As Integer
        Public Property TfexToolStripItemCollection As ToolStripItemCollection
        Public Property ImageScalingSize As Size
        Public Property UpColor As Color = Color.Lime
        Public Property DownColor As Color = Color.Red
        Public Property NoChgColor As Color = Color.Yellow
        Public Property NormalColor As Color = Color.White
        Public Property PointColor As Color = Color.White
        Public Property ValueColor As Color = Color.White
        Public Property VolumeColor As Color = Color.White
        Public Property DateTimeColor As Color = Color.White

        ''' <summary>Message type -> (text, sign of the change).</summary>
        Private ReadOnly dictRows As New SortedDictionary(Of String, KeyValuePair(Of String, Integer))

        Public Sub New()
            DoubleBuffered = True
        End Sub

        ''' <summary>Takes one real-time line "TYPE,f1;f2;..." and shows it.</summary>
        Public Sub DataIn(ByVal strText As String)
            ' Text without a comma is dropped before any parsing.
            If strText Is Nothing OrElse Not strText.Contains(",") Then Exit Sub
            Dim strType As String = strText.Substring(0, strText.IndexOf(",")).Trim
            ' Only the first comma splits off the type; the rest is split on semicolons.
            Dim arrField() As String = strText.Substring(strText.IndexOf(",") + 1).Split(";"c)
            Dim strRow As String
            Dim intSign As Integer = 0
            Select Case strType
                Case "IU", "MIU"
                    If arrField.Length < 4 Then Exit Sub
                    ' "IU,1500.25;-3.5;-0.23;45000" gives "SET  1500.25  -3.5 (-0.23%)  45000"
                    ' with sign -1.
                    strRow = (If(strType = "IU", "SET", "mai")) & "  " & arrField(0) & "  " & arrField(1) & " (" & arrField(2) & "%)  " & arrField(3)
                    Dim dblChange As Double
                    ' A change that does not parse leaves the sign at 0, so the row is drawn in
                    ' NoChgColor.
                    If Double.TryParse(arrField(1), dblChange) Then intSign = Math.Sign(dblChange)
                Case "38"
                    If arrField.Length < 4 Then Exit Sub
                    ' Field 1 is skipped and no sign is worked out, so TFEX rows always use
                    ' NoChgColor.
                    strRow = "TFEX  " & arrField(0) & "  deals " & arrField(2) & "  vol " & arrField(3)
                Case Else
                    Exit Sub
            End Select
            ' Keying by type means a new line replaces the last one of the same type instead of
            ' adding a row.
            SyncLock dictRows
                dictRows(strType) = New KeyValuePair(Of String, Integer)(strRow, intSign)
            End SyncLock
            Status = ""
            ' The repaint is queued on the UI thread. Before the handle exists it is skipped, and
            ' the stored row shows at the first paint.
            If IsHandleCreated Then BeginInvoke(New Action(AddressOf Invalidate))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using oFont As New Font(FontName, If(FontSize > 0, FontSize, 8))
                Dim y As Single = 2
                SyncLock dictRows
                    ' Status is drawn only while no row has been stored.
                    If dictRows.Count = 0 Then TextRenderer.DrawText(e.Graphics, Status, oFont, New Point(2, 2), NormalColor)
                    ' Rows come out in the dictionary's key order, so a smaller BoardType keeps
                    ' the first keys and drops the rest.
                    For Each oRow As KeyValuePair(Of String, Integer) In dictRows.Values.Take(CInt(BoardType))
                        TextRenderer.DrawText(e.Graphics, oRow.Key, oFont, New Point(2, CInt(y)), If(oRow.Value > 0, UpColor, If(oRow.Value < 0, DownColor, NoChgColor)))
                        y += oFont.Height
                    Next
                End SyncLock
            End Using
        End Sub
    End Class

End Namespace
