' Keeps one theme's colors, plus two toolbar render modes, as a settings object that can both be
' saved and be edited in a property grid. Each color is stored twice over. A public String field
' holds ColorTranslator HTML text, and that field is what XML serialization writes. A Color
' property marked XmlIgnore converts that text on every get and set, and its Category, DisplayName
' and Description attributes are what a grid uses to group and label it. Editing a property
' rewrites its string field at once, and loading fills the fields directly, so the properties see
' loaded values with no extra step.
Imports System.ComponentModel
Imports TorneRel.Libraries.Serialization
Imports System.Xml.Serialization

''' <summary>
''' The public fields declared here hold all the state this class adds; the properties keep nothing
''' of their own beyond those fields, and the Filename member of SerializeProvider is re-declared
''' near the end.
''' </summary>
Public Class clsColorSetting
    Inherits SerializeProvider
    ''' <summary>
    ''' This is the theme label, saved with the colors. It is a public field without XmlIgnore, so
    ''' it goes into the XML. Grids list only properties, so it does not appear there.
    ''' </summary>
    Public NameOfTheme As String = "default"
    ''' <summary>
    ''' This image name is kept as plain text next to the theme, and nothing in this class reads it.
    ''' </summary>
    Public ImageName As String = ""
    ''' <summary>
    ''' Because of XmlIgnore it is never written to the XML, so a loaded object holds its
    ''' initializer value False. Browsable(False) keeps it off grids. Clone copies its current value
    ''' into the new object.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> <System.ComponentModel.Browsable(False)> Public doChangeAllTemplate As Boolean = False
    ''' <summary>
    ''' It has no XmlIgnore, so it is written to the XML. If the element is missing when loading,
    ''' the field keeps its initializer value of 0.
    ''' </summary>
    <Browsable(False)> Public SizeControl As Integer = 0

