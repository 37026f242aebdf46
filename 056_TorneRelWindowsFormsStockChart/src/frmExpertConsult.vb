' Lists backtest scripts kept as .ini files in the chart's backtest folder, each with an optional
' .txt description of the same name, and lets the user add, edit, copy, delete, rename and open
' them. RefreshList rebuilds the ListView from the folder when the form is shown and after most
' changes. Actions on an existing script read the first selected item and build paths as folder,
' backslash, item text and extension. Editing runs through a modal frmIndicatorExpertConsult that
' gets the same Backtest object and chart. Listeners learn of changes through ChangeList, of each
' removed file through DeleateFileTS, and of an open request through OpenIndicator.
Imports System.IO
Public Class frmExpertConsult
    Private TS_Backtest As TradeScriptLib.Backtest
    Public mainchart As StockChart
    ''' <summary>
    ''' When True, Button7 closes this form after raising OpenIndicator.
    ''' </summary>
    Public formDialog As Boolean = False
    ''' <summary>
    ''' The chart must be supplied here, because RefreshList on Shown reads its pathBackTest folder.
    ''' </summary>
    Public Sub New(ByVal refObj As TradeScriptLib.Backtest, _mainchart As StockChart)
        ' This call is required by the designer.
        InitializeComponent()
        TS_Backtest = refObj
        mainchart = _mainchart
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private WithEvents frmIndyEditor As frmIndicatorExpertConsult
    Public Event ChangeList()
    ''' <summary>
    ''' Set by each action from SelectedIndices(0); with nothing selected that index throws, the
    ''' outer Catch swallows it, and the button does nothing.
    ''' </summary>
    Private listviewItemSelect As ListViewItem = Nothing
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Try
            ' The False flag opens the editor for a new script; the list is reloaded after the
            ' modal dialog closes because a new .ini may now exist.
            frmIndyEditor = New frmIndicatorExpertConsult(TS_Backtest, mainchart, False)
            frmIndyEditor.ShowDialog()
            RefreshList()
            RaiseEvent ChangeList()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Try
            listviewItemSelect = Me.ListView1.Items(ListView1.SelectedIndices(0))
            If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini") Then
                Dim EditorSource As String = _
                                My.Computer.FileSystem.ReadAllText(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini")
                frmIndyEditor = New frmIndicatorExpertConsult(TS_Backtest, mainchart, True)
                frmIndyEditor.TextBox1.Text = listviewItemSelect.Text
                ' The .ini text holds two fields separated by "|", e.g. "abc|def" fills TextBox2
                ' with "abc" and TextBox3 with "def"; parts after the second are ignored, and text
                ' without "|" makes strs(1) throw, so the editor never opens.
                Dim strs() As String = EditorSource.Split("|"c)
                frmIndyEditor.TextBox2.Text = strs(0)
                frmIndyEditor.TextBox3.Text = strs(1)
                If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt") Then
                    Dim DescriptionSource As String = _
                            My.Computer.FileSystem.ReadAllText(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt")
                    frmIndyEditor.TextBox4.Text = DescriptionSource
                End If
                frmIndyEditor.ShowDialog()
                ' After an edit only ChangeList is raised; the list itself is not reloaded here.
                RaiseEvent ChangeList()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub RefreshList()
        Try
            ListView1.Items.Clear()
            ' Items were cleared first, so a missing folder, which makes GetFiles throw, leaves
            ' the list empty.
            For Each Fi As String In Directory.GetFiles(mainchart.pathBackTest)
                Dim sArr() As String = Split(Fi, "\")
                ' InStr uses binary (case-sensitive) comparison by default and matches ".ini"
                ' anywhere in the name; Replace then strips every occurrence, so "a.ini.bak" would
                ' be listed as "a.bak".
                If InStr(sArr(UBound(sArr)), ".ini") > 0 Then
                    Try
                        ' The inner Try keeps one failed add from stopping the loop over the
                        ' remaining files.
                        Me.ListView1.Items.Add(Replace(sArr(UBound(sArr)), ".ini", ""))
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmExpertConsult_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        RefreshList()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Try
            listviewItemSelect = Me.ListView1.Items(ListView1.SelectedIndices(0))
            If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini") Then
                If MsgBox("Do you want to copy BackTest : " & listviewItemSelect.Text & " ?", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm !") = MsgBoxResult.Yes Then
                    ' CopyFile does not overwrite, so copying the same script twice fails at this
                    ' line. A message is then shown before the list is refreshed.
                    Try
                    ' The copy takes the selected name plus "_Copy", e.g. "MyTest" becomes
                    ' "MyTest_Copy.ini" and is listed as "MyTest_Copy"; if this copy fails, the
                    ' .txt copy is skipped.
                    My.Computer.FileSystem.CopyFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini", mainchart.pathBackTest & "\" & listviewItemSelect.Text & "_Copy.ini")
                    If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt") Then
                        My.Computer.FileSystem.CopyFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt", mainchart.pathBackTest & "\" & listviewItemSelect.Text & "_Copy.txt")
                    End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Warning")
                    End Try
                    ' Runs whether or not the copy succeeded.
                    RefreshList()
                    RaiseEvent ChangeList()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Raised once per removed file, with the label "BackTest" and the file name including its
    ''' extension.
    ''' </summary>
    Public Event DeleateFileTS(Paths As String, Files As String)
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Try
            listviewItemSelect = Me.ListView1.Items(ListView1.SelectedIndices(0))
            If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini") Then
                If MsgBox("Do you want to delete BackTest " & listviewItemSelect.Text & " ?", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm !") = MsgBoxResult.Yes Then

                    ' The .ini is removed permanently rather than sent to the Recycle Bin, before
                    ' the description is checked.
                    My.Computer.FileSystem.DeleteFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini", _
                                                      FileIO.UIOption.OnlyErrorDialogs, _
                   FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    RaiseEvent DeleateFileTS("BackTest", listviewItemSelect.Text & ".ini")

                    If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt") Then
                        My.Computer.FileSystem.DeleteFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt", _
                                                      FileIO.UIOption.OnlyErrorDialogs, _
                   FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                        RaiseEvent DeleateFileTS("BackTest", listviewItemSelect.Text & ".txt")
                    End If
                    RefreshList()
                    RaiseEvent ChangeList()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Try
            listviewItemSelect = Me.ListView1.Items(ListView1.SelectedIndices(0))
            If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini") Then
                Dim newname As String
                ' InputBox returns an empty string on Cancel, so cancelling and clearing the box
                ' both end the rename.
                newname = InputBox("Enter name for rename.", "Rename ", listviewItemSelect.Text)
                If newname = "" Then Exit Sub
                ' Only "$", "<" and ">" are rejected here, each with its own message; other
                ' characters that are invalid in a path fail later at CopyFile and show the
                ' exception text.
                If InStr(newname, "$") > 0 Then
                    MsgBox("Can not use $ contains in name !", MsgBoxStyle.Exclamation, "Warning")
                    Exit Sub
                End If

                If InStr(newname, "<") > 0 Then
                    MsgBox("Can not use < contains in name !", MsgBoxStyle.Exclamation, "Warning")
                    Exit Sub
                End If

                If InStr(newname, ">") > 0 Then
                    MsgBox("Can not use > contains in name !", MsgBoxStyle.Exclamation, "Warning")
                    Exit Sub
                End If

                Try
                ' Renaming is a copy followed by a delete. CopyFile without overwrite fails if the
                ' new .ini exists, including when the name is unchanged, so the old file is then
                ' kept and nothing is deleted.
                My.Computer.FileSystem.CopyFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini", _
                                                mainchart.pathBackTest & "\" & newname & ".ini")

                My.Computer.FileSystem.DeleteFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".ini", _
                                                      FileIO.UIOption.OnlyErrorDialogs, _
                   FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)

                RaiseEvent DeleateFileTS("BackTest", listviewItemSelect.Text & ".ini")

                '=========copy 
                If My.Computer.FileSystem.FileExists(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt") Then
                    ' Unlike the .ini, the description copy overwrites, so an existing .txt under
                    ' the new name is replaced.
                    My.Computer.FileSystem.CopyFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt", _
                                     mainchart.pathBackTest & "\" & newname & ".txt", True)

                    My.Computer.FileSystem.DeleteFile(mainchart.pathBackTest & "\" & listviewItemSelect.Text & ".txt", _
                                                          FileIO.UIOption.OnlyErrorDialogs, _
                       FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    RaiseEvent DeleateFileTS("BackTest", listviewItemSelect.Text & ".txt")

                End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Warning")
                End Try

                ' Runs after a failed rename too, so the list shows whatever files remain.
                RefreshList()

                RaiseEvent ChangeList()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Event OpenIndicator(strName As String)

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Try
            listviewItemSelect = Me.ListView1.Items(ListView1.SelectedIndices(0))
            ' In dialog mode the form closes after handing over the name; otherwise it stays open.
            If formDialog Then
                RaiseEvent OpenIndicator(listviewItemSelect.Text)
                Me.Close()
                Exit Sub
            End If
            RaiseEvent OpenIndicator(listviewItemSelect.Text)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only one help browser is kept; any earlier one is disposed before a new one is created.
    ''' </summary>
    Private web As WebBrowser
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Try
            If web IsNot Nothing Then web.Dispose()
            web = New WebBrowser
            ' Passing True opens the help path in a separate browser window, so this control is
            ' never added to the form.
            web.Navigate(mainchart.PathHelpBackTest, True)
        Catch ex As Exception

        End Try
    End Sub
End Class
