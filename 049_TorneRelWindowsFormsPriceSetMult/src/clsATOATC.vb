' Picks the wording of the first time slot whose start-to-end window contains the server's time of
' day. The caller fills ListTimeItem with the slots and receives the wording through a ByRef
' string.
Imports System.Collections.Generic

Public Class clsATOATC
	Private oListTimeItem As New List(Of clsTimeItem)

	Public Sub New()
	End Sub

	Public Property ListTimeItem() As List(Of clsTimeItem)
		Get
			Return oListTimeItem
		End Get
		Set(ByVal value As List(Of clsTimeItem))
			oListTimeItem = value
		End Set
	End Property


	''' <summary>
	''' strRet is left unchanged when the time is empty, is not a date, or falls in no slot.
	''' </summary>
	Public Sub GetStringATOATC(ByRef strRet As String, ByVal strTimeOfServer As String)
		Try

			If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) = True Then
				For Each oTimeItem As clsTimeItem In ListTimeItem
					' Both sides are zero-padded 24-hour text, so string order matches time order,
					' and both bounds count: 09:15:00 falls in 09:00:00–09:30:00.
					If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oTimeItem.StartTime).ToString("HH:mm:ss") Then
						If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate((oTimeItem.EndTime)).ToString("HH:mm:ss") Then
							strRet = oTimeItem.Wording
							Exit For
						End If
					End If
				Next
			End If
		Catch ex As Exception
			DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
		End Try
	End Sub
End Class
