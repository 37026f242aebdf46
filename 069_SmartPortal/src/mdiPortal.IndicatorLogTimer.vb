' Declares a Windows Forms timer field on the form's partial class.
Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents without New, so it stays Nothing until assigned.
    ''' </summary>
    Public WithEvents TimerSendIndiToMonGODB As System.Windows.Forms.Timer

End Class
