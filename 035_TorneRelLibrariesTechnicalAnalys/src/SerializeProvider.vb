' Base class that saves an object's public state as XML and loads it back by type. Save writes to
' a temporary file first and copies it over the target only after serialization succeeds. Load
' returns a fresh instance when the file does not exist.
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.IO

Public Class SerializeProvider
    Implements IDisposable

    Private _Filename As String
    Private disposedValue As Boolean = False        ' To detect redundant calls


    ''' <summary>
    ''' Excluded from the XML so the path is not stored inside the file it names.
    ''' </summary>
    <XmlIgnore()> _
    Public Overridable Property FileName() As String
        Get
            Return _Filename
        End Get
        Set(ByVal Value As String)
            _Filename = Value
        End Set
    End Property

    Public Overridable Sub Save()
        ' Does nothing until a file name has been set, either by Save(fileName) or through the
        ' property.
        If Not String.IsNullOrEmpty(FileName) Then Me.Save(FileName)
    End Sub

    ''' <summary>
    ''' The temporary file gets a GUID name relative to the current directory. On a serialization
    ''' error it is closed and deleted, leaving any existing target untouched. Every error is
    ''' rethrown as an ArgumentException carrying only the original message.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String)
        Try
            Me._Filename = fileName

            Dim filegen As String = Guid.NewGuid.ToString
            Dim tempfile As String = filegen & ".tmp"
            Dim chleckfile As System.IO.FileInfo = New System.IO.FileInfo(tempfile)
            Dim stream As FileStream

            If chleckfile.Exists Then chleckfile.Delete()

            stream = New FileStream(tempfile, FileMode.Create)
            Try
                Me.Save(stream)
            Catch
                stream.Close()
                chleckfile.Delete()
                Throw
            End Try
            stream.Close()

            chleckfile.CopyTo(fileName, True)
            chleckfile.Delete()

        Catch ex As Exception
            Throw (New ArgumentException(ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Serializes with the runtime type, so the public members of a derived class are written too.
    ''' </summary>
    Protected Overridable Sub Save(ByVal stream As FileStream)
        Try
            Dim x As XmlSerializer = New XmlSerializer(Me.GetType())
            x.Serialize(stream, Me)
        Catch ex As Exception
            Throw (New ArgumentException(ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' A missing file is not an error: a new instance of newType is returned, which needs a public
    ''' parameterless constructor.
    ''' </summary>
    Public Shared Function Load(ByVal filename As String, ByVal newType As System.Type) As Object
        Dim chleckfile As System.IO.FileInfo = New System.IO.FileInfo(filename)
        Dim stream As FileStream

        If chleckfile.Exists Then
            stream = New FileStream(filename, FileMode.Open)
            Load = SerializeProvider.Load(stream, newType)
            stream.Close()
        Else
            Return Activator.CreateInstance(newType)
        End If

    End Function

    ''' <summary>
    ''' Any deserialization failure returns Nothing, so callers must check the result.
    ''' </summary>
    Public Shared Function Load(ByVal stream As FileStream, ByVal objType As System.Type) As Object
        Dim result As Object
        Dim x As XmlSerializer
        Try
            x = New XmlSerializer(objType)
            result = x.Deserialize(stream)
            Return result
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
