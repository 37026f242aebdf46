' Declares the designer half of a settings dialog derived from MasterForm: the controls for theme
' management, image browsing, control size, option check boxes, an authentication domain box and
' two radio-button pairs. It also holds the dialog's state: setting objects for the general,
' connection and font levels, one change flag per setting area, and a theme dictionary. Dispose
' releases the designer container before the base form is disposed.
Imports System.Threading
Imports Microsoft.Win32
Imports TorneRel.Libraries.WebService.wsRef
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialogSetting
    Inherits MasterForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when no designer component needed a container, and disposing is
        ' False on the finalizer path, where managed objects must not be touched, so both checks
        ' guard the call.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs last, so the container's components are released before the form's
        ' own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBoxTheme As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ListBoxTheme As System.Windows.Forms.ListBox
    Friend WithEvents BtUseTheme As System.Windows.Forms.Button
    Friend WithEvents BtDelete As System.Windows.Forms.Button
    Friend WithEvents BtNewTheme As System.Windows.Forms.Button
    Friend WithEvents BtUseTheme2 As System.Windows.Forms.Button
    Friend WithEvents CustomTabControl1 As CustomTabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents BtSaveImg As System.Windows.Forms.Button
    Friend WithEvents PanelImgSample As System.Windows.Forms.Panel
    Friend WithEvents BtBrowse As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxtheme As ComboBox
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As Label
    Friend WithEvents cbSizeControl As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents chkAlwaysUseDefault As CheckBox
    Friend WithEvents CheckBox_IRInfo As CheckBox
    Friend WithEvents CheckBox_FlashRealtime As CheckBox
    Friend WithEvents cbStartLastVersion As CheckBox
    Friend WithEvents tbDomain As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBoxAuthenDomain As GroupBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents rb_bc_2 As RadioButton
    Friend WithEvents rb_bc_1 As RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rb_ws_2 As RadioButton
    Friend WithEvents rb_ws_1 As RadioButton
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents cbBpRealtime As CheckBox
    Friend WithEvents cbBpWebService As CheckBox
    Friend WithEvents cbuseSmartbrowser As CheckBox
    Friend WithEvents cbExcludeDW As CheckBox
    Friend WithEvents lblInitializingSettings As Label

    ' Each object is corresponding to 1 level of setting
    Private ObjGeneral As clsGeneralSetting
    Private ObjConnection As clsConnectionSetting
    Private ObjFont As clsFontSetting
    ''' <summary>
    ''' One flag each for the color, connection, general and font areas; as Boolean fields they all
    ''' start False.
    ''' </summary>
    Private bColorChanged As Boolean
    Private _bConnectionChanged As Boolean
    Private bGeneralChanged As Boolean
    Private bFontChanged As Boolean ' Font
    Private bLoaded As Boolean ' variable to check setting 
    Public IsConnectionLoad As Boolean


    Dim NodeTheme As TreeNode
    ''' <summary>
    ''' Holds a single Thread reference and is Nothing until the dialog assigns one.
    ''' </summary>
    Dim ThreadIpport As Thread
    ''' <summary>
    ''' Keys are strings, so each key maps to exactly one clsColorSetting; calling Add with a key
    ''' already present throws an ArgumentException.
    ''' </summary>
    Dim ListTheme As Dictionary(Of String, clsColorSetting)
    Dim fdlg As OpenFileDialog

End Class
