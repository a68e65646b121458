' What the tests share: the program's main window on the stand-in databases, EPP files made for a
' test, and readings of the company's database and of the status window.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Wspolne

    ' Form1 as the program starts it: constructed (the start on the first company), then shown.
    Public Function Okno() As Form1
        Dim form As New Form1
        form.Show()
        Return form
    End Function

    ' A field of an EPP record: text in quotes, a quote doubled.
    Private Function Q(_Tekst As String) As String
        Return """" & _Tekst.Replace("""", """""") & """"
    End Function

    ' A KB document of 56 fields; _Numer is the full number, e.g. "BP 1/2024".
    Public Function Dokument(_Typ As String, _Numer As String, _Kod As String, _Nazwa As String, _Nip As String, _Opis As String, _Kwota As String,
                             Optional _Rachunek As String = "", Optional _Kraj As String = "") As String
        Dim pola = Enumerable.Repeat("", 56).ToArray
        pola(0) = Q(_Typ) : pola(1) = "1" : pola(3) = Q(_Numer) : pola(4) = "20240314000000" : pola(6) = Q(_Kod) : pola(8) = Q(_Nazwa)
        pola(12) = Q(_Nip) : pola(34) = Q("Opłaty") : pola(36) = Q(_Opis) : pola(42) = _Kwota : pola(52) = Q(_Rachunek) : pola(54) = Q(_Kraj)
        Return "[NAGLOWEK]" & vbCrLf & String.Join(",", pola) & vbCrLf
    End Function

    ' An EPP file, in Windows-1250, with these sections after its [INFO].
    Public Function Plik_EPP(ParamArray _Sekcje() As String) As String
        Dim plik = IO.Path.GetTempFileName()
        IO.File.WriteAllText(plik, "[INFO]" & vbCrLf & """1.11"",0,1250,""Test""" & vbCrLf & vbCrLf & String.Concat(_Sekcje), Text.Encoding.GetEncoding(1250))
        Return plik
    End Function

    ' The entries of an EPP file made of these sections, as the import takes them.
    Public Sub Wczytaj(ParamArray _Sekcje() As String)
        JK_Struktury.ZapisyKB = Czytaj_Plik_EPP(Plik_EPP(_Sekcje), JK_Struktury._Rodzaje_Dokumentow.KB_KP_Bankowe)
    End Sub

    Public Function Wiersze(_Tabela As String, _Warunek As String, ParamArray _Wartosci() As Object) As DataTable
        Return Tabela_Select("*", _Tabela, _Warunek, "", False, 0, _Wartosci)
    End Function

    Public Function Status() As String
        Return Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "Status").Controls(0).Text
    End Function

    Public Sub Zaloguj()
        Assert.True(JK_CDN_Logowanie_OPT("KB", Nothing, New CDNBase.Application, JK_OPT_Login, False, Nothing, False))
    End Sub

    ' A setting that a test changed is saved back with its default.
    Public Sub Przywroc_Ustawienie(_Nazwa As String)
        Rejestr_Zapisz(_Nazwa, MyApp_Par_Dodatkowe.Parametry(_Nazwa).Domyslna, False)
    End Sub

End Module
