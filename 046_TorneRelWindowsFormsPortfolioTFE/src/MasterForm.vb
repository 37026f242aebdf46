''' <summary>
''' Base form of the part's dialogs (frmSetting). It adds nothing to Form yet.
''' </summary>
Public Class MasterForm
    Inherits Form
End Class
