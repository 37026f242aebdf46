''' <summary>
''' Defines permission levels with explicit values 0 to 2, and a list of indicators headed by None.
''' </summary>
Public Enum enumPermission
    Unseen = 0
    Useable = 1
    Disable = 2
End Enum

''' <summary>
''' None takes 0, so UpCapture is 1 and Omega is 18.
''' </summary>
Public Enum enumIndicator
    None
    UpCapture
    ExcessReturn
    Skewness
    StandardDeviation
    DownsideDeviation
    RSquare
    Beta
    DownCapture
    PainRatio
    MaximumDrawdown
    Kurtosis
    ValueAtRisk
    SharpRatio
    SortinoRatio
    Alpha
    InformationRatio
    PainIndex
    Omega
End Enum
