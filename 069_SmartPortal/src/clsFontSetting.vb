' Serializable font choice, name and size, shown in a property grid. The public fields hold the
' values, while attributed wrapper properties give them grid labels, a category and a name-list
' converter. The constructor replaces the size default with CalculateFontSize().
Imports TorneRel.Libraries.Serialization
Imports System.ComponentModel
Imports System.Xml.Serialization

Public Class clsFontSetting
    Inherits SerializeProvider

    ''' <summary>
    ''' XmlIgnore keeps this out of XmlSerializer output and Browsable(False) hides it from the
    ''' grid, so it is neither saved nor shown.
    ''' </summary>
    <XmlIgnore()> _
    <Browsable(False)> _
    Public doChangeAllTemplate As Boolean = False

    Public FontName As String = "Microsoft Sans Serif"
    <TypeConverter(GetType(clsFontNameList))> _
    <Category("Font")> _
    <Browsable(True)> _
    <DisplayName("Name")> _
    Public Property FontNameProperty() As String
        Get
            Return FontName
        End Get
        Set(ByVal value As String)
            FontName = value
        End Set
    End Property

    Public FontSize As Short = 11

    <Browsable(True)> _
    <DisplayName("Size")> _
    <Category("Font")> _
    Public Property FontSizeProperty() As Short
        Get
            Return FontSize
        End Get
        Set(ByVal value As Short)
            FontSize = value
        End Set
    End Property


    ''' <summary>
    ''' Shallow copy; the fields declared here are strings, a Short and a Boolean, so editing the
    ''' copy does not alter them in the original.
    ''' </summary>
    Public Function Clone() As clsFontSetting
        Return CType(Me.MemberwiseClone(), clsFontSetting)
    End Function

    ''' <summary>
    ''' Shadows the base FileName only to hide it from the grid; reads and writes still go to the
    ''' base.
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property Filename() As String
        Get
            Return MyBase.FileName
        End Get
        Set(ByVal value As String)
            MyBase.FileName = value
        End Set
    End Property

    Sub New()
        Me.FontSize = CalculateFontSize()
    End Sub
End Class
