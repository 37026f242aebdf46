Imports System.Threading

''' <summary>The program's replies come back on the test thread's message loop: it is pumped while a test waits.</summary>
Friend Module Pump

    ''' <summary>Pumps Windows Forms events until the condition holds; False after the timeout.</summary>
    Friend Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal intTimeoutMs As Integer = 10000) As Boolean
        Dim dtmEnd As Date = Date.Now.AddMilliseconds(intTimeoutMs)
        While Not condition()
            If Date.Now > dtmEnd Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function

End Module
