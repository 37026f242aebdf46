' The template web service (SmartWSTemplate/Service.asmx) that frmImportFile asks for the hot keys
' of an exported template folder (Cmd 0096): the same SOAP ReturnValue(Key, Cmd, Param) as the
' data service of 022 wsRef.

Namespace Global.TorneRel.Libraries.WebServiceTemplate.WSService

    Public Class Service
        Inherits TorneRel.Libraries.WebService.wsRef.Service
    End Class

End Namespace
