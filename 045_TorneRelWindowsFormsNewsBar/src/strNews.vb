''' <summary>
''' This object is used to represent the paramemter information during constructing
''' the web service.
''' </summary>
Public Structure strNews
    ''' <summary>
    ''' strNews is a Structure, so assigning it or passing it ByVal copies every field, and
    ''' changes made to a copy never reach the original. A default strNews holds Nothing in each
    ''' String field and 0 in each Integer field, so callers must set any value the web service
    ''' needs.
    ''' </summary>
    Public strTmp As String
    ''' <summary>
    ''' Topic
    ''' </summary>
    Public strTopic As String
    ''' <summary>
    ''' Source
    ''' </summary>
    Public strSource As String
    ''' <summary>
    ''' Sector
    ''' </summary>
    Public strSector As String
    ''' <summary>
    ''' Category
    ''' </summary>
    Public strCategory As String
    ''' <summary>
    ''' Start Date
    ''' </summary>
    Public strStartdate As String
    ''' <summary>
    ''' End Date
    ''' </summary>
    Public strEnddate As String
    ''' <summary>
    ''' News Source
    ''' </summary>
    Public strNewssource As String
    ''' <summary>
    ''' Where Date
    ''' </summary>
    Public intWheredate As Integer
    ''' <summary>
    ''' Prevtype
    ''' </summary>
    Public strPrevtype As String
    ''' <summary>
    ''' Language
    ''' </summary>
    Public strLanguage As String
    ''' <summary>
    ''' Prevnum
    ''' </summary>
    Public strPrevnum As String
    ''' <summary>
    ''' Multimedia
    ''' </summary>
    Public intMultimedia As Integer
    ''' <summary>
    ''' Gdirect
    ''' </summary>
    Public intGdirect As Integer
    ''' <summary>
    ''' Filter symbol
    ''' </summary>
    Public strFiltersymbol As String
    ''' <summary>
    ''' Except category
    ''' </summary>
    Public strExceptCatgory As String
End Structure
