''' <summary>
''' Clickable drawing item whose Contains hit-test rejects empty rectangles, title text and hidden
''' items, while doClick raises Click only when enabled.
''' </summary>
Public Class ButtonItem
	Inherits DrawingItem

    Public Event Click As EventHandler

	Public Function Contains(ByVal x As Int32, ByVal y As Int32)
		If Not Rect.IsEmpty AndAlso Rect.Contains(x, y) AndAlso Not isTitleText AndAlso Visible Then
			Return True
		End If
		Return False
	End Function

	Public Sub doClick()
		If Enable Then
			RaiseEvent Click(Me, New EventArgs)
		End If
	End Sub

End Class
