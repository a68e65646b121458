' Imports cash and bank entries loaded by Wczytaj_Plik_EPP into a report chosen on the form, using
' the CDN COM objects, and can settle each new entry against VAT documents. The constructor
' registers the user-editable parameters, and Form1_Load fills the register and report combos.
' Button_Wczytaj_Click stores the loaded entries in JK_Struktury.ZapisyKB. Button_Zapisz_Click
' then logs in through Zapisz_PLIK, which calls JK_EPP_KB_Dodaj_ZapisKB to filter, add, save and
' settle the entries one by one. The parameter labels registered in New are later read back by
' exactly the same text, so a label changed in one place must change in all.
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.JK_Rejestry

Imports System.ComponentModel

Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne

Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Form_Status

Public Class Form1

    ''' <summary>
    ''' Public flag that no code in this class reads or sets after initialisation.
    ''' </summary>
    Public GenerujDokumenty_BLAD As Boolean = False
    Public _load As Boolean = True

    ''' <summary>
    ''' Set in Form1_Load from one cdn.Firma row; True when that row is missing.
    ''' </summary>
    Dim sprawdzanie_NIP As Boolean = True

    ''' <summary>
    ''' Registers the extra parameters with their defaults and groups, sets the library's error
    ''' routing and connects to the database before the form is shown.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each symbol list is a semicolon-separated string that Zapisz_PLIK splits into the cash
        ' and bank lists used to filter entries.
        MyApp_Par_Dodatkowe.AddNew("Importuj dokumenty przychodowe kasowe <KP;KP1;KP2>",
                                   "KP",
                                   "Dokumenty KB")

        MyApp_Par_Dodatkowe.AddNew("Importuj dokumenty rozchodowe kasowe <KW;KW1;KW2>",
                                   "KW",
                                   "Dokumenty KB")

        MyApp_Par_Dodatkowe.AddNew("Importuj dokumenty przychodowe bankowe <BP;BP1;BP2>",
                                   "BP",
                                   "Dokumenty KB")

        MyApp_Par_Dodatkowe.AddNew("Importuj dokumenty rozchodowe bankowe <BW;BW1;BW2>",
                                   "BW",
                                   "Dokumenty KB")

        ' List-type parameters offer only the given choices, and the import compares the stored
        ' value case-insensitively against "TAK" or "Numer obcy".
        MyApp_Par_Dodatkowe.AddNew("Czy przerwać import po wystąpieniu błędu <Tak/Nie>",
                                   "Nie",
                                   "Dokumenty KB",
                                   JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista,
                                   {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew("Jako numer obcy w Optimie użyj <Numer obcy/Opis>",
                                  "Numer obcy",
                                  "Dokumenty KB",
                                  JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista,
                                  {"Numer obcy", "Opis"})

        '#######################

        MyApp_Par_Dodatkowe.AddNew("Czy rozliczać dokumenty KB z dokumentami VAT <Tak/Nie>",
                                  "Tak",
                                  "Rozliczenia KB",
                                  JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista,
                                  {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew("Czy do odszukania dokumentu użyć numeru dokumentu z przedrostkiem <Tak/Nie>",
                                  "Tak",
                                  "Rozliczenia KB",
                                  JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista,
                                  {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew("Skąd pobrać numer dokumentu do rozliczenia <Numer obcy/Opis>",
                                  "Opis",
                                  "Rozliczenia KB",
                                  JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista,
                                  {"Numer obcy", "Opis"})

        '#######################

        JK_Dodaj_Handler_MouseEnter_Leave(Me)

        ' Library-wide flags read by the shared modules; errors go to the status window and the
        ' log rather than to a message box.
        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = True

        JK_Module1._Bledy_Do_Komunikatu = False
        JK_Module1._Bledy_Do_Statusu = True
        JK_Module1._Bledy_Do_Logu = True

        Ustal_Connection(Me, True, "KB;KP", True)

        ' Tag is checked after Ustal_Connection, which receives this form; when it compares equal
        ' to False the whole application ends here, before the form loads.
        If Tag = False Then
            End
        End If

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Status
        SS_Gorny.Visible = True
        SS_Dolny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        'Koduję datę i godzinę
        Rejestr_Zapisz("Parametry2",
                       JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        ' The caption shows the licence variant and the assembly version.
        Text = "Import KB z EPP [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"

        JK_OPT_Wielofirmowosc(Me, False)

        My.Application.DoEvents()

        ' Reads one company setting; sprawdzanie_NIP becomes True only when its value is "1".
        Dim dtF As DataTable = Tabela_Select("Fir_Wartosc", "cdn.Firma", "fir_numer=1494", "", False, 0)

        If dtF.Rows.Count > 0 Then
            sprawdzanie_NIP = dtF.Rows(0)("Fir_Wartosc") = "1"
        End If

        'Rejestry
        _load = False

        Dim dt As DataTable
        ' Lists active accounts with display text "[acronym] name"; Zapisz_PLIK later cuts the
        ' acronym back out of this text, so the format must stay as built here.
        dt = Tabela_Select("BRa_BRaID, '[' + BRa_Akronim + '] ' + BRa_Nazwa AS BRa_Akronim", "CDN.BnkRachunki", "(BRa_Nieaktywny = 0)", "'[' + BRa_Akronim + '] ' + BRa_Nazwa", False, 0)

        ' DisplayMember and ValueMember are set before DataSource so the binding uses them at once
        ' and SelectedValue holds BRa_BRaID.
        ComboBox_Rejestr.DisplayMember = "BRa_Akronim"
        ComboBox_Rejestr.ValueMember = "BRa_BRaID"

        ComboBox_Rejestr.DataSource = dt

        ' Loads the reports of the first account the same way
        ' ComboBox_Rejestr_SelectedIndexChanged does, selecting the first report when there is
        ' one.
        If ComboBox_Rejestr.SelectedIndex <> -1 Then
            Dim dt2 As DataTable
            Dim SQL As String

            'jak jest rejestr - odczytuję raport
            SQL = "(BRp_BRaID = " & ComboBox_Rejestr.SelectedValue & ")"

            dt2 = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("BRp_BRpID, BRp_NumerPelny", "CDN.BnkRaporty", SQL, "BRp_NumerPelny", False, 0)

            ComboBox_Raport.DisplayMember = "BRp_NumerPelny"
            ComboBox_Raport.ValueMember = "BRp_BRpID"

            ComboBox_Raport.DataSource = dt2

            If ComboBox_Raport.Items.Count > 0 Then
                ComboBox_Raport.SelectedIndex = 0
            End If

        End If

        TSL_Status.Visible = True
        TSL_Status.Text = ""

    End Sub

    ''' <summary>
    ''' Loads the file and keeps the entries; Wczytaj_Plik_EPP also receives Button_Zapisz.
    ''' </summary>
    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click

        Dim Wynik As Object

        Wynik = Wczytaj_Plik_EPP(Me, Button_Zapisz, JK_Struktury._Rodzaje_Dokumentow.KB_KP_Bankowe)

        Try
            ' The result is taken as nested arrays whose element (0)(1) holds the entries; if that
            ' indexing fails the exception is caught, oo is called and ZapisyKB keeps its earlier
            ' value.
            JK_Struktury.ZapisyKB = Wynik(0)(1)
        Catch ex As Exception
            JK_Bibliotekax_4.Module_JK_Funkcje.oo()
        End Try

        oo()

    End Sub

    ''' <summary>
    ''' Runs the import between JK_Powiedz(True) and JK_Powiedz(False).
    ''' </summary>
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click

        JK_Powiedz(True)

        Zapisz_PLIK()

        JK_Powiedz(False)

    End Sub

    ''' <summary>
    ''' Logs in, works out whether the chosen account is bank or cash, builds both symbol lists from
    ''' the parameters and runs the import; nothing happens when the login call returns False.
    ''' </summary>
    Private Sub Zapisz_PLIK()

        Dim WersjaOpt As String

        WersjaOpt = "KB"

        Dim _oOpt As New CDNBase.Application

        If JK_CDN_Logowanie_OPT(WersjaOpt, Nothing, _oOpt, JK_OPT_Login, False, Nothing, False) Then

            Dim dt As DataTable
            ' Looks up the account type of the selected account by its ID; the row is read inside
            ' the Try below, so a missing row is reported there.
            dt = Tabela_Select("BRa_Typ", "CDN.BnkRachunki", "Bra_BraID = " & ComboBox_Rejestr.SelectedValue, "", False, 0)

            Dim Kasowe As New ArrayList
            Dim Bankowe As New ArrayList

            ' Split keeps spaces around items while entries are matched on their trimmed symbol,
            ' so "KP; KP1" yields "KP" and " KP1", and KP1 entries would not match.
            Kasowe.AddRange(Rejestr_Odczytaj("Importuj dokumenty przychodowe kasowe <KP;KP1;KP2>", False).ToString.Trim.Split(";"))
            Kasowe.AddRange(Rejestr_Odczytaj("Importuj dokumenty rozchodowe kasowe <KW;KW1;KW2>", False).ToString.Trim.Split(";"))

            Bankowe.AddRange(Rejestr_Odczytaj("Importuj dokumenty przychodowe bankowe <BP;BP1;BP2>", False).ToString.Trim.Split(";"))
            Bankowe.AddRange(Rejestr_Odczytaj("Importuj dokumenty rozchodowe bankowe <BW;BW1;BW2>", False).ToString.Trim.Split(";"))

            ' An error before the entries, such as a register with no report, is reported, and the
            ' session is still logged out.
            Try

                ' Cuts the acronym out of "[acronym] name": for "[BANK1] Main", InStr finds "]" at
                ' 7, so Mid from 2 for 5 characters gives "BANK1". Any BRa_Typ other than 1
                ' selects the bank list, type 1 the cash list.
                JK_EPP_KB_Dodaj_ZapisKB(Mid(ComboBox_Rejestr.Text, 2, InStr(ComboBox_Rejestr.Text, "]") - 2),
                                        (dt.Rows(0).Item("BRa_Typ") <> 1), CInt(ComboBox_Raport.SelectedValue), Bankowe, Kasowe, Me, RadioButton_Zakladaj_Brakujacych_KNT)

                ' Disabled only when the import returns without throwing, so a failed run can be
                ' retried with the same loaded data.
                Button_Zapisz.Enabled = False

            Catch ex As Exception
                _Bledy_Obsluga_Komunikatow_Catch("#CBłąd!", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)
            End Try

            ' Logout runs whether or not the import threw, since the Try catches every exception.
            Wylogowanie(Nothing, False)

        End If

    End Sub

    ''' <summary>
    ''' Reloads the report list for the newly selected account and preselects its first report; the
    ''' SQL is built from the numeric account ID.
    ''' </summary>
    Private Sub ComboBox_Rejestr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Rejestr.SelectedIndexChanged

        If ComboBox_Rejestr.SelectedIndex <> -1 Then

            Dim SQL As String

            'jak jest rejestr - odczytuję raport
            SQL = "(BRp_BRaID = " & ComboBox_Rejestr.SelectedValue & ")"

            Dim dt2 As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("BRp_BRpID, BRp_NumerPelny",
                                                                                   "CDN.BnkRaporty",
                                                                                   SQL,
                                                                                   "BRp_NumerPelny",
                                                                                   False,
                                                                                   0)

            ComboBox_Raport.DisplayMember = "BRp_NumerPelny"
            ComboBox_Raport.ValueMember = "BRp_BRpID"

            ComboBox_Raport.DataSource = dt2

            If ComboBox_Raport.Items.Count > 0 Then
                ComboBox_Raport.SelectedIndex = 0
            End If

        End If

    End Sub

    Private Sub ComboBox_Raport_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Raport.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Adds one entry per loaded record whose symbol is in the list for the account type, in one
    ''' session that is renewed periodically and after errors, and optionally settles each saved
    ''' entry against VAT documents found by number. Option values are read once before the loop,
    ''' and a demo licence stops after ten entries.
    ''' </summary>
    Sub JK_EPP_KB_Dodaj_ZapisKB(_Bra_Akronim As String,
                                _czy_typ_Bank As Boolean,
                                _BRp_BRpID As Integer,
                                _Bankowe As ArrayList,
                                _Kasowe As ArrayList,
                                _form As Object,
                                _RadioButton_Zakladaj_Brakujacych_KNT As RadioButton)

        JK_Stop("JK_EPP_KB_Dodaj_ZapisKB")

        Dim ZapisyKB_ As JK_Struktury.ZapisyKB_Class

        ' With no loaded entries the method does nothing except clear the status text at the end.
        If JK_Struktury.ZapisyKB.ZapisyKB.Length > 0 Then

            ZapisyKB_ = New JK_Struktury.ZapisyKB_Class

            For Each KB_lok As JK_Struktury.ZapisyKB_Class.ZapisKB In JK_Struktury.ZapisyKB.ZapisyKB

                ' Bank accounts keep only entries whose trimmed symbol is in _Bankowe, cash
                ' accounts only those in _Kasowe; other entries are skipped silently.
                If (_czy_typ_Bank And _Bankowe.IndexOf(KB_lok.SymbolDokumentu.Trim) > -1) Or
                    (Not _czy_typ_Bank And _Kasowe.IndexOf(KB_lok.SymbolDokumentu.Trim) > -1) Then

                    ZapisyKB_.AddNew(KB_lok)

                End If

            Next


            Dim ile As Integer
            Dim licznik As Integer

            Dim licznik_komit As Integer

            Dim CzyUstawiacKategorie As Boolean
            Dim CzyRozliczacDokumentyVAT As Boolean
            Dim CzyRozliczacDokumentyVATznumerem As Boolean

            Dim CzyNumerObcy As Boolean
            Dim CzyPrzerwacIMPORT As Boolean
            Dim CzyNrRozliczanegoZObcego As Boolean

            Dim Opis_Rozliczenia As String
            Dim kwota_rozliczenia As Double

            Dim Numery_Do_Rozliczenia As String()

            Dim _ZdarzeniaKB As OP_KASBOLib.ZdarzeniaKB
            Dim _ZdarzenieKB As OP_KASBOLib.ZdarzenieKB

            Dim _rozliczenie As OP_KASBOLib.RozliczenieKBClass

            ' Counts only filtered entries, so both the status total and the demo limit refer to
            ' them.
            ile = ZapisyKB_.ZapisyKB.Length

            Form_Status_Dodaj_Opis(IIf(_Czy_Wersja_Demo, "#C", "") & "Liczba zapisów do przeniesienia: " & ile &
                                      IIf(_Czy_Wersja_Demo, " - wersja DEMO przenosi max 10 zapisów.", ""), False, "", False, False)

            licznik = 0

            licznik_komit = 0

            ' Set to False here and never changed, so the category block below does not run.
            CzyUstawiacKategorie = False

            CzyRozliczacDokumentyVAT = Rejestr_Odczytaj("Czy rozliczać dokumenty KB z dokumentami VAT <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

            CzyRozliczacDokumentyVATznumerem = Rejestr_Odczytaj("Czy do odszukania dokumentu użyć numeru dokumentu z przedrostkiem <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

            CzyNumerObcy = Rejestr_Odczytaj("Jako numer obcy w Optimie użyj <Numer obcy/Opis>", False).ToString.Trim.ToUpper = "Numer obcy".ToUpper

            CzyNrRozliczanegoZObcego = Rejestr_Odczytaj("Skąd pobrać numer dokumentu do rozliczenia <Numer obcy/Opis>", False).ToString.Trim.ToUpper = "Numer obcy".ToUpper

            CzyPrzerwacIMPORT = Rejestr_Odczytaj("Czy przerwać import po wystąpieniu błędu <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

            Opis_Rozliczenia = ""
            kwota_rozliczenia = 0

            'https://www.e-optimowcy.pl/topic/966-problem-z-wi%C4%85zaniem-rozlicze%C5%84-w-%C5%BAr%C3%B3dle

            JK_OPT_Sesja = JK_OPT_Login.CreateSession

            Dim Wstawiany_KP As OP_KASBOLib.ZapisKB
            Dim zapisykb As OP_KASBOLib.ZapisyKB = JK_OPT_Sesja.CreateObject("CDN.ZapisyKB")
            Dim rachunki As OP_KASBOLib.Rachunki = JK_OPT_Sesja.CreateObject("CDN.Rachunki")
            ' Collections are indexed by a filter string; apostrophes are doubled so names
            ' containing them stay valid inside the quoted literal.
            Dim rachunek As OP_KASBOLib.Rachunek = rachunki(" Bra_Akronim = '" & _Bra_Akronim.Replace("'", "''") & "' ")
            Dim raporty As OP_KASBOLib.RaportyKB = JK_OPT_Sesja.CreateObject("CDN.RaportyKB")
            Dim raport As OP_KASBOLib.RaportKB = raporty(" BRp_BRpID = " & _BRp_BRpID & " ")
            Dim banki As OP_KASBOLib.Banki = JK_OPT_Sesja.CreateObject("CDN.Banki")
            Dim dicKategorie As CDNHeal.Kategorie = JK_OPT_Sesja.CreateObject("CDN.Kategorie")
            Dim dicDefinicjeDokumentow As CDNHeal.DefinicjeDokumentow = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow")

            For Each KB_lok As JK_Struktury.ZapisyKB_Class.ZapisKB In ZapisyKB_.ZapisyKB

                licznik = licznik + 1

                ' licznik is raised before the check, so a demo licence imports entries 1 to 10
                ' and leaves on the eleventh.
                If _Czy_Wersja_Demo And licznik > 10 Then Exit For

                'Zapisy do statusu i okna wykonywania
                Form_Status_Dodaj_Opis("Generuję zapis (" & licznik & " z " & ile & ") dla kontrahenta: " & IIf(KB_lok.Podmiot.Nazwa1.Trim <> "", KB_lok.Podmiot.Nazwa1, "Paragon"), False, "", False, False)
                ' _form is typed Object, so TSL_Status is reached by late binding and the caller
                ' must pass a form that has it.
                _form.TSL_Status.Text = "Generuję zapis (" & licznik & " z " & ile & ") dla kontrahenta: " & vbNewLine & IIf(KB_lok.Podmiot.Nazwa1.Trim <> "", KB_lok.Podmiot.Nazwa1, "Paragon")

                Try

                    Wstawiany_KP = zapisykb.AddNew()

                    Wstawiany_KP.Rachunek = rachunek
                    Wstawiany_KP.RaportKB = raport


                    Try

                        ' Income entries get the KP definition, all others KW, for bank and cash
                        ' accounts alike.
                        Wstawiany_KP.DefinicjaDokumentu = dicDefinicjeDokumentow(" DDf_Symbol = '" & IIf(KB_lok.Kierunek = JK_Struktury.ZapisyKB_Class.ZapisKB._Kierunek.Przychod, "KP", "KW") & "' ")

                        ' The option swaps the two fields: with "Opis" chosen, the source
                        ' description becomes NumerObcy and the source number becomes Opis.
                        ' Appending "" turns Nothing into an empty string.
                        If CzyNumerObcy Then

                            Wstawiany_KP.NumerObcy = KB_lok.NumerObcy & ""
                            Wstawiany_KP.Opis = KB_lok.Opis & ""

                        Else

                            Wstawiany_KP.NumerObcy = KB_lok.Opis & ""
                            Wstawiany_KP.Opis = KB_lok.NumerObcy & ""

                        End If

                        If KB_lok.Podmiot.Nip.Trim <> "" Then

                            Try

                                ' Finds an active contractor by NIP with dashes removed, so
                                ' "123-456-78-90" is searched as "1234567890", and also by NIP
                                ' country code when one is present; a failed lookup throws into
                                ' the Catch below.
                                Wstawiany_KP.Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").item(" Knt_Nieaktywny = 0 and Knt_NIP = '" & KB_lok.Podmiot.Nip.Replace("-", "").Trim.Replace("'", "''") &
                                                                                     "'" & IIf(KB_lok.Podmiot.Nip_Kraj.Trim <> "", " and Knt_NipKraj = '" & KB_lok.Podmiot.Nip_Kraj.Replace("'", "''") & "' ", ""))

                            Catch ex As Exception

                                ' With the option set a missing contractor is created from the
                                ' file data; otherwise the entry goes to the contractor with ID 1
                                ' and keeps the file's names on the entry itself.
                                If _RadioButton_Zakladaj_Brakujacych_KNT.Checked Then
                                    Wstawiany_KP.Podmiot = JK_OPT_Dodaj_KNT(JK_OPT_Login, JK_OPT_Sesja, KB_lok.Podmiot, False, True)
                                Else
                                    Form_Status_Dodaj_Opis("#PBrak kontrahenta " & KB_lok.Podmiot.Kod & ", użyję kontrahenta !NIEOKREŚLONY!", False, "", False, False)

                                    Wstawiany_KP.Podmiot = JK_OPT_Sesja.createObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")

                                    Wstawiany_KP.Nazwa1 = KB_lok.Podmiot.Nazwa1
                                    Wstawiany_KP.Nazwa2 = KB_lok.Podmiot.Nazwa2
                                    Wstawiany_KP.Nazwa3 = KB_lok.Podmiot.Nazwa3
                                End If

                            End Try

                        Else

                            ' Without a NIP no lookup is tried; the entry uses the contractor with
                            ' ID 1 and the file's names.
                            Form_Status_Dodaj_Opis("#PBrak NIP-u kontrahenta " & KB_lok.Podmiot.Kod & ", użyję kontrahenta !NIEOKREŚLONY!", False, "", False, False)

                            Wstawiany_KP.Podmiot = JK_OPT_Sesja.createObject("CDN.Kontrahenci").Item(" Knt_KntID = 1 ")

                            Wstawiany_KP.Nazwa1 = KB_lok.Podmiot.Nazwa1
                            Wstawiany_KP.Nazwa2 = KB_lok.Podmiot.Nazwa2
                            Wstawiany_KP.Nazwa3 = KB_lok.Podmiot.Nazwa3

                        End If

                        If CzyUstawiacKategorie Then

                            Try

                                Wstawiany_KP.Kategoria = dicKategorie(" Kat_KodOgolny = '" & (KB_lok.Kategoria & "").Replace("'", "''") & "' ")

                            Catch ex As Exception
                                Form_Status_Dodaj_Opis("#PBrak kategorii " & KB_lok.Kategoria & ", nie ustawie jej na zapisie!", False, "", False, False)
                            End Try

                        End If

                        Try

                            ' A date the entry rejects is reported and the entry is still saved
                            ' with whatever date it already had.
                            Wstawiany_KP.DataDok = KB_lok.DataDok

                        Catch ex As Exception
                            _Bledy_Obsluga_Komunikatow_Catch("#PBłąd ustawienia daty dokumentu " & KB_lok.DataDok & ", nie ustawię jej na zapisie! ", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)
                        End Try

                        If KB_lok.RachunekNr.Trim <> "" Then

                            Try

                                ' The bank acronym is taken from characters 3 to 10 of the trimmed
                                ' account number, so "12345678901234" looks up "34567890"; if the
                                ' lookup or assignment fails neither bank nor number is set.
                                Wstawiany_KP.Bank = banki(" BNa_Akronim = '" & Mid(KB_lok.RachunekNr.Trim, 3, 8).Replace("'", "''") & "' ")

                                Wstawiany_KP.RachunekNr = KB_lok.RachunekNr

                            Catch ex As Exception
                                _Bledy_Obsluga_Komunikatow_Catch("#PBłąd przypisania rachunku " & KB_lok.RachunekNr & ", nie ustawie go na zapisie! ", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)
                            End Try

                        End If

                        ' Amounts and direction are copied unchanged from the file record.
                        Wstawiany_KP.KwotaSys = KB_lok.KwotaSys
                        Wstawiany_KP.Kwota = KB_lok.Kwota

                        Wstawiany_KP.Kierunek = KB_lok.Kierunek

                        ' The entry is saved before settlement, since the settlement below is made
                        ' against this saved entry.
                        JK_OPT_Sesja.Save()

                        JK_Redukuj_Pamiec()

                        Form_Status_Dodaj_Opis("#ZDodano zapis KB (" & Wstawiany_KP.NumerObcy & ") na kwotę: " & Wstawiany_KP.KwotaSys, False, "", False, False) 'Zapisy do statusu i okna wykonywania

                        'Tu rozliczam
                        If CzyRozliczacDokumentyVAT Then

                            Try

                                Form_Status_Dodaj_Opis("Dodaję rozliczenie do zapisu KB (" & Wstawiany_KP.NumerObcy & " z " & Wstawiany_KP.Opis & ") na kwotę: " & Wstawiany_KP.KwotaSys & "...", False, "", False, False)

                                If CzyNrRozliczanegoZObcego Then
                                    Opis_Rozliczenia = KB_lok.NumerObcy & ""
                                Else
                                    Opis_Rozliczenia = KB_lok.Opis & ""
                                End If

                                ' The chosen field is cut at every ") ": "FV/7 (100.50) FV/8 (20)"
                                ' gives "FV/7 (100.50" and "FV/8 (20)".
                                Numery_Do_Rozliczenia = JK_Split(Opis_Rozliczenia, ") ", StringSplitOptions.RemoveEmptyEntries)

                                For Each Numer_Do_Rozliczenia As String In Numery_Do_Rozliczenia

                                    Try

                                        ' Without the prefix option, the first three characters of
                                        ' each piece are dropped before the number is used.
                                        If Not CzyRozliczacDokumentyVATznumerem Then Numer_Do_Rozliczenia = Mid(Numer_Do_Rozliczenia, 4)

                                        'Spradzam czy jest kwota
                                        If InStr(Numer_Do_Rozliczenia, "(") > 0 Then
                                            ' Takes the text between "(" and ")", or to the end:
                                            ' "FV/7 (100.50" gives "100.50", turned into "100,50"
                                            ' before the implicit conversion to Double.
                                            kwota_rozliczenia = Numer_Do_Rozliczenia.Split("(")(1).Split(")")(0).Replace(".", ",")
                                        Else
                                            ' A piece without an amount takes the entry's amount,
                                            ' which is then limited to what is left of the document.
                                            kwota_rozliczenia = Wstawiany_KP.KwotaSys
                                        End If

                                        ' Keeps only the text before "(", so "FV/7 (100.50"
                                        ' becomes the number "FV/7 ".
                                        Numer_Do_Rozliczenia = Numer_Do_Rozliczenia.Split("(")(0)

                                        ' A new document collection for each piece; a failed
                                        ' lookup leaves _ZdarzenieKB as Nothing and is reported as
                                        ' not found.
                                        _ZdarzeniaKB = JK_OPT_Sesja.CreateObject("CDN.ZdarzeniaKB")

                                        _ZdarzenieKB = Nothing

                                        Try

                                            ' Searches documents of the entry's contractor with
                                            ' BZd_DokumentTyp 2 whose foreign number equals the
                                            ' piece, so the contractor chosen above decides which
                                            ' documents can be settled.
                                            _ZdarzenieKB = _ZdarzeniaKB(" BZd_PodmiotID = " & Wstawiany_KP.Podmiot.ID & " and BZd_DokumentTyp = 2 and BZd_NumerObcy = '" & Numer_Do_Rozliczenia.Replace("'", "''") & "' ")

                                        Catch ex As Exception
                                            oo()
                                        End Try

                                        If Not IsNothing(_ZdarzenieKB) Then

                                            'Sprawdzam czy dokument jest już nie rozliczony: KwotaSys/KwotaRozSys
                                            If _ZdarzenieKB.KwotaSys <> _ZdarzenieKB.KwotaRozSys Then

                                                'Rozliczam
                                                _rozliczenie = JK_OPT_Sesja.CreateObject("CDN.RozliczeniaKB").AddNew()

                                                'https://www.e-optimowcy.fora.pl/programowanie,31/rozliczenie-dokumentu-vat-z-zapisem-kb,14644.html
                                                'Przyjmuje kierunek rozliczenia  ... 1 =gdy strona wn/ma rozliczanego dokumentu jest ta sama co bieżąca
                                                'Przyjmuje kierunek rozliczenia  .. -1 =gdy strona wn/ma rozliczanego dokumentu jest przeciwna niż bieżąca


                                                'https://www.e-optimowcy.pl/topic/956-rozliczenie-kb-z-druga-asekuracja/

                                                If Numery_Do_Rozliczenia.Length > 1 Then

                                                    ' With several pieces each gets its own amount,
                                                    ' capped at what the document still has open: amount
                                                    ' 500, settled 200 and piece 350 give min(350, 300)
                                                    ' = 300.
                                                    _rozliczenie.UstawDokumentyKBiKwoteRoz(_ZdarzenieKB, Wstawiany_KP, JK_MIN(kwota_rozliczenia, _ZdarzenieKB.KwotaSys - _ZdarzenieKB.KwotaRozSys), 1)

                                                Else

                                                    ' A single piece is settled without an explicit
                                                    ' amount, which leaves the amount to
                                                    ' UstawDokumentyKB.
                                                    _rozliczenie.UstawDokumentyKB(_ZdarzenieKB, Wstawiany_KP, 1)

                                                End If

                                                JK_OPT_Sesja.Save()

                                                Form_Status_Dodaj_Opis("#NDodano rozliczenie do zapisu KB (" & Numer_Do_Rozliczenia & ") na kwotę: " & Format(_rozliczenie.Kwota, "### ##0.00") & ".", False, "", False, False)

                                            Else

                                                Form_Status_Dodaj_Opis("#PDokument VAT był już rozliczony (" & Numer_Do_Rozliczenia & ")!", False, "", False, False)

                                            End If

                                        Else

                                            Form_Status_Dodaj_Opis("#PNie znaleziono dokumentu VAT (" & Numer_Do_Rozliczenia & ")!", False, "", False, False)

                                        End If

                                    Catch ex As Exception

                                        ' An error in one piece is reported and the loop moves on
                                        ' to the next piece; the entry itself is already saved.
                                        Form_Status_Dodaj_Opis("#PBłąd dodawania rozliczenia do zapisu KB (" & Wstawiany_KP.NumerObcy & " z " & Numer_Do_Rozliczenia & ") na kwotę: " & Format(If(_rozliczenie IsNot Nothing, _rozliczenie.Kwota, 0D), "### ##0.00") & " => " & ex.Message, False, "", False, False)

                                    End Try

                                Next

                            Catch ex As Exception

                                ' Catches errors outside the piece loop, such as during the split,
                                ' after the entry has been saved.
                                Form_Status_Dodaj_Opis("#PBłąd dodawania rozliczenia do zapisu KB (" & Wstawiany_KP.NumerObcy & ") na kwotę: " & Format(If(_rozliczenie IsNot Nothing, _rozliczenie.Kwota, 0D), "### ##0.00") & " => " & ex.Message, False, "", False, False)

                                oo()

                            End Try

                        End If

                        oo()

                        ' Counts entries finished without an exception; at 21 the session and
                        ' every object taken from it are rebuilt and the counter starts again at
                        ' 0.
                        licznik_komit = licznik_komit + 1

                        If licznik_komit > 20 Then

                            JK_OPT_Sesja = JK_OPT_Login.CreateSession
                            zapisykb = JK_OPT_Sesja.CreateObject("CDN.ZapisyKB")
                            rachunki = JK_OPT_Sesja.CreateObject("CDN.Rachunki")
                            rachunek = rachunki(" Bra_Akronim = '" & _Bra_Akronim.Replace("'", "''") & "' ")
                            raporty = JK_OPT_Sesja.CreateObject("CDN.RaportyKB")
                            raport = raporty(" BRp_BRpID = " & _BRp_BRpID & " ")
                            banki = JK_OPT_Sesja.CreateObject("CDN.Banki")
                            dicKategorie = JK_OPT_Sesja.CreateObject("CDN.Kategorie")
                            dicDefinicjeDokumentow = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow")

                            licznik_komit = 0

                        End If

                    Catch ex As Exception

                        ' An error while filling or saving an entry is reported; with the abort
                        ' option the loop ends, otherwise the next entry starts in a fresh session
                        ' with fresh objects.
                        _Bledy_Obsluga_Komunikatow_Catch("#CBłąd!", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)

                        If CzyPrzerwacIMPORT Then Exit For

                        JK_OPT_Sesja = JK_OPT_Login.CreateSession
                        zapisykb = JK_OPT_Sesja.CreateObject("CDN.ZapisyKB")
                        rachunki = JK_OPT_Sesja.CreateObject("CDN.Rachunki")
                        rachunek = rachunki(" Bra_Akronim = '" & _Bra_Akronim.Replace("'", "''") & "' ")
                        raporty = JK_OPT_Sesja.CreateObject("CDN.RaportyKB")
                        raport = raporty(" BRp_BRpID = " & _BRp_BRpID & " ")
                        banki = JK_OPT_Sesja.CreateObject("CDN.Banki")
                        dicKategorie = JK_OPT_Sesja.CreateObject("CDN.Kategorie")
                        dicDefinicjeDokumentow = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow")

                    End Try

                Catch ex As Exception

                    ' Errors outside the inner Try, such as in AddNew or while setting the account
                    ' or report, always end the loop whatever the abort option says.
                    _Bledy_Obsluga_Komunikatow_Catch("#CBłąd!", ex, JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad)
                    Exit For

                End Try

            Next

        End If

        ' Clears the status label on every exit path, including when no entries were loaded.
        _form.TSL_Status.Text = ""

    End Sub
End Class
