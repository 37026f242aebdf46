Partial Class Forecast
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcForecast1 As prjForecast.wcForecast

End Class
