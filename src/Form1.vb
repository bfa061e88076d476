' Uploads every .csv file from a configured folder to an FTP address, on a button click or on a
' countdown driven by Timer1, and keeps a timestamped log of each run. Folder paths, FTP
' credentials, the interval and the auto flag are named settings saved with Rejestr_Zapisz and
' read with Rejestr_Odczytaj. Form1_Load fills the controls from these settings while _load is
' True, so the change handlers skip writing values back. Eksport stops the timer while it runs and
' restarts it only when CheckBox_Automat is checked. After a successful upload, each file is moved
' to the sent folder.
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports System.Net
Imports JK_Bibliotekax_4.Module_JK_Licencja
Public Class Form1
    ''' <summary>
    ''' Countdown shown as minutes by Label_kolejne; Timer1_Tick starts an export when it reaches 0,
    ''' and Eksport resets it from NumericUpDown1.
    ''' </summary>
    Public __czas As Long
    ''' <summary>
    ''' True until Form1_Load finishes, so the handlers fired by its own control assignments don't
    ''' save settings back or start the countdown.
    ''' </summary>
    Public _load As Boolean = True

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        If _load Then Exit Sub

        ' A new interval restarts the countdown at once instead of waiting for the current one to
        ' run out.
        __czas = NumericUpDown1.Value

        Rejestr_Zapisz("Interwal", NumericUpDown1.Value, False)
        Label_kolejne.Text = "Kojejny eksport za " & __czas & " min."
        Label_kolejne.Visible = True
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        JK_Status_Bar.Visible = True
        TSL_Status.Visible = True
        TSL_Status.Text = "Oczekiwanie na eksport..."

        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)
        Me.Text = "Eksport plików na FTP [ver." & My.Application.Info.Version.ToString & "]" & IIf(_Czy_Wersja_Demo, "  wersja demo", "")

        ' The first run has no stored interval, so 60 is saved before it is read back into the
        ' control.
        If Not Rejestr_Czy_jest("Interwal", False) Then
            Rejestr_Zapisz("Interwal", 60, False)
        End If
        NumericUpDown1.Value = Rejestr_Odczytaj("Interwal", False)
        __czas = NumericUpDown1.Value

        Label_kolejne.Text = "Kojejny eksport za " & __czas & " min."
        ' Setting Checked here fires CheckBox_Automat_CheckedChanged, which enables the timer but
        ' skips saving because _load is still True.
        CheckBox_Automat.Checked = IIf(Rejestr_Odczytaj("Automat", False) = 1, True, False)

        _load = False
    End Sub

    Private Sub Button_Eksportuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Eksportuj.Click
        Eksport()
    End Sub

    Public Sub Eksport()
        ' Each run gets its own log named to the second, for example LOG_20240101_093000.txt; it
        ' is opened before the demo check, so demo runs are logged too.
        Dim LOG As IO.TextWriter = New IO.StreamWriter(JK_LastChar(Rejestr_Odczytaj("Katalog LOG na dysku", False).ToString.Trim, "\") & "LOG_" & Format(Now, "yyyyMMdd_HHmmss") & ".txt", True)

        Me.Refresh()

        TSP1.Visible = True
        TSL_Status.Text = "Eksportuję ..."
        TSL_Status.Visible = True
        TS_Lewy.Refresh()
        ' The timer is stopped during the run so that ticks processed by Application.DoEvents
        ' inside the loop can't start a second export.
        Timer1.Enabled = False

        Label_kolejne.Visible = False

        If _Czy_Wersja_Demo Then
            Call JK_Czy_Demo()
            TSP1.Visible = False
            TSL_Status.Visible = False

            LOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " ; Zakończono eksport danych.Wersja DEMO nie wykonuje eksportu!")
            LOG.Flush()
            LOG.Close()

            Exit Sub
        End If

        TS_Lewy.Refresh()

        Dim CATALOG_Dysk As String = JK_LastChar(Rejestr_Odczytaj("Katalog na dysku", False).ToString.Trim, "\")
        Dim URL_FTP As String = JK_LastChar(Rejestr_Odczytaj("Adres FTP", False).ToString.Trim, "/")
        Dim USER_FTP As String = Rejestr_Odczytaj("Użytkownik FTP", False).ToString.Trim
        Dim PASS_FTP As String = Rejestr_Odczytaj("Hasło FTP", False).ToString.Trim
        Dim USEPASIVE As Boolean
        ' Passive mode is the default: only "Tak" (trimmed, any case) switches to active, while
        ' "Nie", an empty value or anything else keeps UsePassive True.
        USEPASIVE = IIf(Rejestr_Odczytaj("FTP active <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK", False, True)

        Dim CATALOG_Wysłane As String = JK_LastChar(Rejestr_Odczytaj("Katalog wysłanych na dysku", False).ToString.Trim, "\")

        ' A missing or unreadable source folder is logged as a failed run, which still closes the
        ' log and restarts the timer below.
        Dim Plik() As String = Nothing
        Try
            Plik = IO.Directory.GetFiles(CATALOG_Dysk, "*.csv")
        Catch ex As Exception
            NotifyIcon1.ShowBalloonTip(150000, Me.Text, "Zakończono eksport danych." & vbCrLf & vbCrLf & "Eksport z błędami! [" & CATALOG_Dysk & "] " & vbNewLine & ex.Message, ToolTipIcon.Info)

            LOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " ; Zakończono eksport danych.Eksport z błędami! [" & CATALOG_Dysk & "] " & vbNewLine & ex.Message)
        End Try
        ' Three outcomes: Nothing means the listing failed and was already logged, an empty array
        ' means nothing to send, and otherwise each file is uploaded.
        If Plik IsNot Nothing AndAlso Plik.Length > 0 Then
            For Each _Plik As String In Plik
                ' Keeps only the bare file name, for example "c:\dir\a.csv" becomes "a.csv",
                ' because it is appended directly to the FTP address, the source folder and the
                ' sent folder.
                _Plik = Mid(_Plik, InStrRev(_Plik, "\") + 1)

                Dim status As String = "Eksport przebiegł pomyślnie."
                Try
                    ' Get the object used to communicate with the server.
                    Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(URL_FTP & _Plik) _
                                                      , System.Net.FtpWebRequest)

                    request.Credentials = New NetworkCredential(USER_FTP, PASS_FTP)
                    request.Method = WebRequestMethods.Ftp.UploadFile
                    ' Timeout is in milliseconds, so the request gives up after 10 seconds.
                    request.Timeout = 10000
                    request.Proxy = Nothing
                    request.UsePassive = USEPASIVE

                    ' Copy the contents of the file to the request stream.
                    Dim fileContents As Byte() =
                        System.IO.File.ReadAllBytes(CATALOG_Dysk & _Plik)
                    Using requestStream As System.IO.Stream = request.GetRequestStream
                        requestStream.Write(fileContents, 0, fileContents.Length)
                    End Using

                    ' The move runs only after the whole upload finished without an exception, so
                    ' a failed file stays in the source folder and is tried again next run; True
                    ' overwrites a same-named file already in the sent folder.
                    FileIO.FileSystem.MoveFile(CATALOG_Dysk & _Plik, CATALOG_Wysłane & _Plik, True)
                    status = status & " [" & _Plik & "]"

                    NotifyIcon1.ShowBalloonTip(1500, Me.Text, "Zakończono eksport danych." & vbCrLf & vbCrLf & status, ToolTipIcon.Info)

                    LOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " ; Zakończono eksport danych." & status)
                    LOG.Flush()
                Catch ex As Exception
                    status = "Eksport z błędami! [" & _Plik & "] " & vbNewLine & ex.Message
                    NotifyIcon1.ShowBalloonTip(150000, Me.Text, "Zakończono eksport danych." & vbCrLf & vbCrLf & status, ToolTipIcon.Info)

                    LOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " ; Zakończono eksport danych." & status)
                    LOG.Flush()
                End Try

                Application.DoEvents()
            Next
        ElseIf Plik IsNot Nothing Then
            NotifyIcon1.ShowBalloonTip(1500, Me.Text, "Zakończono eksport danych." & vbCrLf & _
                                                      vbCrLf & "Brak danych do eksportu.", ToolTipIcon.Info)

            LOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " ; Zakończono eksport danych.Brak danych do eksportu.")
            LOG.Flush()
        End If
        LOG.Flush()
        LOG.Close()

        TS_Lewy.Refresh()

        ' A manual export leaves the timer off when automatic mode is unchecked.
        Timer1.Enabled = CheckBox_Automat.Checked

        If CheckBox_Automat.Checked Then
            ' The countdown restarts from the full interval after every export, whether it was
            ' started by the button or by the timer.
            __czas = NumericUpDown1.Value
            Label_kolejne.Text = "Kojejny eksport za " & __czas & " min."
            Label_kolejne.Visible = True
        End If

        TSP1.Visible = False
        TSL_Status.Visible = True
        TSL_Status.Text = "Oczekiwanie na eksport..."
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If _load Then Exit Sub

        ' With an interval of 2, ticks show 2 and then 1; the third tick exports and resets to 2,
        ' so later exports come every 2 ticks.
        If __czas = 0 Then
            Eksport()

        End If

        Label_kolejne.Text = "Kojejny eksport za " & __czas & " min."

        ' The decrement comes after the label update, so the label shows the value before this
        ' tick counted down.
        __czas -= 1
        Label_kolejne.Refresh()
    End Sub

    Private Sub CheckBox_Automat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Automat.CheckedChanged
        GroupBox1.Enabled = CheckBox_Automat.Checked
        Timer1.Enabled = CheckBox_Automat.Checked

        If _load Then
            Exit Sub
        End If
        ' Stored as 1 or 0, which Form1_Load compares with 1 to restore the checkbox.
        Rejestr_Zapisz("Automat", IIf(CheckBox_Automat.Checked, 1, 0), False)
    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Me.WindowState = FormWindowState.Minimized Then
            ' When minimized, the window has no taskbar button and is reached through the tray
            ' icon.
            ShowInTaskbar = False
        Else
            ShowInTaskbar = True
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Restoring the window fires Form1_SizeChanged, which puts the taskbar button back.
        Me.WindowState = FormWindowState.Normal
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Each pair is a setting name that Eksport reads by the same key, together with an initial
        ' value.
        DGV_Par_Dodatkowe = New ArrayList

        DGV_Par_Dodatkowe.Add(New String() {"Adres FTP", "ftp://ftp.example"})
        DGV_Par_Dodatkowe.Add(New String() {"Użytkownik FTP", "xxx"})
        DGV_Par_Dodatkowe.Add(New String() {"Hasło FTP", "xxx"})
        DGV_Par_Dodatkowe.Add(New String() {"FTP active <Tak/Nie>", "Nie"})
        DGV_Par_Dodatkowe.Add(New String() {"Katalog na dysku", "c:\JK_Eksport_file2FTP"})
        DGV_Par_Dodatkowe.Add(New String() {"Katalog wysłanych na dysku", "c:\JK_Eksport_file2FTP\Wyslane"})
        DGV_Par_Dodatkowe.Add(New String() {"Katalog LOG na dysku", "c:\JK_Eksport_file2FTP\LOG"})

        TSMI_AutoStart.Visible = True


        ' These flags are set before Ustal_Connection is called with this form.
        _Wspolpraca_Z_Optima = False
        _Czy_Jest_SQL = False
        _Sprawdzac_Wersje = False
        Ustal_Connection(Me, True)

        ' When Ustal_Connection leaves the form's Tag False, End stops the whole application
        ' before the form is shown.
        If Me.Tag = False Then
            End
        End If
    End Sub
End Class
