' Exposes the control's public settings: symbol-exclusion flags with their symbol lists, three
' change/percent-change display styles, tool strip and text box colours, a current-date string and
' a permission object. Each setter stores into a backing field shared with the rest of the class.
' Most setters act only once bLoaded is true, calling SetChgPChgStyle, SetToolStripRenderMode,
' SetToolStripColor or SetTextBoxColor. Before that point a value is only stored.
Option Strict Off
Option Explicit On

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

#Region "Variable"
#End Region

#Region "Event"

#End Region

#Region "Exclude Filter"

    ''' <summary>
    ''' The four exclude flags are plain stores with no equality check. Setting one triggers no
    ''' redraw or filtering, so the new value is seen only by code that reads the field later.
    ''' </summary>
    Public Property ExcludeETF() As Boolean
        Get
            Return bExcludeETF
        End Get
        Set(ByVal value As Boolean)
            bExcludeETF = value
        End Set
    End Property

    Public Property ExcludeDR() As Boolean
        Get
            Return bExcludeDR
        End Get
        Set(ByVal value As Boolean)
            bExcludeDR = value
        End Set
    End Property

    Public Property ExcludeW() As Boolean
        Get
            Return bExcludeW
        End Get
        Set(ByVal value As Boolean)
            bExcludeW = value
        End Set
    End Property

    Public Property ExcludeDW() As Boolean
        Get
            Return bExcludeDW
        End Get
        Set(ByVal value As Boolean)
            bExcludeDW = value
        End Set
    End Property

    ''' <summary>
    ''' The symbol-list setters keep the reference they are given, not a copy. Changes the caller
    ''' makes to that list afterwards are therefore visible through the control.
    ''' </summary>
    Public Property SymbolDRList() As List(Of String)
        Get
            Return m_SymbolDRList
        End Get
        Set(ByVal value As List(Of String))
            m_SymbolDRList = value
        End Set
    End Property

    Public Property SymbolETFList() As List(Of String)
        Get
            Return m_SymbolETFList
        End Get
        Set(ByVal value As List(Of String))
            m_SymbolETFList = value
        End Set
    End Property

    Public Property SymbolWList() As List(Of String)
        Get
            Return m_SymbolWList
        End Get
        Set(ByVal value As List(Of String))
            m_SymbolWList = value
        End Set
    End Property

    Public Property SymbolDWList() As List(Of String)
        Get
            Return m_SymbolDWList
        End Get
        Set(ByVal value As List(Of String))
            m_SymbolDWList = value
        End Set
    End Property
#End Region

    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            ' The field is written only when the value differs. Nothing is refreshed either way.
            If bToolTip <> value Then
                bToolTip = value
            End If
        End Set
    End Property

    Public Property ChgPChgVerticalStyle() As enumChgPChgStyle
        Get
            Return eChgPChgVerticalStyle
        End Get
        Set(ByVal value As enumChgPChgStyle)
            ' A changed style is always stored. SetChgPChgStyle and the PictureBox1 repaint run
            ' only after load and while bPageChg is False; otherwise the new style waits for the
            ' next code that applies styles.
            If eChgPChgVerticalStyle <> value Then
                eChgPChgVerticalStyle = value
                If bLoaded AndAlso Not bPageChg Then
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ChgPChgHorizontalLeftStyle() As enumChgPChgStyle
        Get
            Return eChgPChgHorizontalLeftStyle
        End Get
        Set(ByVal value As enumChgPChgStyle)
            ' Same rule as the vertical style: store on change, and restyle and repaint only when
            ' loaded and bPageChg is off.
            If eChgPChgHorizontalLeftStyle <> value Then
                eChgPChgHorizontalLeftStyle = value
                If bLoaded AndAlso Not bPageChg Then
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ChgPChgHorizontalRightStyle() As enumChgPChgStyle
        Get
            Return eChgPChgHorizontalRightStyle
        End Get
        Set(ByVal value As enumChgPChgStyle)
            ' Same rule as the other two styles, so all three share one restyle-and-repaint path.
            If eChgPChgHorizontalRightStyle <> value Then
                eChgPChgHorizontalRightStyle = value
                If bLoaded AndAlso Not bPageChg Then
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ToolStripRenderMode() As System.Windows.Forms.ToolStripRenderMode
        Get
            Return oToolStripRenderMode
        End Get
        Set(ByVal value As System.Windows.Forms.ToolStripRenderMode)
            ' There is no equality check here. Reassigning the current mode after load still
            ' re-runs SetToolStripRenderMode.
            oToolStripRenderMode = value
            If bLoaded Then
                SetToolStripRenderMode()
            End If
        End Set
    End Property

    Public Property ToolStripBgColor() As System.Drawing.Color
        Get
            Return m_ToolStripBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Color's <> compares name and known-colour state as well as ARGB. Color.Red and
            ' Color.FromArgb(255, 0, 0) therefore count as different and trigger a recolour.
            If m_ToolStripBgColor <> value Then
                m_ToolStripBgColor = value
                If bLoaded Then
                    SetToolStripColor()
                End If
            End If
        End Set
    End Property

    Public Property ToolStripForeColor() As System.Drawing.Color
        Get
            Return m_ToolStripForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Shares SetToolStripColor with the background setter, which applies both colours
            ' together.
            If m_ToolStripForeColor <> value Then
                m_ToolStripForeColor = value
                If bLoaded Then
                    SetToolStripColor()
                End If
            End If
        End Set
    End Property

    Public Property TextBoxBgColor() As System.Drawing.Color
        Get
            Return m_TextBoxBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_TextBoxBgColor <> value Then
                m_TextBoxBgColor = value
                ' The text box colours are applied only after load.
                If bLoaded Then
                    SetTextBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property TextBoxForeColor() As System.Drawing.Color
        Get
            Return m_TextBoxForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_TextBoxForeColor <> value Then
                m_TextBoxForeColor = value
                ' Unlike the background setter, this calls SetTextBoxColor on every change, with
                ' no bLoaded check, so it also runs before load.
                SetTextBoxColor()
            End If
        End Set
    End Property

    Public Property CurDate() As String
        Get
            ' If strCurDate parses as a date, it is returned reformatted, dropping any time part.
            ' In the custom format, "/" is replaced by the current culture's date separator. A
            ' string that does not parse is returned exactly as stored.
            If IsDate(strCurDate) Then
                Return CDate(strCurDate).ToString("yyyy/MM/dd")
            End If
            Return strCurDate
        End Get
        Set(ByVal value As String)
            ' The raw string is stored unchanged; formatting happens only in the getter.
            If strCurDate <> value Then
                strCurDate = value
            End If
        End Set
    End Property

    Public Property Permission() As clsPermission
        Get
            Return oPermission
        End Get
        Set(ByVal value As clsPermission)
            ' A new object replaces oPermission only when a permission is already held and the
            ' value is a different reference. While oPermission is Nothing, assignments are
            ' ignored. Assigning Nothing over an existing object does clear it.
            If oPermission IsNot Nothing AndAlso value IsNot oPermission Then
                oPermission = value
            End If
        End Set
    End Property

End Class
