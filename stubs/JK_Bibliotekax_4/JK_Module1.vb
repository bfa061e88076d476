' Stand-in for the maker's library JK_Bibliotekax_4: its connection module, without SQL.
Public Module JK_Module1
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Czy_Jest_SQL As Boolean
    Public _Sprawdzac_Wersje As Boolean

    ''' <summary>
    ''' No SQL here: stores each DGV_Par_Dodatkowe setting that is not stored yet with its initial
    ''' value and sets the form's Tag to True, so that the program goes on.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal _Form As Form, ByVal _Parametr As Boolean)
        For Each _Par As String() In DGV_Par_Dodatkowe
            If Not Rejestr_Czy_jest(_Par(0), False) Then Rejestr_Zapisz(_Par(0), _Par(1), False)
        Next
        _Form.Tag = True
    End Sub
End Module
