' Saves an object as XML with XmlSerializer, using the object's runtime type, and loads such
' objects back through shared methods. Saving writes to a ".tmp" file beside the target first,
' then copies it over the target and deletes it. Load methods read from a path, a stream or an
' XmlDocument. Save(filename) keeps the path in Filename, so later parameterless Save calls reuse
' it.
Imports System.Xml.Serialization
Imports System.IO

Public Class SerializeProvider
    Implements IDisposable

#Region " Public Properties "
    Private _Filename As String = ""
    Public Overridable Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property
#End Region
#Region " Public Methods "
    Public Overridable Sub Save()
        ' An empty Filename means no path has been set yet, so the call does nothing.
        If Filename.Length > 0 Then
            Save(Filename)
        End If
    End Sub
    Public Overridable Sub Save(ByVal filename As String)
        Try
            ' The path is stored before any writing, so Filename changes even if this save then
            ' fails.
            _Filename = filename
            ' For example, "data.xml" is first written as "data.xml.tmp", and the target is
            ' overwritten only after the whole document is written.
            Dim strTempFilename As String = filename & ".tmp"
            Dim fileTemporary As New FileInfo(strTempFilename)
            If fileTemporary.Exists Then
                fileTemporary.Delete()
            End If
            Dim stream As New FileStream(strTempFilename, FileMode.Create)
            Try
                Save(stream)
            Finally
                ' The temp file is closed here before CopyTo and Delete use it.
                stream.Close()
            End Try
            fileTemporary.CopyTo(filename, True)
            fileTemporary.Delete()
        Catch ex As Exception
            ' Any IO or serialization failure reaches the caller as an ArgumentException carrying
            ' only the original message.
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
#End Region
#Region " Protected Methods "
    Protected Overridable Sub Save(ByVal stream As FileStream)
        Try
            ' With the runtime type, a subclass is saved as itself, and the same type must be
            ' passed to Load.
            Dim ser As New XmlSerializer(Me.GetType)
            ser.Serialize(stream, Me)
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
#End Region
#Region " Shared Methods"
    Public Shared Function Load(ByVal filename As String, ByVal newType As System.Type) As Object
        Dim fileData As New FileInfo(filename)
        If Not fileData.Exists Then
            ' A missing file gives a new default instance of the type, which needs a public
            ' parameterless constructor.
            Return Activator.CreateInstance(newType)
        End If
        Dim stream As New FileStream(filename, FileMode.Open)
        Load = Load(stream, newType)
        stream.Close()
    End Function
    Public Shared Function Load(ByVal stream As FileStream, ByVal objType As Type) As Object
        Try
            Dim ser As New XmlSerializer(objType)
            Load = ser.Deserialize(stream)
        Catch
            ' Any error is caught here, so callers must check for Nothing.
            Load = Nothing
        End Try
    End Function
    Public Shared Function Load(ByVal xmlDocument As System.Xml.XmlDocument, ByVal objType As Type) As Object
        Try
            Dim ser As New XmlSerializer(objType)
            Dim xmlReader As System.Xml.XmlReader
            ' XmlNodeReader reads the in-memory document directly, without writing it back out as
            ' text.
            xmlReader = New System.Xml.XmlNodeReader(xmlDocument)
            Load = ser.Deserialize(xmlReader)
        Catch
            Load = Nothing
        End Try
    End Function
#End Region

#Region "IDisposable"

    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable dispose method, disposedValue flag added to implement standard model
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Put cleanup code in the preceding Dispose(disposing As Boolean) subroutine.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Subclasses can override Dispose(Boolean) to add their own cleanup.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
