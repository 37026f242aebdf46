''' <summary>
''' An empty public class that declares no members or behavior.
''' </summary>
Public Class FundScreener

End Class
