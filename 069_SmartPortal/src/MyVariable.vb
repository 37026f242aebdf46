' Holds runtime state as public fields of a value type: status flags, queue use, size and position
' numbers, hotkey registration, news and symbol strings and the last form index.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.ThreeBestBidOffer

Public Structure MyVariable
    Public WorkOfflineStatus As Boolean
    Public FormRemovingStatus As Boolean
    Public FormClosingStatus As Boolean
    Public OpenInternalFormStatus As Boolean
    Public UseQueue As Boolean
    Public MaxHeight As Integer
    Public MaxWidth As Integer
    Public X As Integer
    Public Y As Integer
    ''' <summary>
    ''' LeftPos and TopPos are Single while X and Y are Integer, so converting between them rounds.
    ''' </summary>
    Public LeftPos As Single
    Public TopPos As Single
    Public HotkeyRegistered As Boolean
    Public NewsOption As String
    Public UserNewsSource As String
    Public SymbolPortList As String
    Public LastFormIndex As Integer
    Public SymbolList As String
End Structure
