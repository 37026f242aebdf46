' Exposes appearance and data properties of the portfolio user control. Each color setter stores a
' new value only when it differs from the current one. It pushes the value to child controls
' through its Set… helper only while Loaded is true, so assignments made before loading are just
' stored. Floor, ceiling and volume colors also repaint picture boxes afterwards. The combo box
' properties read and replace the control's own combo box fields directly.
Imports System.Runtime.InteropServices

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Event Send Error Message"
#End Region

#Region "Event StartGetWs"
    '** Event StartGetWs
    '   ก่อนเริ่มทำ WS

#End Region

#Region "Event LoadComplete"
    '** Event LoadComplete
#End Region

#Region "Event ItemChanged"
    '** Event ItemChanged
    '   เมื่อมีการกดที่ Paging แล้ว SP ไม่ Resend ให้
#End Region

#Region "Event DoubleClickColumn"
    '** Event DoubleClickColumn
#End Region

#Region "Event Active"
    '** Event Active
#End Region

#Region "Event Drag"
    '** Event Drag
#End Region

#Region "Event OpenWith"
    '** Event OpenWith
    '   เกี่ยวกับการ Open With ต่างๆ
#End Region

#Region "Event MouseOverColumn"
    '** Event MouseOverColumn
#End Region

#Region "Event MouseLeaveColumn"
    '** Event MouseLeaveColumn
#End Region

#Region "SubClass to GridObject in wcPortfolioTFEX that Update cell"

#Region "Event UpdateVate"
    '** Event UpdateVate
    '   Update ค่า Vate ที่ List
#End Region

#Region "Event UpdateNETIM"
    '** Event UpdateNETIM
    '   Update ค่า NETIM ที่ List
#End Region

#Region "Event UpdateNETMM"
    '** Event UpdateNETMM
    '   Update ค่า NET MM ที่ List
#End Region

#Region "Event UpdateNETCM"
    '** Event UpdateNETCM
    '   Update ค่า NET CM ที่ List
#End Region

#Region "Event UpdateCashBalance"
    '** Event UpdateCashBalance
#End Region

#Region "Event UpdateCommissionCollection"
    '** Event UpdateCommissionCollection
#End Region

#End Region

    Public Property FontTextBoxColor() As Color
        Get
            Return m_FontTextBoxColor
        End Get
        Set(ByVal Value As Color)
            ' Comparing first means assigning the same color again does not re-run
            ' SetFontTextBoxColor.
            If m_FontTextBoxColor <> Value Then
                m_FontTextBoxColor = Value
                If Loaded Then
                    SetFontTextBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property BgTextBoxColor() As Color
        Get
            Return m_BgTextBoxColor
        End Get
        Set(ByVal Value As Color)
            ' The same pattern as FontTextBoxColor applies: an unchanged value is ignored, and
            ' before Loaded the value is only stored.
            If m_BgTextBoxColor <> Value Then
                m_BgTextBoxColor = Value
                If Loaded Then
                    SetBgTextBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal Value As String)
            ' Unlike the color setters, there is no equality check, so every assignment is stored
            ' and re-evaluated.
            m_SymbolList = Value
            If Loaded Then
                ' InStr returns 0 when no semicolon is present, so a single symbol becomes the
                ' drag symbol. A semicolon-separated value such as "A;B" leaves strDragSymbol
                ' empty. While Loaded is false, strDragSymbol is left untouched.
                If InStr(m_SymbolList, ";") <= 0 Then
                    strDragSymbol = m_SymbolList
                Else
                    strDragSymbol = ""
                End If

            End If
        End Set
    End Property

    Public Property ComboBoxLS() As ComboBox
        Get
            Return ComboBox_LS
        End Get
        Set(ByVal Value As ComboBox)
            ' This setter only swaps the field reference; no other wiring happens here.
            ComboBox_LS = Value
        End Set
    End Property

    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal Value As ComboBox)
            ' Reading and assigning the ComboBox property both act on the ComboBox_AutoComplete
            ' field.
            ComboBox_AutoComplete = Value
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If Loaded Then
                    ' PictureBox2 is refreshed after SetFloorColor so that its next paint uses the
                    ' new floor color.
                    SetFloorColor()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If Loaded Then
                    ' The refresh of PictureBox2 mirrors the floor color path; both colors share
                    ' that picture box.
                    SetCeilingColor()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If Loaded Then
                    ' A volume color change repaints three picture boxes (PictureBox2, PictureBox3
                    ' and PictureBox4) rather than one.
                    SetVolumeColor()
                    PictureBox2.Refresh()
                    PictureBox3.Refresh()
                    PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property

End Class
