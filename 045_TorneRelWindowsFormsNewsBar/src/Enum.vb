''' <summary>
''' Option multimedia filterring.
''' </summary>
Public Enum enumMultimedia
    ''' <summary>
    ''' With_Multimedia
    ''' </summary>
    With_Multimedia = 0
    ''' <summary>
    ''' Without_Multimedia
    ''' </summary>
    Without_Multimedia = 1
    ''' <summary>
    ''' Multimedia_Only
    ''' </summary>
    Multimedia_Only = 2
End Enum

''' <summary>
''' Option language filterring.
''' </summary>
Public Enum enumLanguage
    ''' <summary>
    ''' This thought means that set the language option to thai-english
    ''' </summary>
    ThaiEng
    ''' <summary>
    ''' This thought means that set the language option to english
    ''' </summary>
    Eng
    ''' <summary>
    ''' This thought means that set the language option to thai
    ''' </summary>
    Thai
End Enum

''' <summary>
''' Generic enumeration for two option (YES or NO).
''' </summary>
Public Enum enumYesNo
    ''' <summary>
    ''' Represent uncheck status.
    ''' </summary>
    No = 0
    ''' <summary>
    ''' Represent check status.
    ''' </summary>
    Yes = 1
End Enum
