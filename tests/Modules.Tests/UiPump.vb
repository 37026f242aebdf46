''' <summary>Answers the message boxes that a control opens while a test drives it.</summary>
Public Module UiPump

    ''' <summary>
    ''' Closes the next message box that the control opens (a modal form) and gives back its caption.
    ''' </summary>
    Public Function CloseNextMessageBox(ByVal actShow As Action) As String
        Dim strText As String = Nothing
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If oForm.Modal Then
                                            strText = oForm.Text
                                            oTimer.Stop()
                                            oForm.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        actShow()
        oTimer.Stop()
        Return strText
    End Function

End Module
