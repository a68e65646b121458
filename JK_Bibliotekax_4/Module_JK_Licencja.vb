' The licence: the licence server that App.config names ("Licencja_Serwer") is asked whether the
' company, by its NIP (CDN.Firma 1101), holds a licence for the program's modules. Only its answer
' "TAK" gives one; any other answer, or none, leaves the program in its DEMO version.
Public Module Module_JK_Licencja

    Public _Czy_Wersja_Demo As Boolean = True
    Public _Licencja_Wersja As String = "DEMO"

    Public Function Sprawdz_Licencje(_Moduly As String) As Boolean

        Dim dt As DataTable = Tabela_Select("Fir_Wartosc", "CDN.Firma", "Fir_Numer = @p0", "", False, 0, 1101)
        Dim nip As String = If(dt.Rows.Count > 0, dt.Rows(0)(0).ToString, "")

        Try
            Using klient As New Net.WebClient
                _Czy_Wersja_Demo = klient.DownloadString(ConfigurationManager.AppSettings("Licencja_Serwer") & "?nip=" & Uri.EscapeDataString(nip) &
                                                         "&moduly=" & Uri.EscapeDataString(_Moduly)).Trim <> "TAK"
            End Using
        Catch ex As Exception
            _Czy_Wersja_Demo = True
        End Try

        _Licencja_Wersja = If(_Czy_Wersja_Demo, "DEMO", "PEŁNA")

        Return Not _Czy_Wersja_Demo

    End Function

End Module
