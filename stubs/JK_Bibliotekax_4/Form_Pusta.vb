' Stand-in for the maker's library JK_Bibliotekax_4: the empty base form of its programs, with the
' status bar and its Opcje menu: the settings window and the start with the system.
Public Class Form_Pusta
    Inherits Form

    Private Const _Klucz_Run As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>The status bar at the bottom, hidden until a program shows it.</summary>
    Public JK_Status_Bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 22, .Visible = False}
    Public TS_Lewy As New StatusStrip With {.Dock = DockStyle.Fill, .SizingGrip = False}
    Public TSL_Status As New ToolStripStatusLabel With {.Spring = True, .TextAlign = Drawing.ContentAlignment.MiddleLeft}
    Public TSP1 As New ToolStripProgressBar With {.Visible = False, .Style = ProgressBarStyle.Marquee}
    Public TSDDB_Opcje As New ToolStripDropDownButton("Opcje")
    Public WithEvents TSMI_Opcje As New ToolStripMenuItem("Ustawienia...")
    ''' <summary>Start with the system; hidden unless a program shows it.</summary>
    Public WithEvents TSMI_AutoStart As New ToolStripMenuItem("Uruchamiaj z systemem") With {.Visible = False}
    Public _Form_Opcje As New Form_Opcje

    Public Sub New()
        TSDDB_Opcje.DropDownItems.AddRange(New ToolStripItem() {TSMI_Opcje, TSMI_AutoStart})
        TS_Lewy.Items.AddRange(New ToolStripItem() {TSL_Status, TSP1, TSDDB_Opcje})
        JK_Status_Bar.Controls.Add(TS_Lewy)
        Controls.Add(JK_Status_Bar)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Using _Klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(_Klucz_Run)
            TSMI_AutoStart.Checked = _Klucz.GetValue(Application.ProductName) IsNot Nothing
        End Using
        MyBase.OnLoad(e)
    End Sub

    Private Sub TSMI_Opcje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Opcje.Click
        _Form_Opcje.ShowDialog(Me)
    End Sub

    ''' <summary>Writes or removes the program's path under Run of HKEY_CURRENT_USER.</summary>
    Private Sub TSMI_AutoStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_AutoStart.Click
        Using _Klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(_Klucz_Run)
            If TSMI_AutoStart.Checked Then
                _Klucz.DeleteValue(Application.ProductName, False)
            Else
                _Klucz.SetValue(Application.ProductName, Application.ExecutablePath)
            End If
        End Using
        TSMI_AutoStart.Checked = Not TSMI_AutoStart.Checked
    End Sub
End Class
