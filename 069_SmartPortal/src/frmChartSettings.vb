' Declares part of a designer-generated settings form derived from MasterForm: its controls and
' the fields other code can set, including a StockChart reference.
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Libraries.WebService
Imports System.Drawing.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmChartSettings
    Inherits MasterForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents cbAutoShowMenuPanel As System.Windows.Forms.CheckBox
    Friend WithEvents TabTool As System.Windows.Forms.TabPage
    Friend WithEvents cbAutotoolPeriod As System.Windows.Forms.CheckBox
    Friend WithEvents cbCalFiboLog As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSpaceRight As System.Windows.Forms.NumericUpDown

    Dim strSetting As String
    Public FrmGraph As StockChart
    Public OpenPriceStyle As Boolean
    Public OpenScaleX As Boolean
    Public OpenScaleY As Boolean
    Dim _fontName As String
    Dim _fontSize As Integer
    ''' <summary>
    ''' One declaration creates both Double fields, each starting at 0, visible to derived classes
    ''' and the same assembly.
    ''' </summary>
    Protected Friend m_LimitMax, m_LimitMin As Double
    Public ClickChangeCalendarView As Boolean

End Class
