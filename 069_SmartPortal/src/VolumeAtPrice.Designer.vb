Partial Class VolumeAtPrice
    Inherits SmartPortal.frmMainModule
    Friend WithEvents wcVolumeAtPrice1 As prjVolumeAtPrice.wcVolumeAtPrice
End Class
