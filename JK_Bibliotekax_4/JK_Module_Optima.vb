' The work with Optima through its COM objects: the choice of the company, the login to it and the
' logout, and a contractor made from an EPP file's data.
Public Module JK_Module_Optima

    Public JK_OPT_Login As CDNBase.ILogin
    Public JK_OPT_Sesja As CDNBase.AdoSession

    Private JK_OPT_Aplikacja As CDNBase.Application

    ' Fills the form's ComboBox_Bazy_Wielofirmowosc with the companies, the current one chosen. A
    ' company chosen while the form's _load is False becomes the current one, and the form's Load
    ' runs again with _load True.
    Public Sub JK_OPT_Wielofirmowosc(_form As Object, _Opcja As Boolean)

        Dim lista As ComboBox = _form.ComboBox_Bazy_Wielofirmowosc

        RemoveHandler lista.SelectedIndexChanged, AddressOf Zmiana_Firmy

        lista.DisplayMember = "Baz_Nazwa"
        lista.ValueMember = "Baz_NazwaBazy"
        lista.DataSource = Tabela_Select("Baz_Nazwa, Baz_NazwaBazy", "CDN.Bazy", "", "Baz_BazID", True, 0)
        lista.SelectedValue = _Firma_Baza

        AddHandler lista.SelectedIndexChanged, AddressOf Zmiana_Firmy

    End Sub

    Private Sub Zmiana_Firmy(sender As Object, e As EventArgs)

        Dim form As Object = sender.FindForm()

        If form._load Then Return

        _Firma_Nazwa = sender.Text
        _Firma_Baza = sender.SelectedValue

        form._load = True
        GetType(Form).GetMethod("OnLoad", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {EventArgs.Empty})

    End Sub

    ' Logs in to the company (Nothing: the current one) as the operator (Nothing: the one in App.config)
    ' with the password in App.config; says why not and gives False when it can't. The other
    ' arguments of the callers' form are not used.
    Public Function JK_CDN_Logowanie_OPT(_Moduly As String, _Firma As String, ByRef _oOpt As CDNBase.Application, ByRef _Login As CDNBase.ILogin,
                                         _Opcja5 As Boolean, _Operator As String, _Opcja7 As Boolean) As Boolean
        Try
            _Login = _oOpt.Login(If(_Operator, ConfigurationManager.AppSettings("Optima_Operator")), ConfigurationManager.AppSettings("Optima_Haslo"),
                                 If(_Firma, _Firma_Nazwa), _Moduly.Split(";"))
            JK_OPT_Aplikacja = _oOpt
            Form_Status_Dodaj_Opis("#ZZalogowano do Optimy, firma " & If(_Firma, _Firma_Nazwa) & ".", False, "", False, False)
            Return True
        Catch ex As Exception
            _Bledy_Obsluga_Komunikatow_Catch("#CNie udało się zalogować do Optimy!", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)
            Return False
        End Try
    End Function

    ' Logs out of the application (Nothing: the one of the last login).
    Public Sub Wylogowanie(_oOpt As CDNBase.Application, _Opcja As Boolean)
        JK_OPT_Sesja = Nothing
        JK_OPT_Login = Nothing
        Call If(_oOpt, JK_OPT_Aplikacja).UnlockApp()
    End Sub

    ' A new contractor in the session, from the file's data: acronym = its code, names, NIP digits,
    ' NIP country. It is saved now only with _Czy_Zapisac; else with the session's next Save.
    Public Function JK_OPT_Dodaj_KNT(_Login As CDNBase.ILogin, _Sesja As CDNBase.AdoSession, _Podmiot As JK_Struktury.Kontrahent,
                                     _Czy_Zapisac As Boolean, _Czy_Status As Boolean) As CDNHeal.Kontrahent

        Dim kontrahent As CDNHeal.Kontrahent = _Sesja.CreateObject("CDN.Kontrahenci").AddNew()

        kontrahent.Akronim = _Podmiot.Kod
        kontrahent.Nazwa1 = _Podmiot.Nazwa1
        kontrahent.Nazwa2 = _Podmiot.Nazwa2
        kontrahent.Nazwa3 = _Podmiot.Nazwa3
        kontrahent.Nip = _Podmiot.Nip.Replace("-", "").Trim
        kontrahent.NipKraj = _Podmiot.Nip_Kraj

        If _Czy_Zapisac Then _Sesja.Save()
        If _Czy_Status Then Form_Status_Dodaj_Opis("#NZakładam kontrahenta " & _Podmiot.Kod & ".", False, "", False, False)

        Return kontrahent

    End Function

End Module
