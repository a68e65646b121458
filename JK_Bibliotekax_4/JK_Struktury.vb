' The data that the parts of the program hand each other: the KB entries read from an EPP file and
' the program's own parameters.
Public Class JK_Struktury

    Public Enum _Rodzaje_Dokumentow
        KB_KP_Bankowe ' the cash and bank documents KP, KW, BP, BW
    End Enum

    ' The entries of the last EPP file read.
    Public Shared ZapisyKB As New ZapisyKB_Class

    Public Class ZapisyKB_Class

        Public ZapisyKB As ZapisKB() = {}

        Public Sub AddNew(_Zapis As ZapisKB)
            ReDim Preserve ZapisyKB(ZapisyKB.Length)
            ZapisyKB(ZapisyKB.Length - 1) = _Zapis
        End Sub

        Public Class ZapisKB

            ' As Optima counts them.
            Public Enum _Kierunek
                Przychod = 1
                Rozchod = -1
            End Enum

            Public SymbolDokumentu As String = ""
            Public NumerObcy As String = ""
            Public Opis As String = ""
            Public DataDok As Date
            Public Kwota As Decimal
            Public KwotaSys As Decimal
            Public Kierunek As _Kierunek
            Public Kategoria As String = ""
            Public RachunekNr As String = ""
            Public Podmiot As New Kontrahent

        End Class

    End Class

    Public Class Kontrahent
        Public Kod As String = ""
        Public Nazwa1 As String = ""
        Public Nazwa2 As String = ""
        Public Nazwa3 As String = ""
        Public Nip As String = ""
        Public Nip_Kraj As String = ""
    End Class

    ' The parameters that the program registers; the settings window lists them and
    ' Rejestr_Odczytaj gives the default of one that was never saved.
    Public Class MyApp_Par_Dodatkowe_Class

        Public Parametry As New Dictionary(Of String, Par_Dodatkowy)

        Public Sub AddNew(_Nazwa As String, _Domyslna As String, _Grupa As String,
                          Optional _Typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tekst,
                          Optional _Wartosci As String() = Nothing)
            Parametry(_Nazwa) = New Par_Dodatkowy With {.Nazwa = _Nazwa, .Domyslna = _Domyslna, .Grupa = _Grupa, .Typ = _Typ, .Wartosci = _Wartosci}
        End Sub

        Public Class Par_Dodatkowy

            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                Tekst
                Lista ' only the values in Wartosci
            End Enum

            Public Nazwa As String
            Public Domyslna As String
            Public Grupa As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Wartosci As String()

        End Class

    End Class

End Class
