''' <summary>
''' Manage My Favorite (Total Scan): lists the saved favourites (GetAllFavorite) and deletes the
''' selected one (RemoveFavorite).
''' </summary>
Public Class frmManageFavorite
    Inherits Form

    Private lstFavorite As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        Text = "Manage My Favorite"
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(300, 300)
        Dim btnDelete As New Button With {.Text = "Delete", .Dock = DockStyle.Bottom}
        AddHandler btnDelete.Click, AddressOf btnDelete_Click
        Controls.Add(lstFavorite)
        Controls.Add(btnDelete)
    End Sub

    Private Sub frmManageFavorite_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        InitializeSymbolBgWorker()
    End Sub

    ''' <summary>Reloads the saved favourites (also after the settings change).</summary>
    Public Sub InitializeSymbolBgWorker()
        lstFavorite.Items.Clear()
        For Each oMyFavorite As MyFavorite In GetAllFavorite()
            lstFavorite.Items.Add(oMyFavorite.Name)
        Next
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        If lstFavorite.SelectedItem Is Nothing Then Exit Sub
        RemoveFavorite(CStr(lstFavorite.SelectedItem))
        lstFavorite.Items.Remove(lstFavorite.SelectedItem)
    End Sub
End Class
