' Saves a SerializeProvider subclass to a temporary XML file and loads it back through the shared
' Load, which takes the target type. A missing file gives a default instance, and unreadable XML
' gives Nothing.
Imports System.IO
Imports TorneRel.Libraries.Serialization
Imports Xunit

Public Class Part014Tests

    ''' <summary>
    ''' The defaults "Dark" and 10 let the tests tell a loaded instance from a new default one.
    ''' </summary>
    Public Class Setting
        Inherits SerializeProvider
        Public Property Theme As String = "Dark"
        Public Property FontSize As Integer = 10
    End Class

    <Fact>
    Public Sub SaveThenLoadGivesTheSameValues()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Try
            Dim oSetting As New Setting With {.Theme = "Light", .FontSize = 14}
            oSetting.Save(strFile)
            ' No ".tmp" file is left beside the saved file.
            Assert.False(File.Exists(strFile & ".tmp"))
            Dim oLoaded As Setting = SerializeProvider.Load(strFile, GetType(Setting))
            Assert.Equal("Light", oLoaded.Theme)
            Assert.Equal(14, oLoaded.FontSize)
        Finally
            File.Delete(strFile)
        End Try
    End Sub

    <Fact>
    Public Sub MissingFileGivesDefaultAndBadXmlGivesNothing()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim oDefault As Setting = SerializeProvider.Load(strFile, GetType(Setting))
        Assert.Equal("Dark", oDefault.Theme)
        Try
            File.WriteAllText(strFile, "not xml")
            Assert.Null(SerializeProvider.Load(strFile, GetType(Setting)))
        Finally
            File.Delete(strFile)
        End Try
    End Sub

End Class
