Imports SmartPortal
Imports Xunit

''' <summary>
''' A board's page renamed as a user renames it, on the screen: a double-click on
''' the page button, the name typed and Return.
''' </summary>
<Collection("SmartWS")>
Public Class PageRenameTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>Price SET Normal's page 1 renamed MYFAV: the button reads MYFAV, the page keeps the name, and the window paints without an error.</summary>
    <Fact>
    Public Sub APageRenamedOnTheScreenTakesItsName()
        Dim oWindow As PriceSET = CType(ModuleWindowTests.Open(FeatureType.PriceNormal, "").Form, PriceSET)
        ' On the screen, in the main window's client area and clear of the other windows the test display shows.
        oWindow.Bounds = New Rectangle(oWindow.Parent.PointToClient(New Point(400, 520)), New Size(800, 300))
        Assert.True(PumpUntil(Function() oWindow.wcPriceSET1.FlagGetWs), ModuleWindowTests.Logs())
        Dim oPage As ToolStripButton = oWindow.ToolStripPrice.Items.OfType(Of ToolStripButton)().First()
        Dim ptPage As Point = oWindow.ToolStripPrice.PointToScreen(New Point(oPage.Bounds.X + oPage.Width \ 2, oPage.Bounds.Y + oPage.Height \ 2))
        ' An exception in a window's message (its paint) comes to Application.ThreadException, where the program's start ends the program.
        Dim lstErrors As New List(Of Exception)
        Dim oOnError As New Threading.ThreadExceptionEventHandler(Sub(o, e) lstErrors.Add(e.Exception))
        AddHandler Application.ThreadException, oOnError
        Try
            WindowDragWebViewAndIRTests.Mouse("mousemove " & ptPage.X & " " & ptPage.Y & " click --repeat 2 --delay 100 1")
            WindowDragWebViewAndIRTests.Mouse("key End BackSpace BackSpace BackSpace")
            WindowDragWebViewAndIRTests.Mouse("type MYFAV")
            WindowDragWebViewAndIRTests.Mouse("key Return")
            oWindow.Refresh()
        Finally
            RemoveHandler Application.ThreadException, oOnError
        End Try
        Assert.Empty(lstErrors)
        Assert.Equal("MYFAV", oPage.Text)
        Assert.Equal("MYFAV", oWindow.Controller.Pages(0).TextName)
    End Sub

End Class
