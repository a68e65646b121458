' STAND-IN for the COM objects of Comarch ERP Optima (CDNBase, OP_KASBOLib, CDNHeal), which can't be
' had here. Not Optima's code: a small class library written from what "Import KB z EPP" calls of it.
' It works on the stand-in databases of stubs/bazy.sql: the configuration database that the
' program's App.config names ("Konfiguracja"), and the company databases that it lists.
' A collection indexed with a filter text runs that text as the WHERE clause on its table and throws
' when no row matches; AddNew gives a new object, which the session's Save inserts.

Namespace CDNBase

    Public Class Application

        ' Checks the operator and password in the configuration database and opens the company.
        Public Function Login(_Operator As String, _Haslo As String, _Firma As String, ParamArray _Moduly() As Object) As ILogin
            Dim konfiguracja As New Baza(Nothing)
            If konfiguracja.Tabela("SELECT Ope_OpeID FROM CDN.Operatorzy WHERE Ope_Kod = @p0 AND Ope_Haslo = @p1", _Operator, _Haslo).Rows.Count = 0 Then
                Throw New UnauthorizedAccessException("Nieprawidłowy operator lub hasło.")
            End If
            Dim firma = konfiguracja.Tabela("SELECT Baz_NazwaBazy FROM CDN.Bazy WHERE Baz_Nazwa = @p0", _Firma)
            If firma.Rows.Count = 0 Then Throw New ArgumentException("Nie ma firmy " & _Firma & ".")
            Return New ILogin With {.Baza = firma.Rows(0)(0)}
        End Function

        ''' <summary>
        ''' Empty in this stub; in Optima, UnlockApp releases the application that the login holds.
        ''' </summary>
        Public Sub UnlockApp()
        End Sub

    End Class

    Public Class ILogin
        Friend Baza As String

        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Baza = New Baza(Baza)}
        End Function
    End Class

    Public Class AdoSession
        Friend Baza As Baza
        Friend Nowe As New List(Of Rekord)

        ' The table and key column of each collection.
        Private Shared ReadOnly Tabele As New Dictionary(Of String, String()) From {
            {"ZapisyKB", {"CDN.BnkZapisy", "BZp_BZpID"}},
            {"Rachunki", {"CDN.BnkRachunki", "BRa_BRaID"}},
            {"RaportyKB", {"CDN.BnkRaporty", "BRp_BRpID"}},
            {"Banki", {"CDN.BnkNazwy", "BNa_BNaID"}},
            {"ZdarzeniaKB", {"CDN.BnkZdarzenia", "BZd_BZdID"}},
            {"RozliczeniaKB", {"CDN.BnkRozKwoty", "BRK_BRKID"}},
            {"Kontrahenci", {"CDN.Kontrahenci", "Knt_KntID"}},
            {"Kategorie", {"CDN.Kategorie", "Kat_KatID"}},
            {"DefinicjeDokumentow", {"CDN.DokDefinicje", "DDf_DDfID"}}}

        ' "CDN.ZapisyKB" gives the collection OP_KASBOLib.ZapisyKB, "CDN.Kontrahenci" CDNHeal.Kontrahenci.
        Public Function CreateObject(_ProgID As String) As Object
            Dim nazwa = Mid(_ProgID, 5)
            Dim typ = If(GetType(Kolekcja).Assembly.GetType("OP_KASBOLib." & nazwa), GetType(Kolekcja).Assembly.GetType("CDNHeal." & nazwa))
            Dim kolekcja As Kolekcja = Activator.CreateInstance(typ)
            kolekcja.Sesja = Me
            kolekcja.Tabela = Tabele(nazwa)(0)
            kolekcja.Klucz = Tabele(nazwa)(1)
            Return kolekcja
        End Function

        ' Inserts what was added since the last Save and gives it its IDs.
        Public Sub Save()
            ' Only records added with AddNew are written, and only by insert; in Optima, the
            ' session's Save also writes changes made to objects read through the session, which
            ' this stub does not save.
            Dim rekordy = Nowe.ToArray
            Nowe.Clear()
            For Each rekord In rekordy
                rekord.Zapisz()
            Next
        End Sub
    End Class

    Friend Class Baza
        Private ReadOnly Fabryka As DbProviderFactory
        Private ReadOnly Polaczenie As String

        ' Nothing: the configuration database; else the company database of that name.
        Sub New(_Nazwa As String)
            Dim ustawienia = ConfigurationManager.ConnectionStrings("Konfiguracja")
            Fabryka = DbProviderFactories.GetFactory(ustawienia.ProviderName)
            Dim budowa As New DbConnectionStringBuilder With {.ConnectionString = ustawienia.ConnectionString}
            If _Nazwa IsNot Nothing Then budowa("Database") = _Nazwa
            Polaczenie = budowa.ConnectionString
        End Sub

        Function Tabela(_Sql As String, ParamArray _Wartosci() As Object) As DataTable
            Using cn = Fabryka.CreateConnection(), cmd = cn.CreateCommand()
                cn.ConnectionString = Polaczenie
                cmd.CommandText = _Sql
                For i = 0 To _Wartosci.Length - 1
                    Dim parametr = cmd.CreateParameter()
                    parametr.ParameterName = "@p" & i
                    parametr.Value = If(_Wartosci(i), DBNull.Value)
                    cmd.Parameters.Add(parametr)
                Next
                cn.Open()
                Dim dt As New DataTable
                dt.Load(cmd.ExecuteReader())
                Return dt
            End Using
        End Function

        Function Wstaw(_Tabela As String, _Klucz As String, _Kolumny As String, ParamArray _Wartosci() As Object) As Integer
            Return Tabela("INSERT INTO " & _Tabela & " (" & _Kolumny & ") VALUES (" & String.Join(", ", _Wartosci.Select(Function(w, i) "@p" & i)) &
                          ") RETURNING " & _Klucz, _Wartosci).Rows(0)(0)
        End Function
    End Class

    Public MustInherit Class Rekord
        Friend Sesja As AdoSession
        Public ID As Integer

        Friend Overridable Sub Wczytaj(_Wiersz As DataRow)
        End Sub

        Protected Overridable Function Wstaw() As Integer
            Throw New NotSupportedException(Me.GetType.Name & " nie jest zapisywany.")
        End Function

        Friend Sub Zapisz()
            If ID = 0 Then ID = Wstaw()
        End Sub

        Protected Shared Function Id_Lub_Null(_Rekord As Rekord) As Object
            Return If(_Rekord Is Nothing, Nothing, CObj(_Rekord.ID))
        End Function
    End Class

    Public MustInherit Class Kolekcja
        Friend Sesja As AdoSession
        Friend Tabela As String
        Friend Klucz As String
    End Class

    Public Class Kolekcja(Of T As {Rekord, New})
        Inherits Kolekcja

        Default Public ReadOnly Property Item(_Filtr As String) As T
            Get
                Dim dt = Sesja.Baza.Tabela("SELECT * FROM " & Tabela & " WHERE " & _Filtr)
                If dt.Rows.Count = 0 Then Throw New KeyNotFoundException("Nie znaleziono: " & _Filtr)
                Dim rekord As New T With {.Sesja = Sesja, .ID = dt.Rows(0)(Klucz)}
                rekord.Wczytaj(dt.Rows(0))
                Return rekord
            End Get
        End Property

        Public Function AddNew() As T
            Dim rekord As New T With {.Sesja = Sesja}
            Sesja.Nowe.Add(rekord)
            Return rekord
        End Function
    End Class

End Namespace

Namespace OP_KASBOLib

    Public Class ZapisyKB : Inherits CDNBase.Kolekcja(Of ZapisKB) : End Class

    Public Class Rachunki : Inherits CDNBase.Kolekcja(Of Rachunek) : End Class

    Public Class RaportyKB : Inherits CDNBase.Kolekcja(Of RaportKB) : End Class

    Public Class Banki : Inherits CDNBase.Kolekcja(Of Bank) : End Class

    Public Class ZdarzeniaKB : Inherits CDNBase.Kolekcja(Of ZdarzenieKB) : End Class

    Public Class RozliczeniaKB : Inherits CDNBase.Kolekcja(Of RozliczenieKBClass) : End Class

    Public Class Rachunek : Inherits CDNBase.Rekord : End Class

    Public Class RaportKB : Inherits CDNBase.Rekord : End Class

    Public Class Bank : Inherits CDNBase.Rekord : End Class

    Public Class ZdarzenieKB : Inherits CDNBase.Rekord
        Public KwotaSys As Decimal
        Public KwotaRozSys As Decimal

        Friend Overrides Sub Wczytaj(_Wiersz As DataRow)
            KwotaSys = _Wiersz("BZd_KwotaSys")
            KwotaRozSys = _Wiersz("BZd_KwotaRozSys")
        End Sub
    End Class

    Public Class ZapisKB : Inherits CDNBase.Rekord
        Public Rachunek As Rachunek
        Public RaportKB As RaportKB
        Public DefinicjaDokumentu As CDNHeal.DefinicjaDokumentu
        Public Podmiot As CDNHeal.Kontrahent
        Public Kategoria As CDNHeal.Kategoria
        Public Bank As Bank
        Public NumerObcy, Opis, Nazwa1, Nazwa2, Nazwa3, RachunekNr As String
        Public DataDok As Date
        Public Kwota, KwotaSys As Decimal
        Public Kierunek As Integer

        ' A new contractor that the entry points at is inserted first.
        Protected Overrides Function Wstaw() As Integer
            If Podmiot IsNot Nothing Then Podmiot.Zapisz()
            Return Sesja.Baza.Wstaw("CDN.BnkZapisy", "BZp_BZpID", "BZp_BRaID, BZp_BRpID, BZp_DDfID, BZp_NumerObcy, BZp_Opis, BZp_PodmiotID, " &
                                    "BZp_Nazwa1, BZp_Nazwa2, BZp_Nazwa3, BZp_KatID, BZp_DataDok, BZp_BNaID, BZp_RachunekNr, BZp_Kwota, BZp_KwotaSys, BZp_Kierunek",
                                    Id_Lub_Null(Rachunek), Id_Lub_Null(RaportKB), Id_Lub_Null(DefinicjaDokumentu), NumerObcy, Opis, Id_Lub_Null(Podmiot),
                                    Nazwa1, Nazwa2, Nazwa3, Id_Lub_Null(Kategoria), DataDok, Id_Lub_Null(Bank), RachunekNr, Kwota, KwotaSys, Kierunek)
        End Function
    End Class

    ' A settlement of a document's event with an entry; it never exceeds what is open on either side.
    Public Class RozliczenieKBClass : Inherits CDNBase.Rekord
        Public Kwota As Decimal
        Private Zdarzenie As ZdarzenieKB
        Private Zapis As ZapisKB

        Public Sub UstawDokumentyKB(_Zdarzenie As ZdarzenieKB, _Zapis As ZapisKB, _Kierunek As Integer)
            UstawDokumentyKBiKwoteRoz(_Zdarzenie, _Zapis, Decimal.MaxValue, _Kierunek)
        End Sub

        Public Sub UstawDokumentyKBiKwoteRoz(_Zdarzenie As ZdarzenieKB, _Zapis As ZapisKB, _Kwota As Decimal, _Kierunek As Integer)
            Zdarzenie = _Zdarzenie
            Zapis = _Zapis
            Dim rozliczone As Decimal = Sesja.Baza.Tabela("SELECT COALESCE(SUM(BRK_Kwota), 0) FROM CDN.BnkRozKwoty WHERE BRK_PDokTyp = 2 AND BRK_PDokID = @p0", _Zapis.ID).Rows(0)(0)
            Kwota = {_Kwota, _Zdarzenie.KwotaSys - _Zdarzenie.KwotaRozSys, _Zapis.KwotaSys - rozliczone}.Min
        End Sub

        Protected Overrides Function Wstaw() As Integer
            Sesja.Baza.Tabela("UPDATE CDN.BnkZdarzenia SET BZd_KwotaRozSys = BZd_KwotaRozSys + @p0 WHERE BZd_BZdID = @p1 RETURNING BZd_BZdID", Kwota, Zdarzenie.ID)
            Return Sesja.Baza.Wstaw("CDN.BnkRozKwoty", "BRK_BRKID", "BRK_Kwota, BRK_LDokTyp, BRK_LDokID, BRK_PDokTyp, BRK_PDokID", Kwota, 1, Zdarzenie.ID, 2, Zapis.ID)
        End Function
    End Class

End Namespace

Namespace CDNHeal

    Public Class Kontrahenci : Inherits CDNBase.Kolekcja(Of Kontrahent) : End Class

    Public Class Kategorie : Inherits CDNBase.Kolekcja(Of Kategoria) : End Class

    Public Class DefinicjeDokumentow : Inherits CDNBase.Kolekcja(Of DefinicjaDokumentu) : End Class

    Public Class Kategoria : Inherits CDNBase.Rekord : End Class

    Public Class DefinicjaDokumentu : Inherits CDNBase.Rekord : End Class

    Public Class Kontrahent : Inherits CDNBase.Rekord
        Public Akronim, Nazwa1, Nazwa2, Nazwa3, Nip, NipKraj As String

        Protected Overrides Function Wstaw() As Integer
            Return Sesja.Baza.Wstaw("CDN.Kontrahenci", "Knt_KntID", "Knt_Kod, Knt_Nazwa1, Knt_Nazwa2, Knt_Nazwa3, Knt_Nip, Knt_NipKraj",
                                    Akronim, Nazwa1, Nazwa2, Nazwa3, Nip, NipKraj)
        End Function
    End Class

End Namespace
