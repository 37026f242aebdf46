''' <summary>The standard themes' names (mdlFunctions.CheckStandardTheme); web pages take Blue for any other theme.</summary>
Public NotInheritable Class eStandardTheme
    Public Const Blue As String = "Blue"
    Public Const Pink As String = "Pink"
    Public Const Dark As String = "Dark"
    Public Const Green As String = "Green"
    Public Const Yellow As String = "Yellow"
End Class

''' <summary>The size of the controls a theme asks for (clsColorSetting.SizeControl).</summary>
Public Enum CONTROL_MODE
    [DEFAULT] = 0
    TOUCH_SCREEN = 1
End Enum
