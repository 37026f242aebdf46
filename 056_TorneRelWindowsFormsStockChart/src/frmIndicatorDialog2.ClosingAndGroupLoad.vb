' Fills the dialog's two tree views from the chart's technical groups and decides what the dialog
' keeps on close. LoadIndicatorGroup needs MainChart set first. It builds a grouped indicator
' tree, then a flat tree of signal indicators. Any indicator whose dotted symbol has no chart
' command is greyed and tagged "Disabled". FormClosing discards objProp unless Submitted is set.
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class frmIndicatorDialog2
	Inherits MasterForm

#Region "Private Variable"
#End Region

	Public Property MainChart() As StockChart
		Get
			Return _MainChart
		End Get
		Set(ByVal value As StockChart)
			_MainChart = value
		End Set
	End Property

#Region "Event Handlings"

	Private Sub frmIndicatorDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' FormClosing has already run by now, so clearing the flag here cannot bring back a
		' discarded objProp.
		Submitted = False
		_MainChart.Select()

	End Sub

	Private Sub frmIndicatorDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		If Not Submitted Then
			objProp = Nothing
		End If
	End Sub


#End Region

#Region "Load Functions"

	Public Sub LoadIndicatorGroup()

		Try
			FormStatus = PropertiesState.Loading
			TreeViewIndicator.BeginUpdate()
			' Groups are read zero-based, so i runs from 1 and reads i - 1; i also becomes the
			' group node's key.
			For i As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
				Dim indyGroup As IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(i - 1)
				Dim groupNode As TreeNode
				groupNode = TreeViewIndicator.Nodes.Add(i, indyGroup.IndicatorGroupName)
				For Each indy As IndicatorProperty In indyGroup.Indicators
					Dim node As TreeNode = groupNode.Nodes.Add(indy.IndicatorSymbol, indy.IndicatorName)
					' The lookup key is the symbol with a leading dot, e.g. symbol "ABC" is looked
					' up as ".ABC"; an empty result marks the indicator optional.
					If MainChart.CommandList.GetCommand("." & indy.IndicatorSymbol) = "" Then
						node.Text &= " (Optional)"
						node.ForeColor = Color.Gray
						node.Tag = "Disabled"
					End If


				Next
				' A group with no indicators is dropped from the tree.
				If groupNode.Nodes.Count = 0 Then
					TreeViewIndicator.Nodes.Remove(groupNode)
				End If
			Next

			TreeViewIndicator.Sort()
			TreeViewIndicator.EndUpdate()
			FormStatus = PropertiesState.Ready
			TreeViewIndicator.ExpandAll()
			TreeViewIndicator.Focus()



			FormStatus = PropertiesState.Loading
			TreeViewOverlays.BeginUpdate()
			For i As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
				Dim indyGroup As IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(i - 1)
				For Each indy As IndicatorProperty In indyGroup.Indicators
					Try
						' Only indicators that GlobalTechnical knows and flags as signals are
						' listed here, without their groups.
						If GlobalTechnical.GetTechnical("." & indy.IndicatorSymbol) IsNot Nothing AndAlso GlobalTechnical.GetTechnical("." & indy.IndicatorSymbol).isSignal Then
							Dim node As TreeNode = TreeViewOverlays.Nodes.Add(indy.IndicatorSymbol, indy.IndicatorName)
							If MainChart.CommandList.GetCommand("." & indy.IndicatorSymbol) = "" Then
								node.Text &= " (Optional)"
								node.ForeColor = Color.Gray
								node.Tag = "Disabled"
							End If

						End If
					Catch ex As Exception
					End Try
				Next
			Next

			TreeViewOverlays.Sort()
			TreeViewOverlays.EndUpdate()
			FormStatus = PropertiesState.Ready
			TreeViewOverlays.ExpandAll()
			TreeViewOverlays.Focus()
		Catch ex As Exception

		End Try


	End Sub

#End Region

End Class
