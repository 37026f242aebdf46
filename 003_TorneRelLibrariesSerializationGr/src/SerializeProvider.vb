Imports System.Xml.Serialization
Imports System.IO
Imports TorneRel.Libraries.Compression

Public Class SerializeProvider
    Implements IDisposable
    Public Sub New()
    End Sub

    Public Overridable Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal Value As String)
            _Filename = Value
        End Set
    End Property

    Public Overridable Sub Save()
        ' With an empty filename, nothing is saved and no error is raised.
        If Filename.Length > 0 Then
            Save(Filename)
        End If
    End Sub

    Public Overridable Sub Save(ByVal filename As String)
        Try
            ' Stored before any work, so the parameterless Save reuses this name even if this
            ' save fails.
            _Filename = filename
            Dim VL_stream As FileStream : Dim VL_data As String
            ' Serializing to a temporary file means a failed serialization leaves the existing
            ' file untouched.
            Dim VL_tempFileName As String = filename & ".tmp"
            Dim VL_file As New FileInfo(VL_tempFileName)
            If VL_file.Exists Then VL_file.Delete()
            VL_stream = New FileStream(VL_tempFileName, FileMode.Create)
            Try
                Save(VL_stream)
            Finally
                VL_stream.Close()
            End Try
            VL_file.CopyTo(filename, True)
            VL_file.Delete()

            ''''''''''''''''''' Make Compression Of the Data... First Version
            VL_data = My.Computer.FileSystem.ReadAllText(filename)
            VL_data = CompressData(VL_data)
            My.Computer.FileSystem.WriteAllText(filename & "_EFIN", VL_data, False)
            ' Only the compressed copy stays on disk after a successful save.
            ' The UIOption overload fails under Mono (it deletes as a directory); this one also deletes permanently.
            My.Computer.FileSystem.DeleteFile(filename)

        Catch ex As Exception
            ' Every failure reaches callers as an ArgumentException carrying only the original
            ' message.
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub

    Public Shared Function CompressData(ByVal Text As String) As String
        Try
            Dim VL_Compress As CompressString : Dim VL_data As String = ""
            ' The encoding and passphrase must match UnCompressData exactly, or saved files
            ' can't be read back.
            VL_Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8")) : VL_Compress.Passphrase = "<PASSPHRASE>"
            VL_Compress.UnCompressed = Text : VL_data = VL_Compress.Compressed
            Return VL_data
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    Public Shared Function UnCompressData(ByVal Text As String) As String
        Try
            Dim VL_Compress As CompressString : Dim VL_data As String = ""
            VL_Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8")) : VL_Compress.Passphrase = "<PASSPHRASE>"
            VL_Compress.Compressed = Text : VL_data = VL_Compress.UnCompressed
            Return VL_data
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    Protected Overridable Sub Save(ByVal stream As System.IO.FileStream)
        Try
            ' Serializes by the runtime type, so a derived class's public properties are
            ' written, and Load must be given that same type.
            Dim Xml As New XmlSerializer(Me.GetType())
            Xml.Serialize(stream, Me)
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub

    Public Shared Function Load(ByVal filename As String, ByVal newType As Type) As Object
        ''''''''''''''''''' Make Uncompression Of the Data... First Version
        Dim VL_file As New FileInfo(filename & "_EFIN")
        If VL_file.Exists = True Then
            Dim VL_data As String
            VL_data = My.Computer.FileSystem.ReadAllText(filename & "_EFIN")
            VL_data = UnCompressData(VL_data)
            ' The plain XML file must be written here, before the stream below opens it,
            ' because deserialization reads only the plain file.
            My.Computer.FileSystem.WriteAllText(filename, VL_data, False)
        End If

        ' Without the compressed file this returns a fresh empty instance, even when a plain
        ' XML file with the same name exists.
        If VL_file.Exists = False Then Return Activator.CreateInstance(newType)
        Dim Stream As New System.IO.FileStream(filename, IO.FileMode.Open)
        Load = Load(Stream, newType)
        Stream.Close()
    End Function

    Public Shared Function Load(ByVal stream As System.IO.FileStream, ByVal ObjType As Type) As Object
        Try
            Dim GraphSerializer As New XmlSerializer(ObjType)
            Load = GraphSerializer.Deserialize(stream)
        Catch
            ' Any deserialization failure returns Nothing rather than throwing, so callers
            ' must check for Nothing.
            Load = Nothing
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private _Filename As String = ""
End Class

' The area display types that 056 (TorneRel.Windows.Forms.StockChart) sends to the chart under this
' name; the values are those of 035's LineSerie.LineSerieTypes of the same names.
Public Enum AttributeEnumType
    Area_From_Point = 101
    Area_From_Point_Close = 102
    Step_Area_Close = 180
    Step_Area_Close_Open = 181
    Step_Area_Open = 182
    Step_Area_Open_Close = 183
End Enum
