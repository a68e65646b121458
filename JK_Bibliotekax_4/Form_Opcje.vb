' The settings window: the parameters registered with MyApp_Par_Dodatkowe.AddNew, by group, each with
' the value that Rejestr_Odczytaj gives; one of type Lista offers only its values. "Zapisz" saves them.
Public Class Form_Opcje
    Inherits Form

    ''' <summary>
    ''' Two columns: each parameter's name label, then its field, with each group's header spanning
    ''' both; Zapisz_Click finds a field here by its Name, which is the parameter's name.
    ''' </summary>
    Private ReadOnly Tabela As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}

    Public Sub New()

        Text = "Opcje"
        Size = New Size(900, 420)

        For Each grupa In MyApp_Par_Dodatkowe.Parametry.Values.GroupBy(Function(p) p.Grupa)

            Dim naglowek As New Label With {.Text = grupa.Key, .AutoSize = True, .Font = New Font(Font, FontStyle.Bold)}
            Tabela.Controls.Add(naglowek)
            Tabela.SetColumnSpan(naglowek, 2)

            For Each parametr In grupa
                Dim lista As Boolean = parametr.Typ = JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Lista
                ' A Lista parameter gets a DropDownList, which takes only the items added next,
                ' from Wartosci; a Tekst one takes any text.
                Dim pole As New ComboBox With {.Name = parametr.Nazwa, .Width = 200, .DropDownStyle = If(lista, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)}
                If lista Then pole.Items.AddRange(parametr.Wartosci)
                Tabela.Controls.Add(New Label With {.Text = parametr.Nazwa, .AutoSize = True})
                Tabela.Controls.Add(pole)
                ' The saved value, or the registered default when none was saved, is set after the
                ' items so that a list can select it.
                pole.Text = Rejestr_Odczytaj(parametr.Nazwa, False)
            Next

        Next

        Dim zapisz As New Button With {.Text = "Zapisz", .Dock = DockStyle.Bottom}
        AddHandler zapisz.Click, AddressOf Zapisz_Click

        Controls.Add(Tabela)
        Controls.Add(zapisz)

    End Sub

    Public Sub Zapisz_Click(sender As Object, e As EventArgs)
        For Each nazwa In MyApp_Par_Dodatkowe.Parametry.Keys
            ' Each field's text is saved under its parameter's name in the current user's key.
            Rejestr_Zapisz(nazwa, Tabela.Controls(nazwa).Text, False)
        Next
        Close()
    End Sub

End Class
