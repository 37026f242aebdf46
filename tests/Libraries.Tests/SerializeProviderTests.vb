' Checks that a SerializeProvider subclass saves its public properties to a file named with an
' _EFIN suffix whose contents do not show the saved text. The test then loads the properties back
' by type, and a missing file must yield a default instance.
Imports System.IO
Imports TorneRel.Libraries.Serialization.Graph
Imports Xunit

Public Class SerializeProviderTests

    Public Class Layout
        Inherits SerializeProvider
        Public Property Symbol As String = ""
        Public Property Rows As Integer
    End Class

    <Fact>
    Public Sub SavesCompressedAndLoadsBack()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Try
            Dim oLayout As New Layout With {.Symbol = "PTT", .Rows = 7}
            oLayout.Save(strFile)
            Assert.False(File.Exists(strFile))
            Assert.DoesNotContain("PTT", File.ReadAllText(strFile & "_EFIN"))

            Dim oLoaded As Layout = CType(SerializeProvider.Load(strFile, GetType(Layout)), Layout)
            Assert.Equal("PTT", oLoaded.Symbol)
            Assert.Equal(7, oLoaded.Rows)

            Dim oNew As Layout = CType(SerializeProvider.Load(strFile & ".none", GetType(Layout)), Layout)
            Assert.Equal("", oNew.Symbol)
        Finally
            ' Both names are deleted, since Save writes only the suffixed one.
            File.Delete(strFile)
            File.Delete(strFile & "_EFIN")
        End Try
    End Sub

End Class
