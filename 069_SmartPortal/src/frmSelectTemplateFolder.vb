''' <summary>
''' A dialog that lets the user pick one template revision from oTemplateVersions, which the caller
''' fills before the form loads. On load it adds a radio button and a creation label for each
''' revision to pnlRadioButton. The first revision reached while strTemplateVersion is still empty
''' is checked, styled, and its template, config and chart versions are copied into the public
''' string fields. Later clicks go through RadioButton_CheckedChanged to SetSelected, which restyles
''' the buttons and overwrites those fields, so the caller reads them once btnDone closes the dialog
''' with DialogResult.Yes.
''' </summary>
Public Class frmSelectTemplateFolder
#Region "Define Class"
    Public oTemplateVersions As New List(Of clsTemplateRevision)
    Public strTemplateVersion As String = ""
    Public strConfigVersion As String = ""
    Public strChartVersion As String = ""
    ''' <summary>
    ''' Stays False while the buttons are built, so RadioButton_CheckedChanged does nothing until
    ''' loading ends.
    ''' </summary>
    Private bLoaded As Boolean

    ''' <summary>
    ''' Both fonts are made only in the preselect branch, from that button's own font, and
    ''' SetSelected reuses them for every button.
    ''' </summary>
    Private oSelectFont As Font
    Private oNormalFont As Font

    Private oSelectColor As Color = Color.Navy
    Private oCreatedColor As Color = Color.DimGray
#End Region

#Region "Load Form"
    Private Sub frmSelectTemplateFolder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim strVersion As String
            Try
                If MainConfig.BetaVersion <> "" Then
                    strVersion = "Beta Version " & Application.ProductVersion
                Else
                    strVersion = "Version " & Application.ProductVersion

                End If
                Me.Text = "Contoso StockPickUp" & GetApplicationSpecialName() & " (" & strVersion.Trim & ") - Select template for first time"
                Me.lblDescription.Text = "Please select template folder for using with new Contoso StockPickUp" & GetApplicationSpecialName() & " (" & strVersion.Trim & ")."
                InitialTemplateFolder()

            Catch ex As Exception

            End Try

        Finally
            ' Set in Finally so selection handling is switched on even when building the list
            ' throws.
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' Example: "Tpl_Beta_2_1_5" splits to Lst(1) = "2_1_5", giving "Template (Beta Version
    ''' 2.1.5)". Any text after a second "_Beta_" is dropped.
    ''' </summary>
    Private Function InitialDisplayName(ByVal strTemplate As String) As String
        Dim strResult As String = ""
        Try
            ' InStr compares text without case, but Split is case-sensitive, so "_beta_" passes
            ' here and then Lst(1) is out of range; the Catch then returns the raw name.
            If InStr(strTemplate, "_Beta_", CompareMethod.Text) > 0 Then
                Dim Lst() As String = Split(strTemplate, "_Beta_")
                Dim strVersion As String = Lst(1)
                strVersion = strVersion.Replace("_", ".").Trim
                strResult = "Template (Beta Version " & strVersion & ")"
            Else
                strResult = "Template (Release Version)"
            End If

        Catch ex As Exception
            strResult = strTemplate
        End Try
        Return strResult
    End Function
    Private Sub InitialTemplateFolder()
        Try

            ' Layout in pixels: left margin, first row's top, and the x position of the
            ' creation-label column.
            Dim intLeft As Integer = 15
            Dim intTop As Integer = 14
            Dim intCreated As Integer = 246

            If oTemplateVersions.Count > 0 Then
                For Each oTemplateRevision As clsTemplateRevision In oTemplateVersions
                    Dim oRadioButton As New RadioButton
                    With oRadioButton
                        .AutoSize = True
                        .Dock = DockStyle.None
                        .Location = New System.Drawing.Point(intLeft, intTop)

                        .Name = "rd" & oTemplateRevision.strTemplateVersion
                        .Size = New Size(102, 17)
                        ' The label is added before its radio button, so this counts both controls
                        ' and gives 0, 2, 4 for successive rows.
                        .TabIndex = pnlRadioButton.Controls.Count
                        .TabStop = True
                        .Text = InitialDisplayName(oTemplateRevision.strTemplateVersion)
                        ' SetSelected reads the versions back from this Tag.
                        .Tag = oTemplateRevision
                        .UseVisualStyleBackColor = True
                        ' Only a still-empty strTemplateVersion triggers preselection, so a value
                        ' set by the caller before load means no button starts checked.
                        If strTemplateVersion = "" Then
                            strChartVersion = oTemplateRevision.strChartVersion
                            strConfigVersion = oTemplateRevision.strConfigVersion
                            strTemplateVersion = oTemplateRevision.strTemplateVersion

                            oSelectFont = New Font(oRadioButton.Font.Name, oRadioButton.Font.Size, FontStyle.Bold)
                            oNormalFont = New Font(oRadioButton.Font.Name, oRadioButton.Font.Size, FontStyle.Regular)
                            oRadioButton.Checked = True
                            oRadioButton.Font = oSelectFont
                            oRadioButton.ForeColor = oSelectColor
                        End If
                    End With
                    ' Attached after Checked is set above, so the preselection raises no handler
                    ' call.
                    AddHandler oRadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
                    Dim oLabel As New Label
                    With oLabel
                        .Font = New Font(oRadioButton.Font.Name, 7, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                        .ForeColor = oCreatedColor
                        ' CDate parses strCreateTime with the current culture. A value it cannot
                        ' parse is shown as given.
                        If IsDate(oTemplateRevision.strCreateTime) Then
                            ' Text has the form "Created. dd Mon yyyy, HH:mm", with the month
                            ' taken from GetMonthName rather than from the culture.
                            .Text = "Created. " & CDate(oTemplateRevision.strCreateTime).ToString("dd") & " " & GetMonthName(CDate(oTemplateRevision.strCreateTime).Month) & " " & CDate(oTemplateRevision.strCreateTime).Year & ", " & CDate(oTemplateRevision.strCreateTime).ToString("HH:mm")
                        Else
                            .Text = "Created. " & oTemplateRevision.strCreateTime
                        End If
                        .AutoSize = True
                        .Name = "lbl" & oTemplateRevision.strTemplateVersion
                        .Location = New System.Drawing.Point(intCreated, intTop + 1)

                    End With

                    pnlRadioButton.Controls.Add(oLabel)
                    pnlRadioButton.Controls.Add(oRadioButton)
                    ' Rows are 30 pixels apart: tops 14, 44, 74 and so on.
                    intTop = intTop + 30
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string for any value outside 1 to 12.
    ''' </summary>
    Private Function GetMonthName(ByVal intMonth As Integer) As String
        Dim strResult As String = ""
        Try
            Select Case intMonth
                Case 1
                    strResult = "Jan"
                Case 2
                    strResult = "Feb"
                Case 3
                    strResult = "Mar"
                Case 4
                    strResult = "Apr"
                Case 5
                    strResult = "May"
                Case 6
                    strResult = "Jun"
                Case 7
                    strResult = "Jul"
                Case 8
                    strResult = "Aug"
                Case 9
                    strResult = "Sep"
                Case 10
                    strResult = "Oct"
                Case 11
                    strResult = "Nov"
                Case 12
                    strResult = "Dec"
            End Select
        Catch ex As Exception

        End Try
        Return strResult
    End Function
    ''' <summary>
    ''' Only RadioButton controls are touched; the labels in the same panel are skipped by the type
    ''' test.
    ''' </summary>
    Private Sub SetSelected(ByVal sender As Object)
        Try
            For Each obj As Object In pnlRadioButton.Controls

                If TypeOf obj Is RadioButton Then
                    ' Checked is never read, so whichever button raised the last event ends up
                    ' bold and supplies the stored versions.
                    If obj.Equals(sender) Then
                        CType(obj, RadioButton).Font = oSelectFont
                        CType(obj, RadioButton).ForeColor = oSelectColor
                        strTemplateVersion = CType(CType(obj, RadioButton).Tag, clsTemplateRevision).strTemplateVersion
                        strChartVersion = CType(CType(obj, RadioButton).Tag, clsTemplateRevision).strChartVersion
                        strConfigVersion = CType(CType(obj, RadioButton).Tag, clsTemplateRevision).strConfigVersion
                    Else
                        CType(obj, RadioButton).Font = oNormalFont
                        CType(obj, RadioButton).ForeColor = System.Drawing.Color.Black
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' CheckedChanged fires both for the button being unchecked and for the one being
            ' checked; each call passes its own sender on.
            If Not bLoaded Then Exit Sub
            SetSelected(sender)
        Catch ex As Exception

        End Try
    End Sub
#End Region


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Setting DialogResult closes a modally shown form; the caller then reads
        ' strTemplateVersion, strConfigVersion and strChartVersion.
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub frmSelectTemplateFolder_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ListButtons.Clear()
        ' Focus starts on Done so the preselected template can be accepted straight away.
        btnDone.Focus()
    End Sub
End Class
