' The settings window.
Public Class TestyOpcje

    <Fact>
    Public Sub Okno_opcji_zapisuje_wartosci_parametrow()
        Dim form = Okno()
        Dim opcje As New Form_Opcje
        ' Each option is a control named with the full parameter name, so Find with
        ' searchAllChildren locates it inside nested containers.
        Dim pola = opcje.Controls.Find("Czy przerwać import po wystąpieniu błędu <Tak/Nie>", True)

        Assert.Equal(9, opcje.Controls(0).Controls.OfType(Of ComboBox).Count)
        Assert.Equal({"Tak", "Nie"}, DirectCast(pola(0), ComboBox).Items.Cast(Of String))
        pola(0).Text = "Tak"
        opcje.Controls.Find("Importuj dokumenty przychodowe bankowe <BP;BP1;BP2>", True)(0).Text = "BP;BP1"
        ' Zapisz_Click is called directly. The Finally block restores both defaults in the
        ' registry so that the changed values don't carry into other tests.
        Try
            opcje.Zapisz_Click(Nothing, EventArgs.Empty)

            Assert.Equal("Tak", Rejestr_Odczytaj("Czy przerwać import po wystąpieniu błędu <Tak/Nie>", False))
            Assert.Equal("BP;BP1", Rejestr_Odczytaj("Importuj dokumenty przychodowe bankowe <BP;BP1;BP2>", False))
        Finally
            Przywroc_Ustawienie("Czy przerwać import po wystąpieniu błędu <Tak/Nie>")
            Przywroc_Ustawienie("Importuj dokumenty przychodowe bankowe <BP;BP1;BP2>")
        End Try
        form.Close()
    End Sub

End Class
