' Holds the display settings for a text annotation on top of what it inherits from Anotation: a
' border flag, font name, size, colour and style flags. The class has no logic of its own beyond
' storing these values and showing the caption as its text.
Imports System
Public Class AnotationText
    Inherits Anotation
    ''' <summary>
    ''' Returns the Caption inherited from Anotation, so any list or control that shows the object
    ''' as text shows its caption.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Caption
    End Function

    Private _Border As Boolean
    Public Property Border As Boolean
        Get
            Return _Border
        End Get
        Set(ByVal value As Boolean)
            _Border = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to an empty string rather than Nothing, so readers of FontName can use string
    ''' members on it without a null check.
    ''' </summary>
    Private _FontName As String = ""
    Public Property FontName As String
        Get
            Return _FontName
        End Get
        Set(ByVal value As String)
            _FontName = value
        End Set
    End Property
    ''' <summary>
    ''' Stays 0 until set; nothing here checks that the size is positive.
    ''' </summary>
    Private _FontSize As Integer
    Public Property FontSize As Integer
        Get
            Return _FontSize
        End Get
        Set(ByVal value As Integer)
            _FontSize = value
        End Set
    End Property
    ''' <summary>
    ''' The colour is kept as free text, and this class does not parse or check its format.
    ''' </summary>
    Private _ForeColor As String = ""
    Public Property ForeColor As String
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As String)
            _ForeColor = value
        End Set
    End Property
    Private _FontBold As Boolean

    Public Property FontBold As Boolean
        Get
            Return _FontBold
        End Get
        Set(ByVal value As Boolean)
            _FontBold = value
        End Set
    End Property

    Private _FontItalic As Boolean
    Public Property FontItalic As Boolean
        Get
            Return _FontItalic
        End Get
        Set(ByVal value As Boolean)
            _FontItalic = value
        End Set
    End Property

    Private _FontUnderline As Boolean
    Public Property FontUnderline As Boolean
        Get
            Return _FontUnderline
        End Get
        Set(ByVal value As Boolean)
            _FontUnderline = value
        End Set
    End Property

    Private _FontStrikeOut As Boolean
    Public Property FontStrikeOut As Boolean
        Get
            Return _FontStrikeOut
        End Get
        Set(ByVal value As Boolean)
            _FontStrikeOut = value
        End Set
    End Property


End Class
