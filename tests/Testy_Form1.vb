Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Licencja

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The jobs of the program through Form1, as the program builds it. tests/run starts Xvfb with a
''' window manager and the FTP server (user jk, password haslo), and hands its address and folder
''' on in JK_FTP_ADRES and JK_FTP_KATALOG.
''' </summary>
Public Class Testy_Form1
    Implements IDisposable

    ''' <summary>
    ''' The Run key of HKEY_CURRENT_USER, the same path Form_Pusta uses; the AutoStart test reads
    ''' the program's value there directly to see what the menu item wrote.
    ''' </summary>
    Private Const _Klucz_Run As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Private ReadOnly _Ftp As String = Environment.GetEnvironmentVariable("JK_FTP_KATALOG")
    ''' <summary>
    ''' A fresh folder under the temp path for each test instance; the GUID in "N" form keeps runs
    ''' apart, and Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly _Katalog As String = Path.Combine(Path.GetTempPath(), "jk_testy_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _Dysk As String = Path.Combine(_Katalog, "dane")
    Private ReadOnly _Wyslane As String = Path.Combine(_Katalog, "wyslane")
    Private ReadOnly _Log As String = Path.Combine(_Katalog, "log")
    Private _Form As Form1

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. Deleting the
    ''' settings key (False: no error if it is missing) makes Ustal_Connection store the initial
    ''' values again. Resetting the demo flag undoes a previous test switching it off.
    ''' </summary>
    Public Sub New()
        Registry.CurrentUser.DeleteSubKeyTree("Software\JK\" & Application.ProductName, False)
        _Czy_Wersja_Demo = True
        For Each _K As String In {_Dysk, _Wyslane, _Log}
            Directory.CreateDirectory(_K)
        Next
        ' Removes uploads left by an earlier test, since several tests assert the exact list of
        ' names on the server.
        For Each _Plik As String In Directory.GetFiles(_Ftp)
            File.Delete(_Plik)
        Next
    End Sub

    ''' <summary>
    ''' Runs after each test. The form is disposed before its folders are removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Zamknij()
        Directory.Delete(_Katalog, True)
    End Sub

    Private Sub Zamknij()
        ' Nothing to close when the test never built a form.
        If _Form Is Nothing Then Exit Sub
        ' Mono does not put a NotifyIcon into the container that it is given, so the form's Dispose
        ' leaves it, and its finalizer fails when the process ends.
        _Form.NotifyIcon1.Dispose()
        _Form.Dispose()
    End Sub

    ''' <summary>Builds and shows Form1 as the program does; a form shown before is closed.</summary>
    Private Function Uruchom() As Form1
        ' Closing the previous form before building a new one lets a test imitate a restart of the
        ' program, reading its settings back through a second Form1.
        Zamknij()
        _Form = New Form1
        _Form.Show()
        ' Lets the messages queued by Show be handled before the test inspects the form.
        Application.DoEvents()
        Return _Form
    End Function

    ''' <summary>Points the settings at the test's folders and the local FTP server.</summary>
    Private Sub Ustaw(Optional ByVal _Haslo As String = "haslo")
        ' Ustal_Connection writes an initial value only for a missing setting, so values stored
        ' here before Uruchom are kept. The names must match those in DGV_Par_Dodatkowe.
        Rejestr_Zapisz("Adres FTP", Environment.GetEnvironmentVariable("JK_FTP_ADRES"), False)
        Rejestr_Zapisz("Użytkownik FTP", "jk", False)
        ' The parameter lets the login test pass a wrong password.
        Rejestr_Zapisz("Hasło FTP", _Haslo, False)
        Rejestr_Zapisz("Katalog na dysku", _Dysk, False)
        Rejestr_Zapisz("Katalog wysłanych na dysku", _Wyslane, False)
        Rejestr_Zapisz("Katalog LOG na dysku", _Log, False)
    End Sub

    Private Sub Plik(ByVal _Nazwa As String, Optional ByVal _Tresc As String = "1;2")
        File.WriteAllText(Path.Combine(_Dysk, _Nazwa), _Tresc)
    End Sub

    Private Function Nazwy(ByVal _K As String) As String()
        ' Sorted by name, so tests can compare with a fixed array whatever order GetFiles returns.
        Return Directory.GetFiles(_K).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n).ToArray
    End Function

    Private Function Log() As String
        ' Single throws unless exactly one LOG_*.txt exists, so a test also fails when the export
        ' wrote no log or several.
        Return File.ReadAllText(Directory.GetFiles(_Log, "LOG_*.txt").Single)
    End Function

    ''' <summary>Runs the action on the first modal window that opens.</summary>
    Private Sub Gdy_Okno(ByVal _Akcja As Action(Of Form))
        ' The Tick handler runs on the UI thread while PerformClick is blocked inside a modal
        ' window's message loop, so the action runs from within that loop. The demo test expects
        ' the message box of JK_Czy_Demo to be found here, with its caption as Text.
        Dim _Timer As New Timer With {.Interval = 100}
        AddHandler _Timer.Tick, Sub()
                                    For Each _Okno As Form In Application.OpenForms
                                        If _Okno.Modal Then
                                            ' Disposed before acting, so the action runs at most
                                            ' once even if another modal window opens.
                                            _Timer.Dispose()
                                            _Akcja(_Okno)
                                            Exit For
                                        End If
                                    Next
                                End Sub
        _Timer.Start()
    End Sub

    Private Sub Czekaj(ByVal _Warunek As Func(Of Boolean))
        ' Polls for up to 20 seconds, pumping messages so the form's timer keeps ticking. It then
        ' asserts the condition once more, so a timeout fails the test.
        Dim _Koniec As Date = Now.AddSeconds(20)
        While Not _Warunek() AndAlso Now < _Koniec
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(_Warunek())
    End Sub

    <Fact>
    Public Sub Start_Zapisuje_Ustawienia_I_Pokazuje_Wersje_Demo()
        Dim f As Form1 = Uruchom()

        ' The version is that of the entry assembly, here the test runner's.
        Assert.Matches("^Eksport plików na FTP \[ver\.[0-9.]+\]  wersja demo$", f.Text)
        Assert.Equal("Oczekiwanie na eksport...", f.TSL_Status.Text)
        For Each _Par As String() In Module_JK_Tabele.DGV_Par_Dodatkowe
            Assert.Equal(_Par(1), Rejestr_Odczytaj(_Par(0), False))
        Next
        ' DGV_Par_Dodatkowe is a shared module list; the count guards against the form adding its
        ' settings twice.
        Assert.Equal(7, Module_JK_Tabele.DGV_Par_Dodatkowe.Count)
        Assert.Equal("60", Rejestr_Odczytaj("Interwal", False))
        Assert.True(Rejestr_Czy_jest("Parametry2", False))
        Assert.False(f.CheckBox_Automat.Checked)
    End Sub

    <Fact>
    Public Sub Eksport_Wysyla_Pliki_Csv_I_Przenosi_Je()
        Ustaw()
        Plik("a.csv", "1;2")
        Plik("b.csv", "3;4")
        Plik("c.txt")
        ' Turned off after the constructor set it, so the export actually sends.
        _Czy_Wersja_Demo = False

        ' The asserts follow with no waiting, so the export is expected to finish within the
        ' click.
        Uruchom().Button_Eksportuj.PerformClick()

        Assert.Equal("1;2", File.ReadAllText(Path.Combine(_Ftp, "a.csv")))
        Assert.Equal("3;4", File.ReadAllText(Path.Combine(_Ftp, "b.csv")))
        Assert.Equal({"c.txt"}, Nazwy(_Dysk))
        Assert.Equal({"a.csv", "b.csv"}, Nazwy(_Wyslane))
        ' One success line per uploaded file: a.csv and b.csv give 2. c.txt is neither sent nor
        ' moved.
        Assert.Equal(2, Log.Split(vbLf).Count(Function(l) l.Contains(" ; Zakończono eksport danych.Eksport przebiegł pomyślnie. [")))
        Assert.Equal("Oczekiwanie na eksport...", _Form.TSL_Status.Text)
    End Sub

    <Fact>
    Public Sub Eksport_W_Trybie_Aktywnym()
        Ustaw()
        ' Switches the FTP connection to active mode. The file must still arrive and leave the
        ' source folder.
        Rejestr_Zapisz("FTP active <Tak/Nie>", "tak", False)
        Plik("a.csv")
        _Czy_Wersja_Demo = False

        Uruchom().Button_Eksportuj.PerformClick()

        Assert.Equal({"a.csv"}, Nazwy(_Ftp))
        Assert.Empty(Nazwy(_Dysk))
    End Sub

    <Fact>
    Public Sub Eksport_W_Wersji_Demo_Nie_Wysyla()
        Ustaw()
        Plik("a.csv")
        Dim _Komunikat As String = Nothing
        Gdy_Okno(Sub(o)
                     ' Records the caption of the demo message box; closing it lets PerformClick
                     ' return.
                     _Komunikat = o.Text
                     o.Close()
                 End Sub)

        Uruchom().Button_Eksportuj.PerformClick()

        Assert.Equal("Wersja demo", _Komunikat)
        Assert.EndsWith(" ; Zakończono eksport danych.Wersja DEMO nie wykonuje eksportu!", Log.TrimEnd)
        Assert.Equal({"a.csv"}, Nazwy(_Dysk))
        Assert.Empty(Nazwy(_Ftp))
    End Sub

    <Fact>
    Public Sub Odrzucone_Logowanie_Zostawia_Plik()
        Ustaw("zle")
        Plik("a.csv")
        _Czy_Wersja_Demo = False

        Uruchom().Button_Eksportuj.PerformClick()

        Assert.Contains(" ; Zakończono eksport danych.Eksport z błędami! [", Log)
        ' 530 is the FTP reply to a refused login, which the log is expected to carry.
        Assert.Contains("530", Log)
        Assert.Equal({"a.csv"}, Nazwy(_Dysk))
        Assert.Empty(Nazwy(_Wyslane))
        Assert.Empty(Nazwy(_Ftp))
    End Sub

    <Fact>
    Public Sub Pusty_Katalog_Loguje_Brak_Danych()
        Ustaw()
        _Czy_Wersja_Demo = False

        Uruchom().Button_Eksportuj.PerformClick()

        Assert.EndsWith(" ; Zakończono eksport danych.Brak danych do eksportu.", Log.TrimEnd)
    End Sub

    <Fact>
    Public Sub Brak_Katalogu_Loguje_Blad_I_Wznawia_Eksport_Automatyczny()
        Ustaw()
        ' Without the data folder the export fails. With automatic mode on, the timer is still
        ' expected to be enabled afterwards.
        Directory.Delete(_Dysk)
        _Czy_Wersja_Demo = False
        Dim f As Form1 = Uruchom()
        f.CheckBox_Automat.Checked = True

        f.Button_Eksportuj.PerformClick()

        Assert.Contains(" ; Zakończono eksport danych.Eksport z błędami! [", Log)
        Assert.True(f.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub Eksport_Automatyczny_Odlicza_I_Wysyla_Przy_Zerze()
        Ustaw()
        Plik("a.csv")
        _Czy_Wersja_Demo = False
        Dim f As Form1 = Uruchom()

        f.CheckBox_Automat.Checked = True
        Assert.Equal("1", Rejestr_Odczytaj("Automat", False))
        Assert.True(f.GroupBox1.Enabled)
        Assert.True(f.Timer1.Enabled)

        ' Starting the countdown at 1 with 300 ms ticks reaches zero quickly. At zero the label
        ' reads 1 min and the file is still on disk. The following ticks send it and restart the
        ' count from Interwal, 60, so at 59 the label reads 60 min.
        f.__czas = 1
        f.Timer1.Interval = 300
        Czekaj(Function() f.__czas = 0)
        Assert.Equal("Kojejny eksport za 1 min.", f.Label_kolejne.Text)
        Assert.Equal({"a.csv"}, Nazwy(_Dysk))

        Czekaj(Function() f.__czas = 59)
        Assert.Equal("Kojejny eksport za 60 min.", f.Label_kolejne.Text)
        Assert.Equal({"a.csv"}, Nazwy(_Ftp))
        Assert.True(f.Timer1.Enabled)

        f.CheckBox_Automat.Checked = False
        Assert.Equal("0", Rejestr_Odczytaj("Automat", False))
        Assert.False(f.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub Interwal_I_Automat_Sa_Odtwarzane_Po_Starcie()
        Dim f As Form1 = Uruchom()
        ' Both controls store their values at once. The second Uruchom reads them back: count,
        ' label and timer all come from the stored 15.
        f.NumericUpDown1.Value = 15
        f.CheckBox_Automat.Checked = True
        Assert.Equal("15", Rejestr_Odczytaj("Interwal", False))

        f = Uruchom()

        Assert.Equal(15, f.NumericUpDown1.Value)
        Assert.Equal(15, f.__czas)
        Assert.Equal("Kojejny eksport za 15 min.", f.Label_kolejne.Text)
        Assert.True(f.CheckBox_Automat.Checked)
        Assert.True(f.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub Zminimalizowane_Okno_Znika_Z_Paska_Zadan()
        Dim f As Form1 = Uruchom()
        Assert.True(f.ShowInTaskbar)

        ' Asked again until the window manager, which may not manage the new window yet, does it.
        Czekaj(Function()
                   f.WindowState = FormWindowState.Minimized
                   Return Not f.ShowInTaskbar
               End Function)
    End Sub

    <Fact>
    Public Sub Okno_Opcji_Zapisuje_Wartosci_Tylko_Po_OK()
        Ustaw()
        ' A second folder holding x.csv. The final export sends x.csv only if the value stored by
        ' OK is used.
        Dim _Inny As String = Directory.CreateDirectory(Path.Combine(_Katalog, "inny")).FullName
        File.WriteAllText(Path.Combine(_Inny, "x.csv"), "5;6")
        _Czy_Wersja_Demo = False
        Dim f As Form1 = Uruchom()
        Dim _Wiersze As DataGridViewRow() = Nothing
        ' Finds the row by its name cell and sets its value cell. It also keeps the rows, so the
        ' asserts can check them after the dialog closes.
        Dim _Zmien = Sub(o As Form, _Wartosc As String)
                         _Wiersze = DirectCast(o, Form_Opcje).DGV_Opcje.Rows.Cast(Of DataGridViewRow).ToArray
                         _Wiersze.Single(Function(w) w.Cells(0).Value = "Katalog na dysku").Cells(1).Value = _Wartosc
                     End Sub

        Gdy_Okno(Sub(o)
                     _Zmien(o, _Inny)
                     ' Click saves every row; the button's DialogResult then closes the dialog.
                     DirectCast(o, Form_Opcje).Button_OK.PerformClick()
                 End Sub)
        f.TSMI_Opcje.PerformClick()

        Assert.Equal(7, _Wiersze.Length)
        ' The first row pairs "Adres FTP" with the address Ustaw stored. Rows follow the order of
        ' DGV_Par_Dodatkowe and show the stored values.
        Assert.Equal({"Adres FTP", Environment.GetEnvironmentVariable("JK_FTP_ADRES")}, _Wiersze(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))
        Assert.Equal(_Inny, Rejestr_Odczytaj("Katalog na dysku", False))

        Gdy_Okno(Sub(o)
                     _Zmien(o, _Dysk)
                     ' Closed without OK: the edited value must not be saved.
                     o.Close()
                 End Sub)
        f.TSMI_Opcje.PerformClick()
        Assert.Equal(_Inny, Rejestr_Odczytaj("Katalog na dysku", False))

        ' A new form reads the stored folder, so only x.csv reaches the server.
        Uruchom().Button_Eksportuj.PerformClick()
        Assert.Equal({"x.csv"}, Nazwy(_Ftp))
    End Sub

    <Fact>
    Public Sub AutoStart_Wpisuje_I_Usuwa_Sciezke_Programu()
        ' CreateSubKey opens the Run key, creating it if needed, and reads the program's value:
        ' Nothing when there is none.
        Dim _Run As Func(Of Object) = Function() Registry.CurrentUser.CreateSubKey(_Klucz_Run).GetValue(Application.ProductName)
        Assert.False(Uruchom().TSMI_AutoStart.Checked)

        _Form.TSMI_AutoStart.PerformClick()
        Assert.Equal(Application.ExecutablePath, _Run())
        ' A new form's OnLoad sets the check from the Run key, so the state survives a restart.
        Assert.True(Uruchom().TSMI_AutoStart.Checked)

        ' The second click deletes the value, and the item is unchecked again.
        _Form.TSMI_AutoStart.PerformClick()
        Assert.Null(_Run())
        Assert.False(_Form.TSMI_AutoStart.Checked)
    End Sub
End Class
