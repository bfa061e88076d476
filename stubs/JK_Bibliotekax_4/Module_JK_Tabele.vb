' Stand-in for the maker's library JK_Bibliotekax_4: its tables.
Public Module Module_JK_Tabele
    ''' <summary>The program's own settings, each a String() {name, initial value}.</summary>
    Public DGV_Par_Dodatkowe As New ArrayList
End Module
