' Declares part of a Windows Forms user control: a column-customizing form field and a web service
' proxy field, both WithEvents so their events can be bound by Handles clauses.
#Region "Imports"
Imports System.ServiceModel
Imports TorneRel.Libraries.Warrant
Imports System.Runtime.Serialization.Formatters.Binary
Imports TorneRel.Libraries
Imports System.Media
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.StockGridView
Imports System.Web.Services
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter

#End Region

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Declare Varriable"

#Region "Declare control"
    ''' <summary>
    ''' Starts as Nothing; its event handlers attach only once a form instance is assigned.
    ''' </summary>
    Private WithEvents FrmCustomize As frmCustomizeColumn
    ''' <summary>
    ''' Built by the field initializer, so each control instance gets its own proxy before its
    ''' constructor body runs.
    ''' </summary>
    Private WithEvents wsDesc As New TorneRel.Libraries.WebService.wsRef.Service

#End Region


#End Region

#Region "Declare Event"
#Region "Event From UserControl"
#End Region

#End Region

End Class
