''' <summary>
''' Compare Graph: pick the SET symbols to compare on the active chart (mdiPortal.frmCompareGraph);
''' the symbol list follows the symbols the portal knows (InitializeSymbolBgWorker).
''' </summary>
Public Class frmCompareGraph
    Inherits Form

    Public cmbSymbol As New ComboBox With {.Dock = DockStyle.Top, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.ListItems}

    Public Sub New()
        Text = "Compare Graph"
        Size = New Size(300, 100)
        Controls.Add(cmbSymbol)
    End Sub

    ''' <summary>Reloads the SET symbols into the symbol box.</summary>
    Public Sub InitializeSymbolBgWorker()
        cmbSymbol.Items.Clear()
        If dicSET IsNot Nothing Then cmbSymbol.Items.AddRange(dicSET.Keys.ToArray())
    End Sub
End Class
