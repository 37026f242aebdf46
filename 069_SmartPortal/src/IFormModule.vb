' Declares what every form module exposes: properties for a Short template key, name, link flag
' and received message, plus calls to check a command, take text with a message type and symbol,
' start a web-service fetch and load a template.
Imports System.Windows.Forms
Imports TorneRel.Libraries.WebServiceTemplate

Public Interface IFormModule
    Property FormKeyStandardTemplate() As Short  '  20090520 -- Bug Fix --
    Property FormName() As String
    Property FormLink() As Boolean
    Property ReceiveMsg() As String
    Function CheckMsg(ByVal Cmd As String) As Boolean
    Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
    ''' <summary>
    ''' TypeSymbol here is a String parameter, not the TypeSymbol enum declared with the other
    ''' shared enums, so a value of that enum must be converted to text before it is passed.
    ''' </summary>
    Sub StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) ' --Template2013--
    Sub LoadTemplate()
    ''' <summary>
    ''' Only Title and Name are required; every row, column and page bound defaults to 0 and
    ''' isSectorIndex to False when the caller omits them.
    ''' </summary>
    Sub SetMatrixCollection(ByVal Title As String, ByVal Name As String, Optional ByVal DefaultRows As Integer = 0, Optional ByVal MinR As Integer = 0, Optional ByVal MaxR As Integer = 0, Optional ByVal DefaultCols As Integer = 0, Optional ByVal MinC As Integer = 0, Optional ByVal MaxC As Integer = 0, Optional ByVal DefaultPages As Integer = 0, Optional ByVal MinPage As Integer = 0, Optional ByVal MaxPage As Integer = 0, Optional ByVal isSectorIndex As Boolean = False)
End Interface
