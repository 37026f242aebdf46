' Holds drawing-tool settings as lists of ToolConfigItem records, one per LineStudy tool type,
' covering line color, style and weight, level values, extension flags and text display options.
' InitialDefault fills DefaultConfig with a full set, and the smaller Initial methods each append
' one or two entries. GetDefaultToolItem and GetCustomToolItem read the two lists with a linear
' first-match search on ToolType. When FiboTimePro or FiboTimeRet is missing, the default lookup
' adds it on demand. TradeScriptItem is a separate record of three strings that shows its name
' when converted to text.
Imports System.Xml.Serialization
Imports TorneRel.Libraries.Serialization

Public Class ToolConfig
    Inherits SerializeProvider


    ''' <summary>
    ''' Built-in settings, searched by GetDefaultToolItem. InitialDefault and the Initial methods
    ''' only append, so running them on a filled list creates duplicate ToolTypes, and a lookup only
    ''' ever returns the first of them.
    ''' </summary>
    Public DefaultConfig As New List(Of ToolConfigItem)

    ''' <summary>
    ''' User settings, read by GetCustomToolItem. The list starts empty and nothing in this class
    ''' adds to it.
    ''' </summary>
    Public CustomConfig As New List(Of ToolConfigItem)

    Public ToolsVersion As String = ""
    ''' <summary>
    ''' Appends one entry per tool type in a fixed order without clearing DefaultConfig first, so it
    ''' suits an empty list. Entries that set only a few fields keep the ToolConfigItem field
    ''' defaults for the rest.
    ''' </summary>
    Sub InitialDefault()
        Dim ss As ToolConfigItem

        ss = New ToolConfigItem
        With ss
            ' Trend, parallel and horizontal lines, like the buy and sell lines at the end, set
            ' the text fields explicitly: text on the right, size 15 and showValuePL on, but
            ' DisplayValueTEXT off.
            .ToolType = LineStudy.TrendLine
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False
            .displayTextRight = True
            .FontColor = "Yellow"
            .fontSizeValue = 15
            .showValuePL = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.Parellel
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False
            .displayTextRight = True
            .FontColor = "Yellow"
            .fontSizeValue = 15
            .showValuePL = True

        End With
        DefaultConfig.Add(ss)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.Horizontal
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False
            .displayTextRight = True
            .FontColor = "Yellow"
            .fontSizeValue = 15
            .showValuePL = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            ' This Vertical entry sets DisplayValueTEXT False, and a second Vertical entry further
            ' down sets it True. GetDefaultToolItem stops at the first match, so this earlier one
            ' is the one returned.
            .ToolType = LineStudy.Vertical
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            ' From here on, most entries set no text fields, so they get displayTextRight False,
            ' FontColor "Yellow", fontSizeValue "15" and showValuePL True from the field defaults.
            .DisplayValueTEXT = False

        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.Ellipse
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False

        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.Rectangle
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False

        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.ErrorChannel
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = False

        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.Quadrant
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.TironLevels
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            ' Only this TironLevels entry sets MethodType; every other entry keeps the enum's
            ' default value.
            .MethodType = Tool.Methods.Midpoint
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.RaffRegress
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.SpeedLine
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)


        ' FiboArc gets three values in Params, kept in the order they are added.
        Dim dt As New List(Of Double)

        dt.Add(38.2)
        dt.Add(50)
        dt.Add(61.8)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboArc
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .Params = dt
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboFan
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        Dim vs As New List(Of Double)

        vs.Add(0)
        vs.Add(23.6)
        vs.Add(38.2)
        vs.Add(50)
        vs.Add(61.8)
        vs.Add(100)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboRet
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .Params = vs
            .displayTextRight = False
            .DisplayValueTEXT = True
            ' Among the entries this method builds, only FiboRet, FiboPro, FiboTimePro and
            ' FiboTimeRet set ExtendRight, and only the last three also set ExtendLEFT.
            .ExtendRight = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboTime
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.GannFan
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ' Params stores the list reference, so FiboArc's item and the old dt share one List
        ' object. Giving dt a New list before reuse, rather than calling Clear, keeps FiboArc's
        ' three values intact.
        dt = New List(Of Double)

        dt.Add(0)
        dt.Add(38.2)
        dt.Add(50)
        dt.Add(61.8)
        dt.Add(100)
        dt.Add(138.2)
        dt.Add(150)
        dt.Add(161.8)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboPro
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .Params = dt
            .DisplayValueTEXT = True
            .displayTextRight = False
            .ExtendRight = True
            .ExtendLEFT = True

        End With
        DefaultConfig.Add(ss)
        ' FiboTimePro and FiboTimeRet get the same ten values but separate List objects, so
        ' changing one tool's levels leaves the other's alone.
        dt = New List(Of Double)

        dt.Add(0)
        dt.Add(38.2)
        dt.Add(61.8)
        dt.Add(100)
        dt.Add(138.2)
        dt.Add(161.8)
        dt.Add(200)
        dt.Add(238.2)
        dt.Add(261.8)
        dt.Add(300)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboTimePro
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .Params = dt
            .displayTextRight = False
            .DisplayValueTEXT = True
            .ExtendRight = True
            .ExtendLEFT = True
        End With
        DefaultConfig.Add(ss)
        dt = New List(Of Double)

        dt.Add(0)
        dt.Add(38.2)
        dt.Add(61.8)
        dt.Add(100)
        dt.Add(138.2)
        dt.Add(161.8)
        dt.Add(200)
        dt.Add(238.2)
        dt.Add(261.8)
        dt.Add(300)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.FiboTimeRet
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .Params = dt
            .displayTextRight = False
            .DisplayValueTEXT = True
            .ExtendRight = True
            .ExtendLEFT = True
        End With
        DefaultConfig.Add(ss)
        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.AndrewPitchFork
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.WaveNumber
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.WaveAB
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)
        ss = New ToolConfigItem
        With ss
            ' This duplicate ToolType is shadowed by the earlier Vertical entry in any first-match
            ' lookup.
            .ToolType = LineStudy.Vertical
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.AnnoTationText
            ' Within this method, AnnoTationText is the only entry with the DashDot style and a
            ' different color string.
            .LineColor = "#0080FF"
            .LineStyle = Tool.ToolLineStyle.DashDot
            .LineWeight = Tool.ToolLineWeight.Thin
            .DisplayValueTEXT = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.BuyLine
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            ' The buy and sell lines use Medium weight; every other entry in this method uses
            ' Thin.
            .LineWeight = Tool.ToolLineWeight.Medium
            .DisplayValueTEXT = False
            .displayTextRight = True
            .FontColor = "Yellow"
            .fontSizeValue = 15
            .showValuePL = True
        End With
        DefaultConfig.Add(ss)

        ss = New ToolConfigItem
        With ss
            .ToolType = LineStudy.SellLine
            .LineColor = "#8080FF"
            .LineStyle = Tool.ToolLineStyle.Solid
            .LineWeight = Tool.ToolLineWeight.Medium
            .DisplayValueTEXT = False
            .displayTextRight = True
            .FontColor = "Yellow"
            .fontSizeValue = 15
            .showValuePL = True
        End With
        DefaultConfig.Add(ss)
    End Sub

    ''' <summary>
    ''' Appends one Vertical entry with DisplayValueTEXT True, without checking for an existing
    ''' Vertical entry. Any exception is caught and discarded without notice.
    ''' </summary>
    Sub InitialVertical()

        Dim ss As ToolConfigItem

        Try

            ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.Vertical
                .LineColor = "#8080FF"
                .LineStyle = Tool.ToolLineStyle.Solid
                .LineWeight = Tool.ToolLineWeight.Thin
                .DisplayValueTEXT = True

            End With
            DefaultConfig.Add(ss)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends buy and sell entries that differ from the InitialDefault ones only in LineColor. If
    ''' a buy or sell entry already exists, first-match lookups keep returning that earlier one.
    ''' </summary>
    Sub InitialBuySell()

        ' Declared without a type, so ss is Object and the member accesses in the With block are
        ' late-bound, resolved against ToolConfigItem at run time.
        Dim ss
        Try


            ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.BuyLine
                .LineColor = "#00AD00"
                .LineStyle = Tool.ToolLineStyle.Solid
                .LineWeight = Tool.ToolLineWeight.Medium
                .DisplayValueTEXT = False
                .displayTextRight = True
                .FontColor = "Yellow"
                .fontSizeValue = 15
                .showValuePL = True
            End With
            DefaultConfig.Add(ss)


            ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.SellLine
                .LineColor = "#FF7A00"
                .LineStyle = Tool.ToolLineStyle.Solid
                .LineWeight = Tool.ToolLineWeight.Medium
                .DisplayValueTEXT = False
                .displayTextRight = True
                .FontColor = "Yellow"
                .fontSizeValue = 15
                .showValuePL = True
            End With
            DefaultConfig.Add(ss)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends a FiboTimeRet entry with the same settings InitialDefault builds, and
    ''' GetDefaultToolItem calls it when no FiboTimeRet entry is found. If an exception is swallowed
    ''' here, that lookup's second scan returns Nothing.
    ''' </summary>
    Sub InitialFiboTimeRet()

        Dim vs As New List(Of Double)

        Try

            vs.Add(0)
            vs.Add(38.2)
            vs.Add(61.8)
            vs.Add(100)
            vs.Add(138.2)
            vs.Add(161.8)
            vs.Add(200)
            vs.Add(238.2)
            vs.Add(261.8)
            vs.Add(300)

            Dim ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.FiboTimeRet
                .LineColor = "#8080FF"
                .LineStyle = Tool.ToolLineStyle.Solid
                .LineWeight = Tool.ToolLineWeight.Thin
                .Params = vs
                .displayTextRight = False
                .DisplayValueTEXT = True
                .ExtendRight = True
                .ExtendLEFT = True
            End With
            DefaultConfig.Add(ss)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as InitialFiboTimeRet for FiboTimePro: same ten values and flags, and the entry
    ''' is added only if no exception occurs.
    ''' </summary>
    Sub InitialFiboTimePro()

        Dim vs As New List(Of Double)

        Try

            vs.Add(0)
            vs.Add(38.2)
            vs.Add(61.8)
            vs.Add(100)
            vs.Add(138.2)
            vs.Add(161.8)
            vs.Add(200)
            vs.Add(238.2)
            vs.Add(261.8)
            vs.Add(300)

            Dim ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.FiboTimePro
                .LineColor = "#8080FF"
                .LineStyle = Tool.ToolLineStyle.Solid
                .LineWeight = Tool.ToolLineWeight.Thin
                .Params = vs
                .displayTextRight = False
                .DisplayValueTEXT = True
                .ExtendRight = True
                .ExtendLEFT = True
            End With
            DefaultConfig.Add(ss)


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same AnnoTationText settings as InitialDefault, except that fontSizeValue is set explicitly
    ''' to 15, the value the field already defaults to.
    ''' </summary>
    Sub InitialAnnoText()

        Dim ss As ToolConfigItem

        Try

            ss = New ToolConfigItem
            With ss
                .ToolType = LineStudy.AnnoTationText
                .LineColor = "#0080FF"
                .LineStyle = Tool.ToolLineStyle.DashDot
                .LineWeight = Tool.ToolLineWeight.Thin
                .DisplayValueTEXT = True
                .fontSizeValue = 15
            End With
            DefaultConfig.Add(ss)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the first DefaultConfig entry whose ToolType equals TlType, or Nothing. For example,
    ''' if DefaultConfig lacks FiboTimePro, the first call appends one through InitialFiboTimePro
    ''' and the second scan returns it; later calls find it in the first scan.
    ''' </summary>
    Function GetDefaultToolItem(TlType As LineStudy) As ToolConfigItem
        Dim ss As ToolConfigItem = Nothing

        For Each item As ToolConfigItem In Me.DefaultConfig

            If item.ToolType = TlType Then
                ss = item
                Exit For
            End If
        Next

        ' Only FiboTimePro and FiboTimeRet are created on demand. Any other absent type falls
        ' through both scans and returns Nothing, which callers must handle.
        If ss Is Nothing Then

            If TlType = LineStudy.FiboTimePro Then
                Me.InitialFiboTimePro()


            End If
            If TlType = LineStudy.FiboTimeRet Then
                Me.InitialFiboTimeRet()
            End If
            ' The rescan finds the newly appended entry. It finds nothing if the Initial method
            ' failed or TlType was neither of the two types.
            For Each item As ToolConfigItem In Me.DefaultConfig

                If item.ToolType = TlType Then
                    ss = item
                    Exit For
                End If
            Next

        End If

        Return ss

    End Function
    ''' <summary>
    ''' Returns the first CustomConfig entry matching TlType, or Nothing. Unlike the default lookup,
    ''' it creates nothing and does not fall back to DefaultConfig.
    ''' </summary>
    Function GetCustomToolItem(TlType As LineStudy) As ToolConfigItem
        Dim ss As ToolConfigItem = Nothing

        For Each item As ToolConfigItem In Me.CustomConfig

            If item.ToolType = TlType Then
                ss = item
                Exit For
            End If
        Next


        Return ss

    End Function
