' Keeps the form's open-with symbol and reacts when it changes: it updates the alert setting, then
' shows or hides the compare-graph menu entry depending on the user's permissions. A set of
' pass-through properties also stores and returns lists of toolstrips, panels, combo boxes and
' text boxes in backing fields held by the form.
Imports System.Data.SqlClient
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Libraries.Serialization

Partial Public Class frmMainModule
    Inherits SmartPortal.MasterForm

    Public WithEvents GraphTradeLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public Property OpenWithSymbol As String
        Get
            Return _OpenWithSymbol
        End Get
        Set(ByVal value As String)
            ' The value is trimmed before comparing, so setting "ABC " when "ABC" is stored
            ' changes nothing and runs no updates. Because Trim is called on it, the value must
            ' not be Nothing.
            If _OpenWithSymbol <> value.Trim() Then
                _OpenWithSymbol = value.Trim()
                ModiFiedOpenWithAlertSetting(_OpenWithSymbol)
                ' The compare graph is updated only when both permissions are present. With
                ' OpenWithSystem alone, the separator and the menu item are hidden. Without
                ' OpenWithSystem, neither is touched.
                If dictPermission.ContainsKey(FeatureType.OpenWithSystem) Then
                    If dictPermission.ContainsKey(FeatureType.OpenWithCompareGraph) Then
                        ModifiedOpenCompareGraph(_OpenWithSymbol)
                    Else
                        Me.ToolStripSeparatorAlert.Visible = False
                        CompareGraphWithToolStripMenuItem.Visible = False
                    End If
                End If
            End If


        End Set
    End Property
#Region "Refer Control"

    ''' <summary>
    ''' Each getter returns the stored list itself, so changes a caller makes to that list also
    ''' change the form's list. Each setter swaps in the new reference.
    ''' </summary>
    Public Property ControlToolStrips As List(Of ToolStrip)
        Get
            Return RefControlToolStrips
        End Get
        Set(Value As List(Of ToolStrip))
            RefControlToolStrips = Value
        End Set
    End Property
    Public Property ControlPanels As List(Of System.Windows.Forms.Panel)
        Get
            Return RefControlPanels
        End Get
        Set(Value As List(Of System.Windows.Forms.Panel))
            RefControlPanels = Value
        End Set
    End Property

    Public Property ControlComboBoxs As List(Of ComboBox)
        Get
            Return RefControlComboBoxs
        End Get
        Set(Value As List(Of ComboBox))
            RefControlComboBoxs = Value
        End Set
    End Property


    Public Property ControlToolStripComboBoxs As List(Of ToolStripComboBox)
        Get
            Return RefControlToolStripComboBoxs
        End Get
        Set(Value As List(Of ToolStripComboBox))
            RefControlToolStripComboBoxs = Value
        End Set
    End Property

    Public Property ControlTextBoxs As List(Of TextBox)
        Get
            Return RefControlTextBoxs
        End Get
        Set(Value As List(Of TextBox))
            RefControlTextBoxs = Value
        End Set
    End Property

    Public Property ControlToolStripTextBoxs As List(Of ToolStripTextBox)
        Get
            Return RefControlToolStripTextBoxs
        End Get
        Set(Value As List(Of ToolStripTextBox))
            RefControlToolStripTextBoxs = Value
        End Set
    End Property
#End Region

End Class