#Region "Menu Bar"
    ''' <summary>
    ''' Storage pattern used throughout: the text form of the color is the value that gets
    ''' serialized, and the typed property converts it. ToHtml on a named color such as Color.Black
    ''' returns its name, so stored values mix names and #RRGGBB strings, and FromHtml reads both.
    ''' </summary>
    Public MenuBarBackColor As String = ColorTranslator.ToHtml(SystemColors.MenuBar)
    Public MenuBarForeColor As String = ColorTranslator.ToHtml(Color.Black)
    ''' <summary>
    ''' It is public despite the leading underscore because XML serialization writes only public
    ''' members. The element name follows the field name, so renaming any of these fields leaves the
    ''' values in older files unread and the field at its default.
    ''' </summary>
    Public _MenuBarHoverColor As String = ColorTranslator.ToHtml(Color.LightCyan)


    ''' <summary>
    ''' Category groups the entry in a grid, DisplayName labels it and Description fills the help
    ''' pane. XmlIgnore stops the Color from being serialized a second time next to its string
    ''' field.
    ''' </summary>
    <Category("Menu Bar"), DisplayName("MenuBar Hover Color"), Description("MenuBar Hover Color"), Xml.Serialization.XmlIgnore()>
    Public Property MenuBarHoverColor() As Color
        Get
            ' The stored text is parsed on every read, so a direct change to the field shows up at
            ' once. Text that FromHtml cannot parse makes this getter throw; no fallback color is
            ' returned.
            Return ColorTranslator.FromHtml(_MenuBarHoverColor)
        End Get
        Set(ByVal Value As Color)
            ' Alpha is lost on write. Color.FromArgb(128, 18, 52, 86) is stored as #123456 and
            ' reads back with alpha 255. A named color such as LightCyan is stored as its name.
            _MenuBarHoverColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
    <Category("Menu Bar"), DisplayName("MenuBar BackGround Color"), Description("MenuBar BackGround Color"), Xml.Serialization.XmlIgnore()>
    Public Property MenuBarBgColor() As Color
        Get
            ' The property and field names differ here. The XML element is MenuBarBackColor, while
            ' the grid shows MenuBar BackGround Color.
            Return ColorTranslator.FromHtml(MenuBarBackColor)
        End Get
        Set(ByVal Value As Color)
            MenuBarBackColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Menu Bar"), DisplayName("MenuBar FontColor"), Description("MenuBar Font Color"), Xml.Serialization.XmlIgnore()>
    Public Property MenuBarFontColor() As Color
        Get
            ' Each read returns a new Color value, so changing what came back has no effect until
            ' it is assigned through the setter.
            Return ColorTranslator.FromHtml(MenuBarForeColor)
        End Get
        Set(ByVal Value As Color)
            MenuBarForeColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' It is declared after the three menu bar properties but belongs to their group. Its ToHtml
    ''' default runs when each instance is constructed.
    ''' </summary>
    Public DropDownMenuBarBackColor As String = ColorTranslator.ToHtml(SystemColors.MenuBar)

    <Category("Menu Bar"), DisplayName("Dropdown MenuBar BackGroundColor"), Description("Dropdown MenuBar BackGround Color"), Xml.Serialization.XmlIgnore()>
    Public Property DropDownMenuBarBg() As Color
        Get
            ' Same parse-on-read conversion as the other menu bar entries, feeding the Dropdown
            ' MenuBar BackGroundColor grid entry.
            Return ColorTranslator.FromHtml(DropDownMenuBarBackColor)
        End Get
        Set(ByVal Value As Color)
            DropDownMenuBarBackColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region


    
#Region "Appearance"
    ''' <summary>
    ''' A new object already holds a mix of forms: BgColor starts as the name Black, while most
    ''' fields next to it start as #RRGGBB literals.
    ''' </summary>
    Public BgColor As String = ColorTranslator.ToHtml(Color.Black)
    ''' <summary>
    ''' Up reads this back as R 0, G 255, B 0 with full alpha.
    ''' </summary>
    Public UpColor As String = "#00FF00"
    Public DownColor As String = "#FF0000"
    Public NoChgColor As String = "#FFF700"
    Public CeilingColor As String = "#00FFFF"
    Public FloorColor As String = "#FF00FF"
    Public VolumeColor As String = "#FFFFFF"
    ''' <summary>
    ''' Starts as the name DarkGray, because ToHtml is given a named color, and stays a name until a
    ''' custom color is assigned.
    ''' </summary>
    Public FlashColor As String = ColorTranslator.ToHtml(Color.DarkGray)
    Public ValueColor As String = "#FFFFFF"
    Public NormalColor As String = "#FFF700"
    ''' <summary>
    ''' #FAA500 parses to R 250, G 165, B 0.
    ''' </summary>
    Public BuyColor As String = "#FAA500"
    ''' <summary>
    ''' #A48BE1 parses to R 164, G 139, B 225.
    ''' </summary>
    Public SellColor As String = "#A48BE1"
    Public POpenColor As String = "#FFFFFF"
    Public AvgColor As String = "#FFFFFF"
    Public PrevColor As String = "#FFFF00"
    Public PremiumColor As String = "#FF00FF"
    Public DateTimeColor As String = "#FFFFFF"
    ''' <summary>
    ''' #252525 gives 37 in each channel. The Grid property exposes it under the label Border Color.
    ''' </summary>
    Public GridColor As String = "#252525"
    ''' <summary>
    ''' It starts with the same text as ATMLineBgColor, #051F4E (R 5, G 31, B 78), but the two
    ''' fields are separate and change independently.
    ''' </summary>
    Public HilightPOColor As String = "#051F4E"

    ''' <summary>
    ''' It is grouped under Appearance although its field sits among the data colors. Grid grouping
    ''' follows only the Category string, not the region.
    ''' </summary>
    <Category("Appearance"), DisplayName("Hilight PO Color"), Description("Hilight PO Color"), Xml.Serialization.XmlIgnore()>
    Public Property HilightPO() As Color
        Get
            Return ColorTranslator.FromHtml(HilightPOColor)
        End Get
        Set(ByVal Value As Color)
            HilightPOColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' A grid edit of Bg rewrites BgColor, which changes what XML serialization writes for that
    ''' element.
    ''' </summary>
    <Category("Appearance"), DisplayName("BackGround Color"), Description("Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property Bg() As Color
        Get
            Return ColorTranslator.FromHtml(BgColor)
        End Get
        Set(ByVal Value As Color)
            BgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Flash Color"), Description("Flash Color"), Xml.Serialization.XmlIgnore()>
    Public Property Flash() As Color
        Get
            Return ColorTranslator.FromHtml(FlashColor)
        End Get
        Set(ByVal Value As Color)
            FlashColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' The change colors from here down to DateTime carry the Category Data, so the grid lists them
    ''' apart from the Appearance entries in the same region.
    ''' </summary>
    <Category("Data"), DisplayName("Change Up Color"), Description("Change Up Color"), Xml.Serialization.XmlIgnore()>
    Public Property Up() As Color
        Get
            ' A Color parsed from hex is not a named color, so = reports it unequal to the named
            ' Color with the same ARGB. For example, the #00FF00 result differs from Color.Lime.
            ' Compare ToArgb values when checking colors from these getters.
            Return ColorTranslator.FromHtml(UpColor)
        End Get
        Set(ByVal Value As Color)
            UpColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Change Down Color"), Description("Change Down Color"), Xml.Serialization.XmlIgnore()>
    Public Property Down() As Color
        Get
            Return ColorTranslator.FromHtml(DownColor)
        End Get
        Set(ByVal Value As Color)
            DownColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("No Change Color"), Description("No Change Color"), Xml.Serialization.XmlIgnore()>
    Public Property NoChg() As Color
        Get
            Return ColorTranslator.FromHtml(NoChgColor)
        End Get
        Set(ByVal Value As Color)
            NoChgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Ceiling Color"), Description("Ceiling Color"), Xml.Serialization.XmlIgnore()>
    Public Property Ceiling() As Color
        Get
            Return ColorTranslator.FromHtml(CeilingColor)
        End Get
        Set(ByVal Value As Color)
            CeilingColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Floor Color"), Description("Floor Color"), Xml.Serialization.XmlIgnore()>
    Public Property Floor() As Color
        Get
            Return ColorTranslator.FromHtml(FloorColor)
        End Get
        Set(ByVal Value As Color)
            FloorColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Volume Color"), Description("Volume Color"), Xml.Serialization.XmlIgnore()>
    Public Property Volume() As Color
        Get
            Return ColorTranslator.FromHtml(VolumeColor)
        End Get
        Set(ByVal Value As Color)
            VolumeColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Value Color"), Description("Value Color"), Xml.Serialization.XmlIgnore()>
    Public Property Value() As Color
        Get
            Return ColorTranslator.FromHtml(ValueColor)
        End Get
        Set(ByVal Value As Color)
            ' Inside this setter the name Value binds to the Color parameter, not to the property.
            ' This line therefore stores the incoming color and does not call the getter.
            ValueColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Normal Color"), Description("Normal Color"), Xml.Serialization.XmlIgnore()>
    Public Property Normal() As Color
        Get
            Return ColorTranslator.FromHtml(NormalColor)
        End Get
        Set(ByVal Value As Color)
            NormalColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Buy Color"), Description("Buy Color"), Xml.Serialization.XmlIgnore()>
    Public Property Buy() As Color
        Get
            Return ColorTranslator.FromHtml(BuyColor)
        End Get
        Set(ByVal Value As Color)
            BuyColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Sell Color"), Description("Sell Color"), Xml.Serialization.XmlIgnore()>
    Public Property Sell() As Color
        Get
            Return ColorTranslator.FromHtml(SellColor)
        End Get
        Set(ByVal Value As Color)
            SellColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Pre Open Color"), Description("Pre Open Color"), Xml.Serialization.XmlIgnore()>
    Public Property POpen() As Color
        Get
            Return ColorTranslator.FromHtml(POpenColor)
        End Get
        Set(ByVal Value As Color)
            POpenColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Average Color"), Description("Average Color"), Xml.Serialization.XmlIgnore()>
    Public Property Avg() As Color
        Get
            Return ColorTranslator.FromHtml(AvgColor)
        End Get
        Set(ByVal Value As Color)
            AvgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Prev Color"), Description("Prev Color"), Xml.Serialization.XmlIgnore()>
    Public Property Prev() As Color
        Get
            Return ColorTranslator.FromHtml(PrevColor)
        End Get
        Set(ByVal Value As Color)
            PrevColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Data"), DisplayName("Premium Color"), Description("Premium Color"), Xml.Serialization.XmlIgnore()>
    Public Property Premium() As Color
        Get
            Return ColorTranslator.FromHtml(PremiumColor)
        End Get
        Set(ByVal Value As Color)
            PremiumColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' The brackets mark DateTime as an identifier. Inside this class an unqualified DateTime binds
    ''' to this property, so code here that needs the date type must write System.DateTime.
    ''' </summary>
    <Category("Data"), DisplayName("Date and Time Color"), Description("Date and Time Color"), Xml.Serialization.XmlIgnore()>
    Public Property [DateTime]() As Color
        Get
            Return ColorTranslator.FromHtml(DateTimeColor)
        End Get
        Set(ByVal Value As Color)
            DateTimeColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' Named Grid in code, labelled Border Color in the grid and stored in GridColor; all three
    ''' names refer to one value.
    ''' </summary>
    <Category("Appearance"), DisplayName("Border Color"), Description("Border Color"), Xml.Serialization.XmlIgnore()>
    Public Property Grid() As Color
        Get
            Return ColorTranslator.FromHtml(GridColor)
        End Get
        Set(ByVal Value As Color)
            GridColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "Index"
    ''' <summary>
    ''' Both index bar fields default from named colors, so they are stored as Black and Yellow
    ''' until edited.
    ''' </summary>
    Public IndexBarColor As String = ColorTranslator.ToHtml(Color.Black)
    Public IndexSelectFontColor As String = ColorTranslator.ToHtml(Color.Yellow)

    ''' <summary>
    ''' The Category text ends with a space. Grid grouping matches the exact string, so a property
    ''' must repeat that trailing space to join this group.
    ''' </summary>
    <Category("Index Bar "), DisplayName("IndexBar BackGround Color"), Description("IndexBar BackGround Color"), Xml.Serialization.XmlIgnore()>
    Public Property IndexBar() As Color
        Get
            Return ColorTranslator.FromHtml(IndexBarColor)
        End Get
        Set(ByVal Value As Color)
            IndexBarColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Index Bar "), DisplayName("IndexBar Font Color"), Description("IndexBar Font Color"), Xml.Serialization.XmlIgnore()>
    Public Property IndexSelectFont() As Color
        Get
            Return ColorTranslator.FromHtml(IndexSelectFontColor)
        End Get
        Set(ByVal Value As Color)
            IndexSelectFontColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "NEWS"
    ''' <summary>
    ''' #FDCD68 parses to R 253, G 205, B 104. HotNewsColor starts as the name Red.
    ''' </summary>
    Public FontNewsColor As String = "#FDCD68"
    Public HotNewsColor As String = ColorTranslator.ToHtml(Color.Red)

    <Category("News"), DisplayName("Font News Color"), Description("Font News Color"), Xml.Serialization.XmlIgnore()>
    Public Property FontNews() As Color
        Get
            Return ColorTranslator.FromHtml(FontNewsColor)
        End Get
        Set(ByVal Value As Color)
            FontNewsColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("News"), DisplayName("Font HotNews Color"), Description("Font HotNews Color"), Xml.Serialization.XmlIgnore()>
    Public Property HotNews() As Color
        Get
            Return ColorTranslator.FromHtml(HotNewsColor)
        End Get
        Set(ByVal Value As Color)
            HotNewsColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "Window Form"
    ''' <summary>
    ''' These fields start from SystemColors caption values and white. The underscore names are what
    ''' appear in the XML, while the grid labels come from each property's DisplayName.
    ''' </summary>
    Public _ActiveFormColor As String = ColorTranslator.ToHtml(SystemColors.ActiveCaption)
    Public _DeactiveFormColor As String = ColorTranslator.ToHtml(SystemColors.InactiveCaption)
    Public _TitleFontColor As String = ColorTranslator.ToHtml(SystemColors.ActiveCaptionText)
    Public _BorderFormColor As String = ColorTranslator.ToHtml(Color.White)

    Public _BgColorToolStrip As String = ColorTranslator.ToHtml(SystemColors.Control)
    Public _FontColorToolStrip As String = ColorTranslator.ToHtml(Color.Black)
    Public _BgColorComboBox As String = ColorTranslator.ToHtml(Color.White)
    Public _FontColorComboBox As String = ColorTranslator.ToHtml(Color.Black)
    Public _BgColorTextBox As String = ColorTranslator.ToHtml(Color.White)
    Public _FontColorTextBox As String = ColorTranslator.ToHtml(Color.Black)
    ''' <summary>
    ''' The property names here are the field names without the underscore, so each pair is easy to
    ''' trace between the grid and the saved file.
    ''' </summary>
    <Category("Window Form"), DisplayName("Active Form Color"), Description("Active Form Color"), Xml.Serialization.XmlIgnore()>
    Public Property ActiveFormColor() As Color
        Get
            Return ColorTranslator.FromHtml(_ActiveFormColor)
        End Get
        Set(ByVal Value As Color)
            _ActiveFormColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("Title Font Color"), Description("Title Font Color"), Xml.Serialization.XmlIgnore()>
    Public Property TitleFontColor() As Color
        Get
            Return ColorTranslator.FromHtml(_TitleFontColor)
        End Get
        Set(ByVal Value As Color)
            _TitleFontColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("Border Form Color"), Description("Border Form Color"), Xml.Serialization.XmlIgnore()>
    Public Property BorderFormColor() As Color
        Get
            Return ColorTranslator.FromHtml(_BorderFormColor)
        End Get
        Set(ByVal Value As Color)
            _BorderFormColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' The grid label reads Deactive Form Color while the help text reads Deactive Color. Both are
    ''' display strings only and do not affect saving.
    ''' </summary>
    <Category("Window Form"), DisplayName("Deactive Form Color"), Description("Deactive Color"), Xml.Serialization.XmlIgnore()>
    Public Property DeActiveFormColor() As Color
        Get
            Return ColorTranslator.FromHtml(_DeactiveFormColor)
        End Get
        Set(ByVal Value As Color)
            _DeactiveFormColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("ToolStrip BackGround"), Description("BackGround Color ToolStrip"), Xml.Serialization.XmlIgnore()>
    Public Property BgColorToolStrip() As Color
        Get
            Return ColorTranslator.FromHtml(_BgColorToolStrip)
        End Get
        Set(ByVal Value As Color)
            _BgColorToolStrip = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("ToolStrip Font"), Description("Font Color ToolStrip"), Xml.Serialization.XmlIgnore()>
    Public Property FontColorToolStrip() As Color
        Get
            Return ColorTranslator.FromHtml(_FontColorToolStrip)
        End Get
        Set(ByVal Value As Color)
            _FontColorToolStrip = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("ComboBox BackGround"), Description("BackGround Color ComboBox"), Xml.Serialization.XmlIgnore()>
    Public Property BgColorComboBox() As Color
        Get
            Return ColorTranslator.FromHtml(_BgColorComboBox)
        End Get
        Set(ByVal Value As Color)
            _BgColorComboBox = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("ComboBox Font"), Description("Font Color ComboBox"), Xml.Serialization.XmlIgnore()>
    Public Property FontColorComboBox() As Color
        Get
            Return ColorTranslator.FromHtml(_FontColorComboBox)
        End Get
        Set(ByVal Value As Color)
            _FontColorComboBox = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("TextBox BackGround"), Description("BackGround Color TextBox"), Xml.Serialization.XmlIgnore()>
    Public Property BgColorTextBox() As Color
        Get
            Return ColorTranslator.FromHtml(_BgColorTextBox)
        End Get
        Set(ByVal Value As Color)
            _BgColorTextBox = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Window Form"), DisplayName("TextBox Font"), Description("Font Color TextBox"), Xml.Serialization.XmlIgnore()>
    Public Property FontColorTextBox() As Color
        Get
            Return ColorTranslator.FromHtml(_FontColorTextBox)
        End Get
        Set(ByVal Value As Color)
            _FontColorTextBox = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' Enum fields are serialized by member name, for example System. If the XML holds a name that
    ''' ToolStripRenderMode lacks, deserialization fails rather than falling back to the default.
    ''' </summary>
    Public _RenderModeMain As ToolStripRenderMode = ToolStripRenderMode.System
    Public _RenderModeClient As ToolStripRenderMode = ToolStripRenderMode.System

    ''' <summary>
    ''' Unlike the colors, these two properties pass the enum through unchanged. They still carry
    ''' XmlIgnore, so only the underscore fields are saved.
    ''' </summary>
    <Category("Render Mode"), DisplayName("Render Main"), Description("Render Graphic High Performance"), Xml.Serialization.XmlIgnore()>
    Public Property RenderModeMain() As ToolStripRenderMode
        Get
            Return _RenderModeMain
        End Get
        Set(ByVal Value As ToolStripRenderMode)
            _RenderModeMain = Value
        End Set
    End Property
    <Category("Render Mode"), DisplayName("Render Window"), Description("Render Graphic High Performance"), Xml.Serialization.XmlIgnore()>
    Public Property RenderModeClient() As ToolStripRenderMode
        Get
            Return _RenderModeClient
        End Get
        Set(ByVal Value As ToolStripRenderMode)
            _RenderModeClient = Value
        End Set
    End Property

    ''' <summary>
    ''' The field is _ToolBarBackGroundColor but its property is ToolBarMainBackGroundColor. Search
    ''' by the field name when tracing saved values and by the property name when tracing the grid.
    ''' </summary>
    Public _ToolBarBackGroundColor As String = ColorTranslator.ToHtml(SystemColors.Control)
    Public _MdiBackgroundColor As String = ColorTranslator.ToHtml(Color.Black)

    ''' <summary>
    ''' This is the Main Form category. Its property and field share a name apart from the
    ''' underscore, and the default is stored as the name Black.
    ''' </summary>
    <Category("Main Form"), DisplayName("Main Form BackGround Color"), Description("Main Form BackGround Color"), Xml.Serialization.XmlIgnore()>
    Public Property MdiBackgroundColor() As Color
        Get
            Return ColorTranslator.FromHtml(_MdiBackgroundColor)
        End Get
        Set(ByVal Value As Color)
            _MdiBackgroundColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Main Form"), DisplayName("ToolBar Main BackGround Color"), Description("ToolBar Main BackGround Color"), Xml.Serialization.XmlIgnore()>
    Public Property ToolBarMainBackGroundColor() As Color
        Get
            Return ColorTranslator.FromHtml(_ToolBarBackGroundColor)
        End Get
        Set(ByVal Value As Color)
            _ToolBarBackGroundColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "Header Bar Color"
    ''' <summary>
    ''' Header defaults come from named colors, so a new object stores Blue, DimGray, Crimson,
    ''' White, Yellow, Chocolate and DarkKhaki as names, not hex.
    ''' </summary>
    Public HeaderBgColor As String = ColorTranslator.ToHtml(Color.Blue)
    Public SubHeaderBgColor As String = ColorTranslator.ToHtml(Color.DimGray)
    Public SortHeaderBgColor As String = ColorTranslator.ToHtml(Color.Crimson)
    Public FontHeaderColor As String = ColorTranslator.ToHtml(Color.White)
    Public FontRemarkColor As String = ColorTranslator.ToHtml(Color.Yellow)
    Public HighLightColor As String = ColorTranslator.ToHtml(Color.Chocolate)
    Public TitleBgColor As String = ColorTranslator.ToHtml(Color.DarkKhaki)

    ''' <summary>
    ''' The header properties join the Appearance group alongside Bg, Flash and Grid, although they
    ''' are declared in a separate region.
    ''' </summary>
    <Category("Appearance"), DisplayName("Header Background Color"), Description("Header Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property HeaderBg() As Color
        Get
            Return ColorTranslator.FromHtml(HeaderBgColor)
        End Get
        Set(ByVal Value As Color)
            HeaderBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Sub Header Background Color"), Description("Sub Header Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property SubHeaderBg() As Color
        Get
            Return ColorTranslator.FromHtml(SubHeaderBgColor)
        End Get
        Set(ByVal Value As Color)
            SubHeaderBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Sort Header Background Color"), Description("Sort Header Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property SortHeaderBg() As Color
        Get
            Return ColorTranslator.FromHtml(SortHeaderBgColor)
        End Get
        Set(ByVal Value As Color)
            SortHeaderBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Font Header Color"), Description("Font Header Color"), Xml.Serialization.XmlIgnore()>
    Public Property FontHeader() As Color
        Get
            Return ColorTranslator.FromHtml(FontHeaderColor)
        End Get
        Set(ByVal Value As Color)
            FontHeaderColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Font Remark Color"), Description("Font Remark Color"), Xml.Serialization.XmlIgnore()>
    Public Property FontRemark() As Color
        Get
            Return ColorTranslator.FromHtml(FontRemarkColor)
        End Get
        Set(ByVal Value As Color)
            FontRemarkColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("HighLight Color"), Description("HighLight Color"), Xml.Serialization.XmlIgnore()>
    Public Property HighLight() As Color
        Get
            Return ColorTranslator.FromHtml(HighLightColor)
        End Get
        Set(ByVal Value As Color)
            HighLightColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Appearance"), DisplayName("Title Background Color"), Description("Title Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property TitleBg() As Color
        Get
            Return ColorTranslator.FromHtml(TitleBgColor)
        End Get
        Set(ByVal Value As Color)
            TitleBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "OPTIONS"
    ''' <summary>
    ''' #85ADF8 parses to R 133, G 173, B 248. ITMBBgColor #000000 and OTMBBgColor #3B3B3B (59 per
    ''' channel) set two separate background shades.
    ''' </summary>
    Public ATMCellBgColor As String = "#85ADF8"
    Public ATMLineBgColor As String = "#051F4E"
    Public ITMBBgColor As String = "#000000"
    Public OTMBBgColor As String = "#3B3B3B"
    Public StrickPriceBgColor As String = "#BCBCBC"
    Public StrickPriceColor As String = "#000000"
    Public NoTradeColor As String = "#FFFFFF"

    ''' <summary>
    ''' The Category text TFEX Options groups all seven colors in this region. The property names
    ''' end in Color where their fields end in BgColor.
    ''' </summary>
    <Category("TFEX Options"), DisplayName("ATMCell Background Color"), Description("ATMCell Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property ATMCellColor() As Color
        Get
            Return ColorTranslator.FromHtml(ATMCellBgColor)
        End Get
        Set(ByVal Value As Color)
            ATMCellBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("TFEX Options"), DisplayName("ATMLine Background Color"), Description("ATMLine Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property ATMLineColor() As Color
        Get
            Return ColorTranslator.FromHtml(ATMLineBgColor)
        End Get
        Set(ByVal Value As Color)
            ATMLineBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("TFEX Options"), DisplayName("ITMB Background Color"), Description("ITMB Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property ITMBColor() As Color
        Get
            Return ColorTranslator.FromHtml(ITMBBgColor)
        End Get
        Set(ByVal Value As Color)
            ITMBBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("TFEX Options"), DisplayName("OTMB Background Color"), Description("OTMB Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property OTMBColor() As Color
        Get
            Return ColorTranslator.FromHtml(OTMBBgColor)
        End Get
        Set(ByVal Value As Color)
            OTMBBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' The Strick spelling is used in the field, the property and the label alike. Changing the
    ''' field's spelling would rename its XML element.
    ''' </summary>
    <Category("TFEX Options"), DisplayName("StrickPrice Background Color"), Description("StrickPrice Background Color"), Xml.Serialization.XmlIgnore()>
    Public Property StrickPriceBackgroundColor() As Color
        Get
            Return ColorTranslator.FromHtml(StrickPriceBgColor)
        End Get
        Set(ByVal Value As Color)
            StrickPriceBgColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' StrickPriceFontColor writes StrickPriceColor, not the background field next to it, so the
    ''' two are easy to swap by mistake when editing.
    ''' </summary>
    <Category("TFEX Options"), DisplayName("StrickPrice Color"), Description("StrickPrice Color"), Xml.Serialization.XmlIgnore()>
    Public Property StrickPriceFontColor() As Color
        Get
            Return ColorTranslator.FromHtml(StrickPriceColor)
        End Get
        Set(ByVal Value As Color)
            StrickPriceColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property


    ''' <summary>
    ''' The property NoTradesColor (plural) maps to the field NoTradeColor (singular); the XML uses
    ''' the singular name.
    ''' </summary>
    <Category("TFEX Options"), DisplayName("NoTrade Color"), Description("NoTrade Color"), Xml.Serialization.XmlIgnore()>
    Public Property NoTradesColor() As Color
        Get
            Return ColorTranslator.FromHtml(NoTradeColor)
        End Get
        Set(ByVal Value As Color)
            NoTradeColor = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "QuickBar"
    ''' <summary>
    ''' QuickBar defaults mix SystemColors.Control and SystemColors.MenuBar with named colors. Each
    ''' is turned into text by ToHtml when an instance is built.
    ''' </summary>
    Public _BgColorQuickBar As String = ColorTranslator.ToHtml(SystemColors.Control)
    Public _BgTabColorQuickBar As String = ColorTranslator.ToHtml(SystemColors.MenuBar)
    Public _BorderColorQuickBar As String = ColorTranslator.ToHtml(Color.Gray)
    Public _FontColorQuickBar As String = ColorTranslator.ToHtml(Color.Black)
    Public _HoverColorQuickBar As String = ColorTranslator.ToHtml(Color.Orange)

    <Category("Quick Bar"), DisplayName("BackGround Color QuickBar"), Description("BackGround Color QuickBar"), Xml.Serialization.XmlIgnore()>
    Public Property BgColorQuickBar() As Color
        Get
            Return ColorTranslator.FromHtml(_BgColorQuickBar)
        End Get
        Set(ByVal Value As Color)
            _BgColorQuickBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Quick Bar"), DisplayName("BackGround Tabs Color QuickBar"), Description("BackGround Tabs Color QuickBar"), Xml.Serialization.XmlIgnore()>
    Public Property BgTabColorQuickBar() As Color
        Get
            Return ColorTranslator.FromHtml(_BgTabColorQuickBar)
        End Get
        Set(ByVal Value As Color)
            _BgTabColorQuickBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property
    ''' <summary>
    ''' The border, font and hover entries follow the same string-backed pattern and group under
    ''' Quick Bar.
    ''' </summary>
    <Category("Quick Bar"), DisplayName("Border Color QuickBar"), Description("Border Color QuickBar"), Xml.Serialization.XmlIgnore()>
    Public Property BorderColorQuickBar() As Color
        Get
            Return ColorTranslator.FromHtml(_BorderColorQuickBar)
        End Get
        Set(ByVal Value As Color)
            _BorderColorQuickBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Quick Bar"), DisplayName("Font Color QuickBar"), Description("Font Color QuickBar"), Xml.Serialization.XmlIgnore()>
    Public Property FontColorQuickBar() As Color
        Get
            Return ColorTranslator.FromHtml(_FontColorQuickBar)
        End Get
        Set(ByVal Value As Color)
            _FontColorQuickBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Quick Bar"), DisplayName("Hover Color QuickBar"), Description("Hover Color QuickBar"), Xml.Serialization.XmlIgnore()>
    Public Property HoverColorQuickBar() As Color
        Get
            Return ColorTranslator.FromHtml(_HoverColorQuickBar)
        End Get
        Set(ByVal Value As Color)
            _HoverColorQuickBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region

#Region "TaskBar"
    ''' <summary>
    ''' TaskBar colors default to SystemColors.Control and the name Black.
    ''' </summary>
    Public _BgColorTaskBar As String = ColorTranslator.ToHtml(SystemColors.Control)
    Public _FontColorTaskBar As String = ColorTranslator.ToHtml(Color.Black)

    ''' <summary>
    ''' This Category also ends in a space, so it groups only with entries that repeat Task Bar with
    ''' the trailing space.
    ''' </summary>
    <Category("Task Bar "), DisplayName("BackGround Color TaskBar"), Description("BackGround Color TaskBar"), Xml.Serialization.XmlIgnore()>
    Public Property BgColorTaskBar() As Color
        Get
            Return ColorTranslator.FromHtml(_BgColorTaskBar)
        End Get
        Set(ByVal Value As Color)
            _BgColorTaskBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property

    <Category("Task Bar "), DisplayName("Font Color TaskBar"), Description("Font Color TaskBar"), Xml.Serialization.XmlIgnore()>
    Public Property FontColorTaskBar() As Color
        Get
            Return ColorTranslator.FromHtml(_FontColorTaskBar)
        End Get
        Set(ByVal Value As Color)
            _FontColorTaskBar = ColorTranslator.ToHtml(Value)
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Overloads with an identical signature hides the base Filename by name and signature. That
    ''' lets this class attach Browsable(False), which keeps the file name off the grid. Both
    ''' accessors forward to MyBase, so the value is still held by the base class.
    ''' </summary>
    <Browsable(False)>
    Public Overloads Property Filename() As String
        Get
            Return MyBase.Filename
        End Get
        Set(value As String)
            MyBase.Filename = value
        End Set
    End Property
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, base-class fields included. Every field declared here
    ''' is a String, Boolean, Integer or enum, so assigning a new color to the copy leaves the
    ''' original's text unchanged. For example, setting copy.Up to Color.Red sets copy.UpColor to
    ''' Red while the source keeps #00FF00.
    ''' </summary>
    Public Function Clone() As clsColorSetting
        ' The DirectCast succeeds because MemberwiseClone returns an object of the runtime type,
        ' which is clsColorSetting or a subclass of it.
        Return DirectCast(Me.MemberwiseClone, clsColorSetting)
    End Function

End Class
