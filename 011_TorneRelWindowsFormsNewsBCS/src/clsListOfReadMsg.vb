' Keeps the IDs of news messages the user has opened and saves them as XML. clsNewsIDList
' serialises itself, including the ListOfReadMsg property, into BCSMsg.xml inside a given folder.
' ChkOpenMsg answers whether an ID is in that list, and clsListView uses it to mark rows as read.
Imports System.Xml.Serialization
Imports System.IO
' The shape that 069 and 006 use under prjNews.
Namespace Global.prjNews
Public Class clsNewsID
    Private _NewsID As String
    Public Property NewsID() As String
        Get
            Return _NewsID
        End Get
        Set(ByVal value As String)
            _NewsID = value
        End Set
    End Property
End Class
Public Class clsNewsIDList
    Private _ListOfReadMsg As New List(Of clsNewsID)
    Public Property ListOfReadMsg As List(Of clsNewsID)
        Get
            Return _ListOfReadMsg
        End Get
        Set(value As List(Of clsNewsID))
            _ListOfReadMsg = value
        End Set
    End Property
    Public Sub Save(strXmlPath As String)
        Try
            ' Dir returns an empty string when no normal file matches the path, so CreateDirectory
            ' runs. That call has no effect when the folder already exists.
            If Dir(strXmlPath) = "" Then
                My.Computer.FileSystem.CreateDirectory(strXmlPath)
            End If

            Dim xmlSerial As New XmlSerializer(GetType(clsNewsIDList))
            ' The StreamWriter overwrites any earlier file, so each save replaces the whole list.
            Using objStreamWriter As New StreamWriter(strXmlPath & "\BCSMsg.xml")
            xmlSerial.Serialize(objStreamWriter, Me)
            objStreamWriter.Close()
            End Using
        Catch ex As Exception
            Throw New Exception("clsListOfReadMsg Sub Save " & ex.Message)
        End Try

    End Sub
    Public Function ChkOpenMsg(strNewsID As String) As Boolean
        Try
            ' A linear scan that stops at the first equal ID. An empty list gives False.
            For Each Msg As clsNewsID In _ListOfReadMsg
                If Msg.NewsID = strNewsID Then
                    Return True
                End If
            Next
        Catch ex As Exception
            Throw New Exception("clsListOfReadMsg Sub ChkOpenMsg " & ex.Message)
        End Try
        Return False
    End Function
End Class
End Namespace
