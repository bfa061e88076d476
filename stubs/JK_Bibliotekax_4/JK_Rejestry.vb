' Stand-in for the maker's library JK_Bibliotekax_4: the settings of the running program, kept in
' one registry key under HKEY_CURRENT_USER. Every caller passes False as the last argument.
Public Module JK_Rejestry
    Private Function Klucz() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\JK\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(ByVal _Nazwa As String, ByVal _Wartosc As Object, ByVal _Parametr As Boolean)
        Using _Klucz As RegistryKey = Klucz()
            _Klucz.SetValue(_Nazwa, _Wartosc.ToString)
        End Using
    End Sub

    ''' <summary>The stored value, or Nothing when the setting is missing.</summary>
    Public Function Rejestr_Odczytaj(ByVal _Nazwa As String, ByVal _Parametr As Boolean) As Object
        Using _Klucz As RegistryKey = Klucz()
            Return _Klucz.GetValue(_Nazwa)
        End Using
    End Function

    Public Function Rejestr_Czy_jest(ByVal _Nazwa As String, ByVal _Parametr As Boolean) As Boolean
        Return Rejestr_Odczytaj(_Nazwa, _Parametr) IsNot Nothing
    End Function
End Module
