' WinForms controls of one test run share one message loop: the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs the WinForms message loop on the test thread while a control waits for replies.</summary>
Public Module UiPump

    ''' <summary>Pumps events until the condition holds; False when it still fails after the timeout.</summary>
    Public Function PumpUntil(ByVal fnDone As Func(Of Boolean), Optional ByVal intTimeoutMs As Integer = 15000) As Boolean
        Dim dtEnd As Date = Date.Now.AddMilliseconds(intTimeoutMs)
        Do Until fnDone()
            If Date.Now > dtEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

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

    ''' <summary>A private field of a control (its grid; a WithEvents field is stored as _Name).</summary>
    Public Function PrivateField(Of T)(ByVal oOwner As Object, ByVal strName As String) As T
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim oField = If(oOwner.GetType().GetField(strName, Flags), oOwner.GetType().GetField("_" & strName, Flags))
        Return CType(oField.GetValue(oOwner), T)
    End Function

End Module
