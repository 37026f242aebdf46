Imports System.Reflection
Imports System.Threading

' Windows Forms under Mono serves one test thread at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a hosted control the way its 069 window does on the test thread: the control gets a
''' handle, and Windows Forms events are pumped while its web-service reply is awaited.
''' </summary>
Public Module ControlDriver

    ''' <summary>Pumps events until the condition holds; False after the timeout.</summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal intTimeoutMs As Integer = 15000) As Boolean
        Dim dtmEnd As Date = Date.Now.AddMilliseconds(intTimeoutMs)
        While Not condition()
            If Date.Now > dtmEnd Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Application.DoEvents()
        Return True
    End Function

    ''' <summary>A private field of the control, such as its grid (WithEvents ones too).</summary>
    Public Function FieldOf(ByVal obj As Object, ByVal strName As String) As Object
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim oField As FieldInfo = obj.GetType().GetField(strName, Flags)
        If oField Is Nothing Then oField = obj.GetType().GetField("_" & strName, Flags)
        Return oField.GetValue(obj)
    End Function

    ''' <summary>A host form of the size the MDI child gives it, holding the control docked.</summary>
    Public Function Host(ByVal oControl As Control) As Form
        ' The web-service replies come back on this thread's message loop, as on the program's.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim oForm As New Form With {.Width = 900, .Height = 600, .ShowInTaskbar = False}
        oControl.Dock = DockStyle.Fill
        oForm.Controls.Add(oControl)
        oForm.Show()
        Return oForm
    End Function

    ''' <summary>
    ''' The control at the size of a module window, with its handle, as the host's AddControl
    ''' leaves it before the window is shown.
    ''' </summary>
    Public Sub HostUnshown(ByVal oControl As Control)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        oControl.Size = New Size(900, 600)
        oControl.CreateControl()
    End Sub

    ''' <summary>A right mouse press on the control at a point, as Windows Forms delivers it.</summary>
    Public Sub RightPress(ByVal oControl As Control, ByVal oPoint As Point)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oControl, {New MouseEventArgs(MouseButtons.Right, 1, oPoint.X, oPoint.Y, 0)})
    End Sub

    ''' <summary>A right mouse press in the middle of a grid's cell.</summary>
    Public Sub RightPress(ByVal oGrid As DataGridView, ByVal intRow As Integer, ByVal intCol As Integer)
        Dim r As Rectangle = oGrid.GetCellDisplayRectangle(intCol, intRow, False)
        RightPress(oGrid, New Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2))
    End Sub

End Module
