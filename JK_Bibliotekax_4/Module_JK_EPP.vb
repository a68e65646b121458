' Reading EPP (EDI++) files: their cash and bank documents become KB entries.
Public Module Module_JK_EPP

    ' A file dialog, then the file's KB documents. Gives {{file, entries}}, or Nothing when the dialog
    ' is cancelled; shows the count and enables _Przycisk when there is at least one document.
    Public Function Wczytaj_Plik_EPP(_form As Object, _Przycisk As Button, _Rodzaj As JK_Struktury._Rodzaje_Dokumentow) As Object

        Using okno As New OpenFileDialog With {.Filter = "Pliki EPP (*.epp)|*.epp|Wszystkie pliki (*.*)|*.*"}

            If okno.ShowDialog() <> DialogResult.OK Then Return Nothing

            Dim zapisy As JK_Struktury.ZapisyKB_Class = Czytaj_Plik_EPP(okno.FileName, _Rodzaj)

            _form.TSL_Status.Text = "Liczba dokumentów KB w pliku: " & zapisy.ZapisyKB.Length
            _Przycisk.Enabled = zapisy.ZapisyKB.Length > 0

            If zapisy.ZapisyKB.Length = 0 Then MessageBox.Show("Plik nie zawiera dokumentów KB.", "Import KB z EPP", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return {New Object() {okno.FileName, zapisy}}

        End Using

    End Function

    ' Every [NAGLOWEK] record of a KP, KW, BP or BW document (the kind KB_KP_Bankowe) becomes an entry;
    ' the rest of the file is passed over.
    Public Function Czytaj_Plik_EPP(_Plik As String, _Rodzaj As JK_Struktury._Rodzaje_Dokumentow) As JK_Struktury.ZapisyKB_Class

        Dim zapisy As New JK_Struktury.ZapisyKB_Class
        Dim sekcja As String = ""

        For Each linia As String In IO.File.ReadAllLines(_Plik, Text.Encoding.GetEncoding(1250))

            If linia.StartsWith("[") Then
                sekcja = linia.Trim
                Continue For
            End If

            Dim p As List(Of String) = Pola_EPP(linia)

            If sekcja <> "[NAGLOWEK]" OrElse Not {"KP", "KW", "BP", "BW"}.Contains(p(0)) Then Continue For

            Dim zapis As New JK_Struktury.ZapisyKB_Class.ZapisKB With {
                .SymbolDokumentu = p(3).Split(" "c)(0),
                .Kierunek = If(p(0) = "KP" Or p(0) = "BP", JK_Struktury.ZapisyKB_Class.ZapisKB._Kierunek.Przychod, JK_Struktury.ZapisyKB_Class.ZapisKB._Kierunek.Rozchod),
                .NumerObcy = p(3),
                .Opis = p(36),
                .DataDok = Date.ParseExact(p(4), "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture),
                .Kwota = Decimal.Parse(p(42), Globalization.CultureInfo.InvariantCulture),
                .KwotaSys = .Kwota,
                .Kategoria = p(34),
                .RachunekNr = If(p(0).StartsWith("B"), p(52), "")}

            ' Optima's name lines are 50 characters long.
            zapis.Podmiot.Kod = p(6)
            zapis.Podmiot.Nazwa1 = Mid(p(8), 1, 50)
            zapis.Podmiot.Nazwa2 = Mid(p(8), 51, 50)
            zapis.Podmiot.Nazwa3 = Mid(p(8), 101, 50)
            zapis.Podmiot.Nip = p(12)
            zapis.Podmiot.Nip_Kraj = p(54)

            zapisy.AddNew(zapis)

        Next

        Return zapisy

    End Function

    ' The fields of a record: separated by commas, text in double quotes with a quote doubled.
    Private Function Pola_EPP(_Linia As String) As List(Of String)

        Dim pola As New List(Of String)
        Dim pole As New Text.StringBuilder
        Dim w_cudzyslowie As Boolean = False

        For i = 0 To _Linia.Length - 1
            Dim znak As Char = _Linia(i)
            If znak = """"c AndAlso w_cudzyslowie AndAlso i + 1 < _Linia.Length AndAlso _Linia(i + 1) = """"c Then
                pole.Append(znak)
                i += 1
            ElseIf znak = """"c Then
                w_cudzyslowie = Not w_cudzyslowie
            ElseIf znak = ","c AndAlso Not w_cudzyslowie Then
                pola.Add(pole.ToString)
                pole.Clear()
            Else
                pole.Append(znak)
            End If
        Next

        pola.Add(pole.ToString)

        Return pola

    End Function

End Module