End Class

''' <summary>
''' Colors are kept as strings, either hex such as "#8080FF" or names such as "Yellow".
''' </summary>
Public Class ToolConfigItem
    Public ToolType As LineStudy
    Public LineColor As String
    Public LineWeight As Tool.ToolLineWeight
    Public LineStyle As Tool.ToolLineStyle
    ''' <summary>
    ''' Starts as an empty list. InitialDefault replaces it, by reference, only for tools that have
    ''' level values.
    ''' </summary>
    Public Params As New List(Of Double)
    Public MethodType As Tool.Methods

    Public ExtendRight As Boolean = False
    Public ExtendLEFT As Boolean = False

    Public DisplayValue As Boolean = True


    Public StrTEXT As String = ""
    ''' <summary>
    ''' Declared String but initialised from the number 15, which Visual Basic converts to "15". The
    ''' numeric assignments in ToolConfig convert the same way.
    ''' </summary>
    Public fontSizeValue As String = 15
    Public DisplayValueTEXT As Boolean = True
    Public FontColor As String = "Yellow"
    ''' <summary>
    ''' An Integer defaulting to 10; nothing in this file assigns it.
    ''' </summary>
    Public FontName As Integer = 10
    Public displayTextRight As Boolean = False
    Public showValuePL As Boolean = True

End Class

Public Class TradeScriptItem
    Public name As String = ""
    Public description As String = ""
    Public value As String = ""

    ''' <summary>
    ''' Returns only name, so controls that display items through ToString, such as a ListBox or
    ''' ComboBox without a DisplayMember, show the name.
    ''' </summary>
    Public Overrides Function ToString() As String


        Return name

    End Function
End Class
