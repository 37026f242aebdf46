Partial Class frmMainModule
    Inherits MasterForm

End Class
