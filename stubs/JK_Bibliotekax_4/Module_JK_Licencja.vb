' Stand-in for the licence check of the maker's library JK_Bibliotekax_4, which cannot be had. It
' always refuses: the licence is never confirmed, so every run of the program is the demo version.
Public Module Module_JK_Licencja
    Public _Czy_Wersja_Demo As Boolean = True

    ''' <summary>Tells the user that the demo version does not export.</summary>
    Public Sub JK_Czy_Demo()
        MessageBox.Show("Wersja demo programu nie wykonuje eksportu." & vbCrLf & "Licencja nie została potwierdzona.",
                        "Wersja demo", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Module
