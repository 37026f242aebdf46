' Models commission settings. Each clsCommission pairs a contract-count range (MinContract,
' MaxContract) with a commission text and a display text. clsCommissionCollection keeps these
' entries in one list and inherits from SerializeProvider in the imported serialization library.
' The class itself neither orders the entries nor checks them for overlap.
Imports TorneRel.Libraries.Serialization

Public Class clsCommission
    Private _MinContract As Integer
    Private _MaxContract As Integer
    Private _Commission As String
    Private _ShowContract As String
    Public Property ShowContract() As String
        Get
            Return _ShowContract
        End Get
        Set(ByVal value As String)
            _ShowContract = value
        End Set
    End Property
    Public Property Commission() As String
        Get
            Return _Commission
        End Get
        Set(ByVal value As String)
            _Commission = value
        End Set
    End Property
    Public Property MaxContract() As Integer
        Get
            Return _MaxContract
        End Get
        Set(ByVal value As Integer)
            _MaxContract = value
        End Set
    End Property
    Public Property MinContract() As Integer
        Get
            Return _MinContract
        End Get
        Set(ByVal value As Integer)
            _MinContract = value
        End Set
    End Property
End Class

Public Class clsCommissionCollection
    Inherits SerializeProvider

    Private _Setting As New List(Of clsCommission)
    Public Property Setting() As List(Of clsCommission)
        Get
            Return _Setting
        End Get
        Set(ByVal value As List(Of clsCommission))
            _Setting = value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so the clone's Setting refers to the same List object
    ''' as the original. Adding, removing or editing entries through either copy shows up in both;
    ''' only assigning a new list to Setting separates them.
    ''' </summary>
    Public Function Clone() As clsCommissionCollection
        Return DirectCast(Me.MemberwiseClone, clsCommissionCollection)
    End Function

End Class
