''' <summary>
''' Class use for keep information compress/extend template work space.
''' </summary>
''' <remarks></remarks>
Public Class clsUploadDownloadTemplate

   Public Property CustomerID As String
   Public Property TemplateTypeName As String
   ''' <summary>
   ''' This enum and TemplateTypeName are separate values. Nothing in this class keeps them
   ''' consistent.
   ''' </summary>
   Public Property TemplateTypeID As UploadDownloadTemplateType
   Public Property TemplateID As String
   Public Property TemplateValue As String
   Public Property TemplateName As String
   Public Property TemplateDesc As String
   Public Property TemplateHotkey As String
   ''' <summary>
   ''' The time stamp is kept as text and is never parsed here.
   ''' </summary>
   Public Property TemplateUpdateTimeStamp As String
   Public Property UserID As String

End Class
