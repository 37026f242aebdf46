' Pushes Enabled, Checked and Text changes for check boxes, text boxes and combo boxes onto the
' form's UI thread, and rolls tree node check states up from children to parents. Each setter
' tests InvokeRequired and either calls Invoke with a handler bound to its Process counterpart or
' calls that counterpart directly. The Process method does the actual assignment. Exceptions in
' either step are written to the error log rather than passed to the caller. CheckSetParent clears
' bGetIndustry while it rewrites node checks and sets it back to True only if it finishes without
' an exception.
Imports System.Threading
Imports TorneRel.Libraries.WebService

Partial Public Class frmTickerProperties
    Inherits MasterForm

#Region "Notify Invoke to default thread"

    ''' <summary>
    ''' Invoke is synchronous, so a worker thread calling this waits until the UI thread has applied
    ''' the change.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlEnabledHandler(AddressOf SetControlEnabledProcess)
                ' The argument array must match the handler's parameter order: the control first,
                ' then the flag.
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            ' Any other control type, or Nothing, matches no branch and is silently ignored.
            If TypeOf oitem Is CheckBox Then
                CType(oitem, CheckBox).Enabled = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Enabled = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The parameter is already typed as CheckBox, so no type dispatch is needed; a Nothing control
    ''' fails inside the Process method and is only logged.
    ''' </summary>
    Private Sub SetCheckboxChecked(ByVal oitem As CheckBox, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetCheckboxCheckedHandler(AddressOf SetCheckboxCheckedProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetCheckboxCheckedProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetCheckboxCheckedProcess(ByVal oitem As CheckBox, ByVal bRet As Boolean)
        Try
            ' Assigning Checked raises the box's CheckedChanged event when the value actually
            ' changes.
            oitem.Checked = bRet
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            ' Nothing is turned into an empty string so that Trim cannot throw; surrounding blanks
            ' are dropped, so "  ABC " is shown as "ABC".
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim

            If TypeOf oitem Is CheckBox Then
                CType(oitem, CheckBox).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Text = strRet
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The optional node is checked only when every direct child is checked; a node with no
    ''' children ends up checked because bCheck stays True. Every root of TreeViewIndustry is then
    ''' recomputed the same way from its direct children.
    ''' </summary>
    Private Sub CheckSetParent(Optional ByRef oParentNodes As TreeNode = Nothing)
        Dim bCheck As Boolean = True
        Dim bCheckSub As Boolean = True
        Dim oParentNode As TreeNode = oParentNodes
        Dim oParentNodeOfSub As TreeNode = Nothing
        Dim oParentNodeSub As TreeNode = Nothing
        Dim oSubNode As TreeNode = Nothing
        ' The flag stays False if anything below throws, because the reset at the end is skipped.
        bGetIndustry = False
        Try
            If Not oParentNodes Is Nothing Then
                '--- Check Parent OK
                For Each oSubNode In oParentNode.Nodes
                    If Not oSubNode.Checked Then
                        bCheck = False
                    End If
                Next
                If Not bCheck Then
                    ' Setting Checked on a TreeNode raises the tree's AfterCheck event.
                    oParentNode.Checked = False
                Else
                    oParentNode.Checked = True
                End If
            End If

            '--- Check Sub Parent
            Me.TreeViewIndustry.ExpandAll()
            ' For example, a root whose children are A (checked) and B (unchecked) becomes
            ' unchecked, and it becomes checked once B is checked as well. Only direct children
            ' are examined, not deeper descendants.
            For Each oParentNodeSub In TreeViewIndustry.Nodes
                oParentNodeSub.ExpandAll()
                For Each oSubNode In oParentNodeSub.Nodes
                    ' The parent is taken from a child rather than from the loop variable, so it
                    ' stays Nothing when the root has no children.
                    oParentNodeOfSub = oSubNode.Parent
                    If Not oSubNode.Checked Then
                        bCheckSub = False
                    End If
                Next
                If oParentNodeOfSub Is Nothing Then
                    ' A root without children has nothing to roll up and keeps its own state.
                ElseIf bCheckSub Then
                    oParentNodeOfSub.Checked = True
                Else
                    oParentNodeOfSub.Checked = False
                End If
                ' Both values are reset for each root so that an unchecked child under one root
                ' does not uncheck the next root.
                bCheckSub = True
                oParentNodeOfSub = Nothing
            Next
            bGetIndustry = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

End Class
