' The start and the main window.
Public Class TestyStart

    <Fact>
    Public Sub Start_otwiera_okno_pierwszej_firmy_w_wersji_DEMO()
        Dim form = Okno()

        ' The form must show the title, two companies with the first one selected, registers
        ' listed as "[acronym] name", and the first bank report selected. Parametry2 must be
        ' written and must not contain the current year as plain text.
        Assert.StartsWith("Import KB z EPP [DEMO ver.", form.Text)
        Assert.Equal({"Firma Demo", "Firma Druga"}, form.ComboBox_Bazy_Wielofirmowosc.Items.Cast(Of DataRowView).Select(Function(w) w("Baz_Nazwa")))
        Assert.Equal("Firma Demo", form.ComboBox_Bazy_Wielofirmowosc.Text)
        Assert.Equal({"[BANK] Rachunek bieżący", "[KASA] Kasa główna"}, form.ComboBox_Rejestr.Items.Cast(Of DataRowView).Select(Function(w) w("BRa_Akronim")))
        Assert.Equal("WB/1/2024/BANK", form.ComboBox_Raport.Text)
        Dim parametry2 As String = Rejestr_Odczytaj("Parametry2", False)
        Assert.NotEqual("", parametry2)
        Assert.DoesNotContain(Now.Year.ToString, parametry2)
        form.Close()
    End Sub

    <Fact>
    Public Sub Licencja_bez_odpowiedzi_serwera_daje_DEMO()
        Okno().Close()

        ' Expects False, with the demo flag set and the version text DEMO.
        Assert.False(Sprawdz_Licencje("KB;KP"))
        Assert.True(_Czy_Wersja_Demo)
        Assert.Equal("DEMO", _Licencja_Wersja)
    End Sub

    <Fact>
    Public Sub Wybor_firmy_czyta_jej_rejestry_i_raporty()
        Dim form = Okno()

        ' Setting SelectedIndex runs the change handler, which switches _Firma_Nazwa and reloads
        ' the registers and reports from the second company; _load must be False afterwards.
        form.ComboBox_Bazy_Wielofirmowosc.SelectedIndex = 1

        Assert.Equal("Firma Druga", _Firma_Nazwa)
        Assert.Equal({"[BANK2] Rachunek walutowy", "[KASA2] Kasa oddziału"}, form.ComboBox_Rejestr.Items.Cast(Of DataRowView).Select(Function(w) w("BRa_Akronim")))
        Assert.Equal("WB/1/2024/BANK2", form.ComboBox_Raport.Text)
        Assert.False(form._load)
        form.Close()
    End Sub

    <Fact>
    Public Sub Wybor_rejestru_czyta_jego_raporty_z_pierwszym_wybranym()
        Dim form = Okno()

        ' The second register is KASA; its two reports are loaded and the first one is selected.
        form.ComboBox_Rejestr.SelectedIndex = 1

        Assert.Equal({"RKB/1/2024/KASA", "RKB/2/2024/KASA"}, form.ComboBox_Raport.Items.Cast(Of DataRowView).Select(Function(w) w("BRp_NumerPelny")))
        Assert.Equal(0, form.ComboBox_Raport.SelectedIndex)
        form.Close()
    End Sub

    <Fact>
    Public Sub Przycisk_pod_myszka_ma_plaska_niebieska_ramke()
        Dim form = Okno()
        ' OnMouseEnter and OnMouseLeave are protected members of Control, so they are reached by
        ' reflection with the Instance and NonPublic flags to simulate the mouse.
        Dim zdarzenie = Function(nazwa As String) GetType(Control).GetMethod(nazwa, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        zdarzenie("OnMouseEnter").Invoke(form.Button_Wczytaj, {EventArgs.Empty})
        Assert.Equal(FlatStyle.Flat, form.Button_Wczytaj.FlatStyle)
        Assert.Equal(Drawing.Color.Blue, form.Button_Wczytaj.FlatAppearance.BorderColor)

        zdarzenie("OnMouseLeave").Invoke(form.Button_Wczytaj, {EventArgs.Empty})
        Assert.Equal(FlatStyle.Standard, form.Button_Wczytaj.FlatStyle)
        form.Close()
    End Sub

    <Fact>
    Public Sub Niezapisany_parametr_ma_wartosc_domyslna()
        ' A GUID gives a name with no saved value, so the default is returned. An unknown
        ' parameter gives an empty string. The added parameter is removed so the shared list is
        ' left as it was.
        Dim nazwa = "Parametr " & Guid.NewGuid.ToString
        MyApp_Par_Dodatkowe.AddNew(nazwa, "Domyślna", "Testy")

        Assert.Equal("Domyślna", Rejestr_Odczytaj(nazwa, False))
        Assert.Equal("", Rejestr_Odczytaj("Nie ma takiego parametru", False))
        MyApp_Par_Dodatkowe.Parametry.Remove(nazwa)
    End Sub

End Class
