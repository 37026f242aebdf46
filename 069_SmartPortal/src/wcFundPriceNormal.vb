' Declares the state and control fields of a form class derived from frmMainModule: the current
' page's name and index, six default, minimum and maximum values held as text, two combo-box
' prompt strings, a fixed label text, and references to panels, tool strips, combo boxes, buttons
' and a multi-page price-fund control. The controls declared WithEvents can have their events
' handled by methods with Handles clauses. TextBoxName is the only control created at declaration.
' Every other control field starts as Nothing, so it must be assigned before use or a
' NullReferenceException follows.
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports nsoftware.IPWorksSSL
Imports efinTools.Utillities
Imports ExcelExporter
Imports TorneRel.Windows.Forms

Partial Public Class wcFundPriceNormal
    Inherits frmMainModule
    ''' <summary>
    ''' Start as an empty name and index zero, so reading them before any page is set gives those
    ''' values, not Nothing.
    ''' </summary>
    Private curPageName As String = ""
    Private curPageIndex As Integer = 0
    ''' <summary>
    ''' The New clause creates the text box when the class is constructed. If another instance is
    ''' later assigned, any Handles-bound handlers move to the new instance.
    ''' </summary>
    Private WithEvents TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' Dim at class level makes these private fields. Each of the six values is the text "1", so
    ''' default, minimum and maximum are equal until reassigned. Being strings, they need conversion
    ''' before any numeric range check.
    ''' </summary>
    Dim DefaultP As String = "1", MinP As String = "1", MaxP As String = "1"
    Dim DefaultR As String = "1", MinR As String = "1", MaxR As String = "1"


    ''' <summary>
    ''' Prompt texts are stored as fields, so the same string can be shown in a combo box and
    ''' compared against later.
    ''' </summary>
    Dim SetComboboxText As String = "Select Fund Type"
    Dim SetComboboxText6 As String = "Select Asset Management"

    ''' <summary>
    ''' A fixed display string. As a Dim field rather than a Const, it can still be reassigned at
    ''' run time.
    ''' </summary>
    Dim strFixFundTaxAllowance As String = "Fund for tax allowance"

    ''' <summary>
    ''' The explicit Nothing initializers here act the same as the bare declarations further down.
    ''' Visual Basic reference fields default to Nothing either way.
    ''' </summary>
    Friend WithEvents ComboBoxFundType As System.Windows.Forms.ToolStripComboBox = Nothing
    ''' <summary>
    ''' This control comes from the TorneRel.Windows.Forms.PriceFundMultiPage library. Its
    ''' WithEvents declaration lets its events be bound with Handles once an instance is assigned.
    ''' </summary>
    Friend WithEvents wcPriceFund1 As TorneRel.Windows.Forms.PriceFundMultiPage.ucPriceFundMultiPage = Nothing
    Friend WithEvents Panel1 As System.Windows.Forms.Panel = Nothing
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripPrice As System.Windows.Forms.ToolStrip = Nothing
    ''' <summary>
    ''' This container is not declared WithEvents, so it raises no handled events. It stays Nothing
    ''' until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing
    ''' <summary>
    ''' These fields have no initializer, yet they are Nothing at construction just like the ones
    ''' above.
    ''' </summary>
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip12 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel7 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip13 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox6 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip14 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel8 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip15 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox8 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox7 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip16 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip17 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox10 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox9 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TStripBtnSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' RemoveButton starts as Nothing like the others. Any Handles handler for it is bound only
    ''' when a button instance is assigned.
    ''' </summary>
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton = Nothing

End Class
