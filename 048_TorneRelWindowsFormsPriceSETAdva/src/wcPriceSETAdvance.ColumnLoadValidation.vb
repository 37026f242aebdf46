' Builds the comma-separated list of grid columns to request and normalises two kinds of raw input
' text: numeric strings and day/month/year date strings. InitialColumnLoad walks
' oGridList.Columns, maps each name through GetValueEnum, and filters it with ChkValueGetWs. Some
' visible columns pull in related columns in place of themselves. A name is added only if it is
' not already in the text built so far. ChkVal and CheckDateTimeFormat are standalone helpers.
' Failures in the column and date routines are reported through the SendErrorMsg event, and the
' caller then gets an empty string.
Imports System.Text
Imports System.Linq
Imports System.Windows.Forms
Imports System.Drawing
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService

Partial Public Class wcPriceSETAdvance
    Inherits UserControl

#Region "Variable"
#Region "Public Event"

#End Region

#End Region

#Region "Property"

#Region "public property"

    'Create New Class
#End Region

#End Region

#Region "Sub Validate"

    ''' <summary>
    ''' Returns the column list with one entry per accepted name and no trailing comma. It returns
    ''' "" when no column qualifies or when an exception is raised before the final assignment.
    ''' </summary>
    Private Function InitialColumnLoad() As String
        Dim strColList As StringBuilder = New StringBuilder
        Dim strColName As String = ""
        Dim strColListName As String = ""
        Try
            ' Grid order decides list order. Companion columns are placed where the first column
            ' that needs them is met.
            For Each colInfo As clsColumn In oGridList.Columns
                ' strColName holds the name returned by GetValueEnum, not the raw column name. It
                ' is used both for the Select Case and for the duplicate test.
                strColName = GetValueEnum(colInfo.Name)
                ' A column is considered only when it is visible, passes ChkValueGetWs, and its
                ' name does not yet appear between single quotes in the text built so far. This
                ' check also prevents duplicates in the Case Else branch, which appends without
                ' testing again.
                If colInfo.Visible = True AndAlso strColList.ToString().IndexOf("'" & strColName & "'") = -1 AndAlso ChkValueGetWs(strColName) Then
                    Select Case strColName
                        ' For these bid detail columns, only Exchange, Symbol and Name are
                        ' appended. The bid column that matched is not added itself.
                        Case TorneRel.Libraries.StockGridView.ColumnName.BidMMID, _
                             TorneRel.Libraries.StockGridView.ColumnName.BidPBID, _
                             TorneRel.Libraries.StockGridView.ColumnName.BidStatus, _
                             TorneRel.Libraries.StockGridView.ColumnName.BidTime
                            ' Each companion is guarded the same way as the outer test: it must be
                            ' absent from the quoted list and must pass ChkValueGetWs. Two trigger
                            ' columns in the grid therefore still yield one copy of each
                            ' companion.
                            If strColList.ToString().IndexOf("'" & ColumnName.Exchange & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Exchange) Then
                                strColList.Append(InitialString(ColumnName.Exchange))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.Symbol & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Symbol) Then
                                strColList.Append(InitialString(ColumnName.Symbol))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.Name & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Name) Then
                                strColList.Append(InitialString(ColumnName.Name))
                                strColList.Append(",")
                            End If
                        ' Both depth columns resolve to the two change-over-previous columns, bid
                        ' then offer. The depth column itself is not appended.
                        Case TorneRel.Libraries.StockGridView.ColumnName.BestBidDepth, _
                             TorneRel.Libraries.StockGridView.ColumnName.BestOfferDepth
                            If strColList.ToString().IndexOf("'" & ColumnName.ChangeOverPreviousBid & "'") = -1 AndAlso ChkValueGetWs(ColumnName.ChangeOverPreviousBid) Then
                                strColList.Append(InitialString(ColumnName.ChangeOverPreviousBid))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.ChangeOverPreviousOffer & "'") = -1 AndAlso ChkValueGetWs(ColumnName.ChangeOverPreviousOffer) Then
                                strColList.Append(InitialString(ColumnName.ChangeOverPreviousOffer))
                                strColList.Append(",")
                            End If
                        ' BidAskSize adds SmartBidLot followed by the same two
                        ' change-over-previous columns. If a depth column was met earlier, only
                        ' SmartBidLot is new.
                        Case TorneRel.Libraries.StockGridView.ColumnName.BidAskSize
                            If strColList.ToString().IndexOf("'" & ColumnName.SmartBidLot & "'") = -1 AndAlso ChkValueGetWs(ColumnName.SmartBidLot) Then
                                strColList.Append(InitialString(ColumnName.SmartBidLot))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.ChangeOverPreviousBid & "'") = -1 AndAlso ChkValueGetWs(ColumnName.ChangeOverPreviousBid) Then
                                strColList.Append(InitialString(ColumnName.ChangeOverPreviousBid))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.ChangeOverPreviousOffer & "'") = -1 AndAlso ChkValueGetWs(ColumnName.ChangeOverPreviousOffer) Then
                                strColList.Append(InitialString(ColumnName.ChangeOverPreviousOffer))
                                strColList.Append(",")
                            End If
                        ' BidLine adds its bid-price column, the enum member with value 55, and
                        ' then Open, High and Low in that order.
                        Case TorneRel.Libraries.StockGridView.ColumnName.BidLine
                            If strColList.ToString().IndexOf("'" & ColumnName.BidLine_BidPrice & "'") = -1 AndAlso ChkValueGetWs(ColumnName.BidLine_BidPrice) Then
                                strColList.Append(InitialString(ColumnName.BidLine_BidPrice))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & CType(55, ColumnName) & "'") = -1 AndAlso ChkValueGetWs(CType(55, ColumnName)) Then
                                strColList.Append(InitialString(CType(55, ColumnName)))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.Open & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Open) Then
                                strColList.Append(InitialString(ColumnName.Open))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.High & "'") = -1 AndAlso ChkValueGetWs(ColumnName.High) Then
                                strColList.Append(InitialString(ColumnName.High))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.Low & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Low) Then
                                strColList.Append(InitialString(ColumnName.Low))
                                strColList.Append(",")
                            End If
                        ' This group includes Open, High and Low themselves. A visible High column
                        ' therefore goes down this branch and is appended here as a companion, not
                        ' through Case Else. Each member of the group produces the same fixed set
                        ' of seven companions. Members cast from numbers that are not in that set,
                        ' such as 68, 72 to 76, are not appended themselves.
                        Case TorneRel.Libraries.StockGridView.ColumnName.ChangeOverPreviousClosed, _
                             TorneRel.Libraries.StockGridView.ColumnName.ChangeOverPreviousOpen, _
                             TorneRel.Libraries.StockGridView.ColumnName.High, _
                             CType(74, ColumnName), _
                             CType(75, ColumnName), _
                             TorneRel.Libraries.StockGridView.ColumnName.Low, _
                             CType(61, ColumnName), _
                             CType(73, ColumnName), _
                             CType(76, ColumnName), _
                             TorneRel.Libraries.StockGridView.ColumnName.Open, _
                             CType(64, ColumnName), _
                             CType(68, ColumnName), _
                             CType(72, ColumnName), _
                             CType(63, ColumnName), _
                             CType(69, ColumnName)
                            If strColList.ToString().IndexOf("'" & ColumnName.Open & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Open) Then
                                strColList.Append(InitialString(ColumnName.Open))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.High & "'") = -1 AndAlso ChkValueGetWs(ColumnName.High) Then
                                strColList.Append(InitialString(ColumnName.High))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & ColumnName.Low & "'") = -1 AndAlso ChkValueGetWs(ColumnName.Low) Then
                                strColList.Append(InitialString(ColumnName.Low))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & CType(61, ColumnName) & "'") = -1 AndAlso ChkValueGetWs(CType(61, ColumnName)) Then
                                strColList.Append(InitialString(CType(61, ColumnName)))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & CType(63, ColumnName) & "'") = -1 AndAlso ChkValueGetWs(CType(63, ColumnName)) Then
                                strColList.Append(InitialString(CType(63, ColumnName)))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & CType(64, ColumnName) & "'") = -1 AndAlso ChkValueGetWs(CType(64, ColumnName)) Then
                                strColList.Append(InitialString(CType(64, ColumnName)))
                                strColList.Append(",")
                            End If
                            If strColList.ToString().IndexOf("'" & CType(69, ColumnName) & "'") = -1 AndAlso ChkValueGetWs(CType(69, ColumnName)) Then
                                strColList.Append(InitialString(CType(69, ColumnName)))
                                strColList.Append(",")
                            End If
                        ' Any other qualifying name is appended as is. The outer test has already
                        ' ruled out a duplicate.
                        Case Else
                            strColList.Append(InitialString(strColName))
                            strColList.Append(",")
                    End Select

                End If
            Next
            ' Every append is followed by a comma, so the final comma is removed. For example,
            ' "A,B," becomes "A,B". The list is left untouched when nothing was added, which
            ' avoids removing from an empty builder.
            If strColList.ToString() <> "" Then strColList.Remove(strColList.ToString().Length - 1, 1)
            ' This is assigned only after the loop succeeds. An exception therefore leaves
            ' strColListName as "", never as a partial list.
            strColListName = strColList.ToString()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function InitialSymbol ", ex.Message)
        End Try
        Return strColListName
    End Function

    ''' <summary>
    ''' Returns "0" for an empty or non-numeric value; otherwise the input comes back unchanged. For
    ''' example, "12.5" gives "12.5" and "abc" gives "0".
    ''' </summary>
    Public Function ChkVal(ByVal InputVal As String) As String
        If InputVal = "" OrElse Not IsNumeric(InputVal) Then
            ' The integer 0 is converted implicitly to the string "0" because InputVal is a
            ' String.
            InputVal = 0
        Else
            InputVal = InputVal
        End If
        Return InputVal
    End Function

    ''' <summary>
    ''' Turns a day/month/year value into year-month-day and zero-pads a one-digit day or month. An
    ''' optional time part after a space is carried over. For example, day 5, month 3 and year Y
    ''' with time hh:mm gives "Y-03-05 hh:mm". Any failure returns "".
    ''' </summary>
    Private Function CheckDateTimeFormat(ByVal strTime As String) As String
        Dim strTimeDate As String = ""
        Try

            Dim arr As String() = Nothing
            Dim _date As String() = Nothing
            ' When a space is present, the text before it is the date and the text after it is
            ' treated as the time.
            If InStr(strTime, " ", CompareMethod.Text) > 0 Then
                arr = strTime.Split(" ")
                _date = arr(0).Split("/")
            Else
                _date = strTime.Split("/")
            End If
            ' The positions are fixed: index 0 is the day, 1 the month and 2 the year. Fewer than
            ' three slash parts throw an exception here, which the Catch turns into an empty
            ' result.
            Dim strY = _date(2)
            Dim strM = _date(1)
            Dim strD = _date(0)
            ' Padding applies only to a one-character part. "3" becomes "03", while "03" and "12"
            ' stay as they are. CDbl throws on a non-numeric part, which also ends in the Catch.
            If CDbl(strM) < 10 AndAlso strM.Length < 2 Then
                strM = "0" & strM
            End If

            If CDbl(strD) < 10 AndAlso strD.Length < 2 Then
                strD = "0" & strD
            End If
            ' Only the second space-separated token is appended. Any text after a further space is
            ' not kept.
            If InStr(strTime, " ", CompareMethod.Text) > 0 AndAlso arr IsNot Nothing Then
                strTimeDate = strY & "-" & strM & "-" & strD & " " & arr(1)
            Else
                strTimeDate = strY & "-" & strM & "-" & strD
            End If
        Catch ex As Exception
            ' strTimeDate stays "" on this path, so callers get an empty string and no partial
            ' date.
            RaiseEvent SendErrorMsg("Function CheckDateTimeFormat ", ex.Message)
        End Try
        Return strTimeDate
    End Function

#End Region

End Class
