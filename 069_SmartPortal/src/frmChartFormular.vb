Public Class frmChartFormular


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            Dim frm As New frmAddFormular
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Name and formula are trimmed and uppercased, so a typed name "ma" with formula "
                ' close/2 " is stored as "@MA:CLOSE/2". Edit and delete find entries only by this
                ' exact form.
                TemplateList.Formulars.Add("@" & frm.TextBox1.Text.Trim.ToUpper & ":" & frm.TextBox2.Text.Trim.ToUpper)
                RefreshFormular()
                ' Open Graph windows keep their own formula state, so each one is told to reload
                ' once the shared collection has changed.
                For Each objTemp As Template In TemplateList.Templates
                    For Each objCtr As ModuleController In objTemp.Windows
                        If objCtr.Form.FeatureTypeID = FeatureType.Graph Then
                            CType(objCtr.Form, StockChart).RefreshFormular()
                        End If
                    Next
                Next
            End If
            frm.Dispose()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub frmChartFormular_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshFormular()
    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch each time, and the name column keeps the "@" prefix that
    ''' edit and delete depend on.
    ''' </summary>
    Private Sub RefreshFormular()
        Dim itm As ListViewItem
        Dim index As Integer
        Dim name As String
        Dim formular As String
        Dim str() As String
        Try

            ListView1.Items.Clear()
            If TemplateList.Formulars.Count > 0 Then

                For index = 0 To TemplateList.Formulars.Count - 1

                    ' Splitting on the first colon keeps the "@" in the name. Text after a second
                    ' colon stays in the formula, and an entry with no colon throws, leaving the list filled
                    ' only up to it.
                    str = TemplateList.Formulars(index).Split(New Char() {CType(":", Char)}, 2)
                    name = str(0)
                    formular = str(1)

                    itm = ListView1.Items.Add(name)
                    itm.SubItems.Add(formular)
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            ' Edit works on the focused row, not on the checked rows that delete uses. With no
            ' focused row, nothing happens.
            Dim itm As ListViewItem = ListView1.FocusedItem
            If Not itm Is Nothing Then
                Dim frm As New frmAddFormular
                frm.TextBox1.Text = itm.Text.Replace("@", "")
                frm.TextBox1.Enabled = False
                frm.TextBox2.Text = itm.SubItems.Item(1).Text.ToUpper
                ' KeyItem rebuilds the stored entry without its "@". For "@MA:CLOSE/2", TextBox1
                ' shows "MA", KeyItem is "MA:CLOSE/2", and the lookup below searches for
                ' "@MA:CLOSE/2". The formula is uppercased because stored entries always are.
                frm.KeyItem = itm.Text.Replace("@", "") & ":" & itm.SubItems.Item(1).Text.ToUpper
                frm.doEdit = True
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' If the original entry is no longer in the collection, the dialog's edits are
                    ' dropped and no list or chart is refreshed.
                    If TemplateList.Formulars.Contains("@" & frm.KeyItem) Then
                        TemplateList.Formulars(TemplateList.Formulars.IndexOf("@" & frm.KeyItem)) = "@" & frm.TextBox1.Text.Trim.ToUpper & ":" & frm.TextBox2.Text.Trim.ToUpper
                        RefreshFormular()
                        For Each objTemp As Template In TemplateList.Templates
                            For Each objCtr As ModuleController In objTemp.Windows
                                If objCtr.Form.FeatureTypeID = FeatureType.Graph Then
                                    CType(objCtr.Form, StockChart).RefreshFormular()
                                End If
                            Next
                        Next
                    End If
                End If
                frm.Dispose()

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            If MsgBox("would you like delete Formular !", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Delete Formular") = MsgBoxResult.Yes Then
                ' Checked rows are gathered into a separate list first, because removing them
                ' while enumerating ListView1.Items would change the collection being walked.
                Dim lsv As New List(Of ListViewItem)
                For Each itm As ListViewItem In ListView1.Items
                    If itm.Checked Then
                        lsv.Add(itm)
                    End If
                Next
                For Each itm As ListViewItem In lsv


                    ListView1.Items.Remove(itm)
                    ' The row text still carries its "@", and the split kept any later colons
                    ' inside the formula. Rejoining with ":" therefore gives back the stored
                    ' string exactly.
                    TemplateList.Formulars.Remove(itm.Text & ":" & itm.SubItems.Item(1).Text)

                    For Each objTemp As Template In TemplateList.Templates
                        For Each objCtr As ModuleController In objTemp.Windows
                            If objCtr.Form.FeatureTypeID = FeatureType.Graph Then
                                ' Charts receive the formula name with its "@" prefix, as it
                                ' appears in the name column.
                                CType(objCtr.Form, StockChart).DeleteFormular(itm.Text)
                            End If
                        Next
                    Next

                Next
                RefreshFormular()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
