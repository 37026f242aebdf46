' This folder's own module: the saved criteria profiles by name (file path of each), which frmInput
' checks a new name against.
Public Module mdlMain
    Public dictFileCriteriaXML As Dictionary(Of String, String) = New Dictionary(Of String, String)
End Module
