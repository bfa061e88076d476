' Stand-in for the maker's library JK_Bibliotekax_4: its helper functions.
Public Module Module_JK_Funkcje
    ''' <summary>The text, ending in the given character.</summary>
    Public Function JK_LastChar(ByVal _Tekst As String, ByVal _Znak As String) As String
        Return If(_Tekst.EndsWith(_Znak), _Tekst, _Tekst & _Znak)
    End Function

    ''' <summary>
    ''' Encodes the text (XOR with the key, or with "JK" when the key is empty, then Base64). Only
    ''' the encoding direction is called, and only that one is here.
    ''' </summary>
    Public Function JK_Kr(ByVal _Tekst As String, ByVal _Koduj As Boolean, ByVal _Klucz As String) As String
        If Not _Koduj Then Throw New NotSupportedException("JK_Kr: tylko kodowanie")
        If _Klucz = "" Then _Klucz = "JK"
        Dim _Bajty() As Byte = Text.Encoding.UTF8.GetBytes(_Tekst)
        For i As Integer = 0 To _Bajty.Length - 1
            _Bajty(i) = _Bajty(i) Xor AscW(_Klucz(i Mod _Klucz.Length)) And 255
        Next
        Return Convert.ToBase64String(_Bajty)
    End Function
End Module
