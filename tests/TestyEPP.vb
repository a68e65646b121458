' Reading an EPP file.
Public Class TestyEPP

    ''' <summary>
    ''' Flattens a record into one pipe-joined string of fifteen fields, so each record is checked
    ''' in one comparison. Amounts use the invariant culture, so they print with a dot even when a
    ''' test has set pl-PL as the thread culture.
    ''' </summary>
    Private Shared Function Opis(_Zapis As JK_Struktury.ZapisyKB_Class.ZapisKB) As String
        With _Zapis
            Return String.Join("|", .SymbolDokumentu, .Kierunek, .NumerObcy, .Opis, .DataDok.ToString("yyyy-MM-dd"), .Kwota.ToString(Globalization.CultureInfo.InvariantCulture),
                               .KwotaSys.ToString(Globalization.CultureInfo.InvariantCulture), .Kategoria, .RachunekNr, .Podmiot.Kod, .Podmiot.Nazwa1, .Podmiot.Nazwa2,
                               .Podmiot.Nazwa3, .Podmiot.Nip, .Podmiot.Nip_Kraj)
        End With
    End Function

    <Fact>
    Public Sub Dokumenty_KB_pliku_staja_sie_zapisami()
        ' The name is 30 + 30 + 50 + 1 = 111 characters and holds a quote and a comma. It checks
        ' unquoting and the split into 50-character parts: Nazwa1 gets characters 1–50, Nazwa2
        ' gets 51–100 (10 x and 40 y), and Nazwa3 gets the last 11 (10 y and z).
        Dim nazwa = "Zakład ""Róża"", spółka cywilna " & New String("x"c, 30) & New String("y"c, 50) & "z"
        ' An FZ header and a KONTRAHENCI section come before the KB documents, and the expected
        ' list holds only the four KB records, so other sections must be skipped.
        Dim plik = Plik_EPP("[NAGLOWEK]" & vbCrLf & """FZ"",1,0,12,""FZ 12/2024"",""KP 1/2024""" & vbCrLf & vbCrLf &
                            "[ZAWARTOSC]" & vbCrLf & """KP"",1,""BP"",""KW 1/2024""" & vbCrLf & vbCrLf &
                            "[NAGLOWEK]" & vbCrLf & """KONTRAHENCI""" & vbCrLf & vbCrLf & "[ZAWARTOSC]" & vbCrLf & "0,""ALFA"",""Alfa""" & vbCrLf & vbCrLf,
                            Dokument("KP", "KP1 1/2024", "ROZA", nazwa, "123-456-32-18", "FS 1/2024", "375.9100", "", "PL"),
                            Dokument("KW", "KW 2/2024", "BETA", "Beta", "", "zwrot", "10.5000", "12345"),
                            Dokument("BP", "BP 3/2024", "BETA", "Beta", "7740001454", "FS 12/2024", "1000.0000", "61109010140000071219812874"),
                            Dokument("BW", "BW 4/2024", "GAMMA", "Gamma", "", "FZ 5/2024", "0.0100", "11102010260000000000000000"))

        Dim zapisy = Czytaj_Plik_EPP(plik, JK_Struktury._Rodzaje_Dokumentow.KB_KP_Bankowe).ZapisyKB

        ' KP1 is expected as the symbol of a KP document numbered "KP1 1/2024". KP and BP map to
        ' Przychod, KW and BW to Rozchod, and the KW record's RachunekNr is expected empty
        ' although its file field holds 12345.
        Assert.Equal({"KP1|Przychod|KP1 1/2024|FS 1/2024|2024-03-14|375.9100|375.9100|Opłaty||ROZA|" & Mid(nazwa, 1, 50) & "|" & Mid(nazwa, 51, 50) & "|" & Mid(nazwa, 101, 50) & "|123-456-32-18|PL",
                      "KW|Rozchod|KW 2/2024|zwrot|2024-03-14|10.5000|10.5000|Opłaty||BETA|Beta||||",
                      "BP|Przychod|BP 3/2024|FS 12/2024|2024-03-14|1000.0000|1000.0000|Opłaty|61109010140000071219812874|BETA|Beta|||7740001454|",
                      "BW|Rozchod|BW 4/2024|FZ 5/2024|2024-03-14|0.0100|0.0100|Opłaty|11102010260000000000000000|GAMMA|Gamma||||"}, zapisy.Select(AddressOf Opis))
    End Sub

    <Fact>
    Public Sub Plik_bez_dokumentow_KB_nie_daje_zapisow()
        Dim plik = Plik_EPP("[NAGLOWEK]" & vbCrLf & """FS"",1,0,1,""FS 1/2024""" & vbCrLf & vbCrLf & "[ZAWARTOSC]" & vbCrLf & "1,""A""" & vbCrLf)

        Assert.Empty(Czytaj_Plik_EPP(plik, JK_Struktury._Rodzaje_Dokumentow.KB_KP_Bankowe).ZapisyKB)
    End Sub

End Class
