' Stand-in for the maker's library JK_Bibliotekax_4: the settings window of the base form. It lists
' the settings of DGV_Par_Dodatkowe with their stored values; OK stores them under the same names.
Public Class Form_Opcje
    Inherits Form

    Public DGV_Opcje As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
        .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Public WithEvents Button_OK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "Opcje"
        Size = New Drawing.Size(520, 300)
        DGV_Opcje.Columns.Add("Nazwa", "Nazwa")
        DGV_Opcje.Columns.Add("Wartosc", "Wartość")
        DGV_Opcje.Columns(0).ReadOnly = True
        Controls.Add(DGV_Opcje)
        Controls.Add(Button_OK)
        AcceptButton = Button_OK
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If Visible Then
            DGV_Opcje.Rows.Clear()
            For Each _Par As String() In DGV_Par_Dodatkowe
                DGV_Opcje.Rows.Add(_Par(0), Rejestr_Odczytaj(_Par(0), False))
            Next
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        DGV_Opcje.EndEdit()
        For Each _Wiersz As DataGridViewRow In DGV_Opcje.Rows
            Rejestr_Zapisz(_Wiersz.Cells(0).Value, If(_Wiersz.Cells(1).Value, ""), False)
        Next
    End Sub
End Class
