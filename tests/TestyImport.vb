' The import into Optima's stand-in, and the reporting of errors.
Public Class TestyImport

    ''' <summary>
    ''' Report IDs as stored in BZp_BRpID: 3 for the bank report and 1 for the cash report.
    ''' </summary>
    Private Const BANK_RAPORT = 3, KASA_RAPORT = 1

    <Fact>
    Public Sub Import_do_rejestru_bankowego_bierze_BP_i_BW_najwyzej_10()
        Dim form = Okno()
        Dim dokumenty As New List(Of String) From {
            Dokument("KP", "KP 1/2024", "ALFA", "Alfa", "", "", "5.0000"),
            Dokument("BP", "BP 1/2024", "ALFA", "Alfa", "123-456-32-18", "wpłata", "10.0000", "61109010140000071219812874", "PL"),
            Dokument("BW", "BW 1/2024", "GAMMA", "Gamma sp. j.", "555-000-11-22", "zakup", "20.0000", "99999999990000000000000000"),
            Dokument("BP", "BP 2/2024", "JAN", "Jan Kowalski", "", "gotówka", "30.0000"),
            Dokument("KW", "KW 1/2024", "ALFA", "Alfa", "", "", "5.0000")}
        For i = 3 To 11
            dokumenty.Add(Dokument("BP", "BP " & i & "/2023", "JAN", "Jan Kowalski", "", "", "1.0000"))
        Next
        Wczytaj(dokumenty.ToArray)
        ' Rows already in the report are counted first so that Skip keeps only the rows this
        ' import adds. The dictionary is keyed by foreign number, so the generated numbers must
        ' stay distinct.
        Dim przed = Wiersze("CDN.BnkZapisy", "BZp_BRpID = @p0", BANK_RAPORT).Rows.Count

        ' PerformClick raises Click only on an enabled button, so it is enabled here first.
        form.Button_Zapisz.Enabled = True
        form.Button_Zapisz.PerformClick()

        Dim zapisy = Wiersze("CDN.BnkZapisy", "BZp_BRpID = @p0", BANK_RAPORT).Rows.Cast(Of DataRow).Skip(przed).ToDictionary(Function(w) w("BZp_NumerObcy").ToString)
        Assert.Equal(10, zapisy.Count)
        Assert.All(zapisy.Keys, Sub(numer) Assert.StartsWith("B", numer))
        ' The known contractor ALFA is expected on PodmiotID 2, and its account number on BNaID 1.
        Assert.Equal(2, zapisy("BP 1/2024")("BZp_PodmiotID"))
        Assert.Equal(1, zapisy("BP 1/2024")("BZp_BNaID"))
        Assert.Equal(-1, zapisy("BW 1/2024")("BZp_Kierunek"))
        ' GAMMA is created as a new contractor with its NIP stored without dashes: 555-000-11-22
        ' becomes 5550001122.
        Assert.Equal(zapisy("BW 1/2024")("BZp_PodmiotID"), Wiersze("CDN.Kontrahenci", "Knt_Kod = @p0 AND Knt_Nip = @p1", "GAMMA", "5550001122").Rows(0)("Knt_KntID"))
        ' The unknown account leaves BNaID null, yet the entry is still saved, and the error goes
        ' both to the status window and to the log file.
        Assert.Equal(DBNull.Value, zapisy("BW 1/2024")("BZp_BNaID"))
        ' A document without a NIP lands on PodmiotID 1 and keeps the file's name in BZp_Nazwa1.
        Assert.Equal(1, zapisy("BP 2/2024")("BZp_PodmiotID"))
        Assert.Equal("Jan Kowalski", zapisy("BP 2/2024")("BZp_Nazwa1"))
        Assert.Contains("Błąd przypisania rachunku 99999999990000000000000000", Status())
        Assert.Contains("Błąd przypisania rachunku 99999999990000000000000000", IO.File.ReadAllText(Plik_Logu))
        Assert.False(form.Button_Zapisz.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub Rejestr_kasowy_z_numerem_z_opisu_i_kontrahentem_nieokreslonym()
        Dim form = Okno()
        ' With this setting on Opis, the file's description becomes the foreign number and the
        ' document number goes to BZp_Opis. The Finally block writes the default back so that
        ' later tests see it.
        Rejestr_Zapisz("Jako numer obcy w Optimie użyj <Numer obcy/Opis>", "Opis", False)
        form.RadioButton_Nieokreslony.Checked = True
        Wczytaj(Dokument("KP", "KP 7/2024", "DELTA", "Delta s.c.", "111-222-33-44", "zaliczka", "70.0000"),
                Dokument("BP", "BP 7/2024", "DELTA", "Delta s.c.", "", "", "70.0000"))
        ' Calling the import method directly bypasses the button, so the login is done here first.
        Zaloguj()
        Try
            ' Called with KASA, only KP and KW are taken, so the BP document must leave no row.
            ' With Nieokreslony checked, DELTA must not be created as a contractor.
            form.JK_EPP_KB_Dodaj_ZapisKB("KASA", False, KASA_RAPORT, New ArrayList From {"BP", "BW"}, New ArrayList From {"KP", "KW"}, form, form.RadioButton_Zakladaj_Brakujacych_KNT)
        Finally
            Przywroc_Ustawienie("Jako numer obcy w Optimie użyj <Numer obcy/Opis>")
        End Try

        Dim zapis = Wiersze("CDN.BnkZapisy", "BZp_NumerObcy = @p0", "zaliczka").Rows(0)
        Assert.Equal({"KP 7/2024", "1", "Delta s.c.", KASA_RAPORT.ToString, "1"}, {zapis("BZp_Opis"), zapis("BZp_PodmiotID"), zapis("BZp_Nazwa1"), zapis("BZp_BRpID"), zapis("BZp_Kierunek")}.Select(Function(w) w.ToString))
        Assert.Empty(Wiersze("CDN.BnkZapisy", "BZp_Opis = @p0 OR BZp_NumerObcy = @p0", "BP 7/2024").Rows)
        Assert.Empty(Wiersze("CDN.Kontrahenci", "Knt_Kod = @p0", "DELTA").Rows)
        form.Close()
    End Sub

    <Theory>
    <InlineData("Tak", 0)>
    <InlineData("Nie", 1)>
    Public Sub Blad_zapisu_jest_zgloszony_a_import_staje_gdy_ustawiono(_Przerwac As String, _Zapisanych As Integer)
        ' With Tak the import stops at the failing ALFA document, so BP 9 is not saved; with Nie
        ' it goes on and saves BP 9. The failing document gets no row in either case.
        Dim form = Okno()
        Rejestr_Zapisz("Czy przerwać import po wystąpieniu błędu <Tak/Nie>", _Przerwac, False)
        ' A new contractor with the acronym of an existing one can't be saved.
        Wczytaj(Dokument("BP", "BP 8/2024-" & _Przerwac, "ALFA", "Inna Alfa", "999-999-99-99", "", "8.0000"),
                Dokument("BP", "BP 9/2024-" & _Przerwac, "EPSILON", "Epsilon", "", "", "9.0000"))
        Zaloguj()
        Try
            form.JK_EPP_KB_Dodaj_ZapisKB("BANK", True, BANK_RAPORT, New ArrayList From {"BP", "BW"}, New ArrayList From {"KP", "KW"}, form, form.RadioButton_Zakladaj_Brakujacych_KNT)
        Finally
            Przywroc_Ustawienie("Czy przerwać import po wystąpieniu błędu <Tak/Nie>")
        End Try

        Assert.Empty(Wiersze("CDN.BnkZapisy", "BZp_NumerObcy = @p0", "BP 8/2024-" & _Przerwac).Rows)
        Assert.Equal(_Zapisanych, Wiersze("CDN.BnkZapisy", "BZp_NumerObcy = @p0", "BP 9/2024-" & _Przerwac).Rows.Count)
        ' The name of the database's unique key must reach both the status text and the log file.
        Assert.Contains("kontrahenci_knt_kod_key", Status())
        Assert.Contains("kontrahenci_knt_kod_key", IO.File.ReadAllText(Plik_Logu))
        form.Close()
    End Sub

    <Fact>
    Public Sub Zly_operator_nie_loguje()
        Dim login As CDNBase.ILogin = Nothing
        ' The form is opened and closed first so that the program has started before the login
        ' attempt.
        Okno().Close()

        ' Operator NIKT must be refused: the call returns False, leaves the login reference
        ' Nothing and shows the message in the status window.
        Assert.False(JK_CDN_Logowanie_OPT("KB", Nothing, New CDNBase.Application, login, False, "NIKT", False))
        Assert.Null(login)
        Assert.Contains("Nieprawidłowy operator lub hasło.", Status())
    End Sub

End Class
