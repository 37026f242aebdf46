' The page names of the fund board that its pages use and no part declared.

Partial Public Class wcFundPriceNormal

    ''' <summary>
    ''' A page's name after a reload: the chosen list (with the chosen asset management company when
    ''' there is one) and the page number, as the board names its pages, e.g. "EQUITY(2)".
    ''' </summary>
    Private Function GetDisplayText(ByVal oSelected As Object, ByVal intPage As Integer, ByVal strCate As String, ByVal cmb_bro As ToolStripComboBox) As String
        Dim strName As String = If(oSelected Is Nothing, strCate, oSelected.ToString.Trim)
        If cmb_bro IsNot Nothing AndAlso cmb_bro.SelectedItem IsNot Nothing Then strName = cmb_bro.SelectedItem.ToString.Trim & " " & strName
        Return strName & "(" & intPage & ")"
    End Function

End Class
