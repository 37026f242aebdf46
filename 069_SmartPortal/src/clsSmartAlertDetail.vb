' Serializable holder for a list of alert key strings, starting empty.
Imports TorneRel.Libraries.Serialization

Public Class clsSmartAlertDetail
    Inherits SerializeProvider

    Public ListOfSmartAlertKey As New List(Of String)
End Class
