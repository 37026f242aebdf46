#Region " Imports "
Imports TorneRel.Libraries.TechnicalAnalysis
#End Region

Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    Public autoSelectMaker As String = ""
    Public autoSelectExpert As String = ""
    ''' <summary>
    ''' The dialog starts in the AddNew state (PropertiesState is in frmIndicatorDialog.SimulateAndBuilderList.vb). Code
    ''' must set Update explicitly to treat it as editing an existing indicator.
    ''' </summary>
    Private FormStatus As PropertiesState = PropertiesState.AddNew
#Region "Private members"
    ''' <summary>
    ''' These lists are created with the form, so they start out empty rather than Nothing.
    ''' </summary>
    Private txtParams As New List(Of TextBox)
    Private lblParams As New List(Of Label)
    Private btnIncParams As New List(Of Button)
    Private btnDecParams As New List(Of Button)
    Private btnColorParams As New List(Of Button)
    Private b_load As Boolean = False
    ''' <summary>
    ''' Like the control lists above, this starts empty rather than Nothing.
    ''' </summary>
    Private oListTempIndy As New List(Of Indicator)
    Private HideIndyList As Boolean = False
#End Region

    Public Sub New()
        InitializeComponent()
        ' This must come after InitializeComponent, because Panel1 holds Nothing until it is
        ' created there. Assigning earlier would hand pnlClient Nothing.
        pnlClient = Panel1
    End Sub

End Class
