' Settling the imported entries with VAT documents.
Public Class TestyRozliczenia

    ''' <summary>
    ''' The settled amount is read from the event whose foreign number is the VAT document's number;
    ''' Rows(0) fails if there is no such event.
    ''' </summary>
    Private Shared Function Rozliczono(_Numer As String) As Decimal
        Return Wiersze("CDN.BnkZdarzenia", "BZd_NumerObcy = @p0", _Numer).Rows(0)("BZd_KwotaRozSys")
    End Function

    Private Shared Sub Importuj(ParamArray _Dokumenty() As String)
        ' pl-PL uses a comma as its decimal separator, yet the dotted amounts in the file must
        ' still be read as, for example, 1000.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pl-PL")
        Dim form = Okno()
        Wczytaj(_Dokumenty)
        Zaloguj()
        form.JK_EPP_KB_Dodaj_ZapisKB("BANK", True, 3, New ArrayList From {"BP", "BW"}, New ArrayList, form, form.RadioButton_Zakladaj_Brakujacych_KNT)
        form.Close()
    End Sub

    <Fact>
    Public Sub Zapis_rozlicza_dokument_z_opisu()
        Importuj(Dokument("BP", "BP 20/2024", "BETA", "Beta", "7740001454", "FS 12/2024", "1000.0000"),
                 Dokument("BP", "BP 22/2024", "BETA", "Beta", "7740001454", "FS 11/2024", "10.0000"),
                 Dokument("BP", "BP 23/2024", "BETA", "Beta", "7740001454", "FS 99/2024", "10.0000"))

        ' FS 11 keeps 500 because it was already settled, so the 10 is not applied. FS 99 does not
        ' exist. Both cases are reported in the status window.
        Assert.Equal(1000D, Rozliczono("FS 12/2024"))
        Assert.Equal(500D, Rozliczono("FS 11/2024"))
        Assert.Contains("Dokument VAT był już rozliczony (FS 11/2024)!", Status())
        Assert.Contains("Nie znaleziono dokumentu VAT (FS 99/2024)!", Status())
    End Sub

    <Fact>
    Public Sub Zapis_rozlicza_kilka_dokumentow_kwotami_z_nawiasow()
        ' Amounts in brackets go to each document. BP 21 gives 100 to FS 13 and 50 to FS 14. BP 24
        ' gives 20 to FS 13 and the rest, 60 − 20 = 40, to FS 14, for totals of 120 and 90.
        Importuj(Dokument("BP", "BP 21/2024", "BETA", "Beta", "7740001454", "FS 13/2024(100.00) FS 14/2024(50.00)", "150.0000"),
                 Dokument("BP", "BP 24/2024", "BETA", "Beta", "7740001454", "FS 13/2024(20.00) FS 14/2024", "60.0000"))

        ' A piece without an amount settles the rest of its entry.
        Assert.Equal(120D, Rozliczono("FS 13/2024"))
        Assert.Equal(90D, Rozliczono("FS 14/2024"))
    End Sub

End Class
