' Serializable holder for a list of template strings, starting empty.
Imports TorneRel.Libraries.Serialization

Public Class clsStandardTemplate
    Inherits SerializeProvider
    Public ListStandardTemplate As New List(Of String)
End Class
