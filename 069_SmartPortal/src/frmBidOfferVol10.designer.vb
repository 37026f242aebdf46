Imports prjBidOfferVol10Spread
Partial Class frmBidOfferVol10
    Inherits SmartPortal.frmMainModule

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'frmBidOfferVol10
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "frmBidOfferVol10"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wcBidOfferVol10 As prjBidOfferVol10Spread.wcBidOfferVol

End Class
