Imports SmartPortal
Imports Xunit

''' <summary>
''' Windows that got their data but drew it wrongly or not at all,
''' each opened from its menu on the program's main window against the stand-in server.
''' </summary>
<Collection("SmartWS")>
Public Class BoardPaintingTests

    Public Sub New(ByVal oServer As ServerFixture)
        MainConfig.WebService = oServer.ServiceUrl
        MainConfig.UserID = "USER"
        MainConfig.TimeoutWS = 10000
        MainConfig.ProtocalVersion = Net.HttpVersion.Version11
        MainConfig.SoapVersion = Web.Services.Protocols.SoapProtocolVersion.Soap11
        ' The start's lists (symbols, sectors ...), empty where the start has not filled them.
        For Each oField As Reflection.FieldInfo In GetType(ModuleController).Assembly.GetType("SmartPortal.mdlMain").GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            If oField.GetValue(Nothing) Is Nothing AndAlso oField.FieldType.IsGenericType AndAlso oField.FieldType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then oField.SetValue(Nothing, Activator.CreateInstance(oField.FieldType))
        Next
    End Sub

    ''' <summary>
    ''' Clicks the menu item of a bought feature and gives back the window it opened, on a shown
    ''' form of its own (the main window is not shown in a test).
    ''' </summary>
    Private Shared Function Open(ByVal strItem As String, ByVal oFeature As FeatureType) As frmMainModule
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        If MainGeneral Is Nothing Then MainGeneral = New clsGeneralSetting
        dictPermission(oFeature) = New clsPermission With {.FeaturesType = oFeature}
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        oMain.CreateControl()
        oMain.CreateBlankTemplate()
        If strItem = "OpenSectorIndex" Then
            ' The sectors of an industry, as a double click on the Industry Index opens them (the
            ' menu asks for a number of empty rows first).
            oMain.OpenSectorIndex("ENERG;BANK")
        Else
            CType(oMain.GetType().GetField("_" & strItem, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oMain), ToolStripItem).PerformClick()
        End If
        Dim oForm As frmMainModule = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Last.Form
        Dim oHost As New Form With {.Width = 1000, .Height = 700, .ShowInTaskbar = False}
        oHost.Controls.Add(oForm)
        oForm.Bounds = New Rectangle(0, 0, 980, 660)
        oHost.Show()
        Return oForm
    End Function

    Private Shared Function FieldOf(ByVal obj As Object, ByVal strName As String) As Object
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim oField As Reflection.FieldInfo = If(obj.GetType().GetField(strName, Flags), obj.GetType().GetField("_" & strName, Flags))
        Return If(oField Is Nothing, obj.GetType().GetProperty(strName).GetValue(obj), oField.GetValue(obj))
    End Function

    ''' <summary>The pixels of the picture box that its paint leaves in another colour than the background.</summary>
    Private Shared Function Painted(ByVal oBox As PictureBox, ByVal oBack As Color) As Integer
        Using oBitmap As New Bitmap(oBox.Width, oBox.Height)
            oBox.DrawToBitmap(oBitmap, New Rectangle(Point.Empty, oBox.Size))
            Dim intCount As Integer
            For x As Integer = 0 To oBitmap.Width - 1 Step 2
                For y As Integer = 0 To oBitmap.Height - 1 Step 2
                    If oBitmap.GetPixel(x, y).ToArgb() <> oBack.ToArgb() Then intCount += 1
                Next
            Next
            Return intCount
        End Using
    End Function

    ''' <summary>A shown control that lies over this one (a sibling above it in its parent or in a parent's), or Nothing.</summary>
    Private Shared Function CoveredBy(ByVal oControl As Control) As Control
        Do While oControl.Parent IsNot Nothing
            Dim oParent As Control = oControl.Parent
            For i As Integer = 0 To oParent.Controls.GetChildIndex(oControl) - 1
                Dim oOther As Control = oParent.Controls(i)
                If oOther.Visible AndAlso oOther.Bounds.IntersectsWith(oControl.Bounds) Then Return oOther
            Next
            oControl = oParent
        Loop
        Return Nothing
    End Function

    <Theory>
    <InlineData("SETToolStripMenuItem", FeatureType.MarketInfo, "oGridList")>
    <InlineData("TFEXToolStripMenuItem6", FeatureType.MarketInfoTFEX, "oGridList")>
    <InlineData("IndustryIndexToolStripMenuItem", FeatureType.IndustryIndex, "oGridList")>
    <InlineData("OpenSectorIndex", FeatureType.SectorIndex, "oGridList")>
    <InlineData("ToolStripMenuItem28", FeatureType.SectorSummary, "oGridList")>
    <InlineData("ForeignIndexToolStripMenuItem", FeatureType.ForeignIndex, "oGridIndex")>
    <InlineData("SectorToolStripMenuItem", FeatureType.ImpactSector, "oGridList")>
    Public Sub AStockGridBoardPaintsTheRowsItGot(ByVal strItem As String, ByVal oFeature As FeatureType, ByVal strGrid As String)
        Dim oForm As frmMainModule = Open(strItem, oFeature)
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = FieldOf(oForm.RefControl, strGrid)
        Assert.True(PumpUntil(Function() oGrid.Columns.Count > 0 AndAlso oGrid.Rows > 0))
        ' The grid paints the columns of its display list only: none, and the box stays background.
        Assert.NotEqual(0, Painted(oGrid.PictureBox, oGrid.BackColor))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub CompareAvgVol5PaintsTheStocksItGot()
        Dim oForm As frmMainModule = Open("VerticalToolStripMenuItem", FeatureType.CompareAvgVol5Vertical)
        Dim oGrid As clsGridList.clsGridList = FieldOf(oForm.RefControl, "oGridVertical")
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 2) <> ""))
        Dim oBox As PictureBox = FieldOf(oForm.RefControl, "PictureBox1")
        ' Refreshed after the data came: what is not painted in the box's Paint is gone.
        Assert.NotEqual(0, Painted(oBox, oBox.BackColor))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub PriceAndFundamentalShowsItsCardReadably()
        Dim oForm As frmMainModule = Open("StockInfoMenuItem", FeatureType.PriceANDFundamental)
        Dim oCard As prjStockInfo.wcStockInfo = oForm.RefControl
        ' The user types a symbol of the list and Enter.
        oCard.ComboBox.Items.Add("PTT")
        oCard.SymbolList = "PTT"
        Dim oGrid As DataGridView = FieldOf(oCard, "gridInfo")
        Assert.True(PumpUntil(Function() CStr(oGrid.Rows(1).Cells(1).Value) = "34.75"))
        For Each oRow As DataGridViewRow In oGrid.Rows
            For Each oCell As DataGridViewCell In oRow.Cells
                Assert.NotEqual(oCell.InheritedStyle.BackColor.ToArgb(), oCell.InheritedStyle.ForeColor.ToArgb())
            Next
        Next
        ' Nothing of the window lies over the card once it is loaded.
        Assert.True(PumpUntil(Function() CoveredBy(oCard) Is Nothing), "covered by " & CoveredBy(oCard)?.Name)
        oForm.Close()
    End Sub

End Class
