' The program's start and its globals: the configuration database, the current company, and what
' is done with a caught error.
Public Module JK_Module1

    Public MyApp_Par_Dodatkowe As New JK_Struktury.MyApp_Par_Dodatkowe_Class

    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean

    ' Where a caught error goes: a message box, a line in the status window, the log file.
    Public _Bledy_Do_Komunikatu As Boolean = True
    Public _Bledy_Do_Statusu As Boolean
    Public _Bledy_Do_Logu As Boolean

    ' The current company: its name (Baz_Nazwa, as Optima's login takes it) and its database.
    Public _Firma_Nazwa As String = ""
    Public _Firma_Baza As String = ""

    ' Takes the first company of the configuration database as the current one, checks the licence
    ' for _Moduly when asked to, and sets the form's Tag to True; when a database can't be reached,
    ' Tag stays False (and, with _Czy_Komunikat, a message says why).
    Public Sub Ustal_Connection(_form As Form, _Czy_Licencja As Boolean, _Moduly As String, _Czy_Komunikat As Boolean)

        _form.Tag = False

        Try
            Dim dt As DataTable = Tabela_Select("Baz_Nazwa, Baz_NazwaBazy", "CDN.Bazy", "", "Baz_BazID", True, 0)

            _Firma_Nazwa = dt.Rows(0)("Baz_Nazwa")
            _Firma_Baza = dt.Rows(0)("Baz_NazwaBazy")

            If _Czy_Licencja Then Sprawdz_Licencje(_Moduly)

            _form.Tag = True
        Catch ex As Exception
            If _Czy_Komunikat Then MessageBox.Show("Nie można połączyć się z bazą danych: " & ex.Message, "Import KB z EPP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public ReadOnly Property Plik_Logu As String
        Get
            Return IO.Path.Combine(Application.StartupPath, Application.ProductName & ".log")
        End Get
    End Property

    Public Sub _Bledy_Obsluga_Komunikatow_Catch(_Tekst As String, ex As Exception, _Tlo As JK_Funkcje_Graficzne._Tlo, _Ikona As JK_Funkcje_Graficzne._Ikona)

        Dim opis As String = If(_Tekst.StartsWith("#"), Mid(_Tekst, 3), _Tekst) & " " & ex.Message

        If _Bledy_Do_Komunikatu Then MessageBox.Show(opis, "Import KB z EPP", MessageBoxButtons.OK, CType(_Ikona, MessageBoxIcon))
        If _Bledy_Do_Statusu Then Form_Status_Dodaj_Linie(opis, Color.FromKnownColor(_Tlo))
        If _Bledy_Do_Logu Then IO.File.AppendAllText(Plik_Logu, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & opis & vbCrLf)

    End Sub

End Module
