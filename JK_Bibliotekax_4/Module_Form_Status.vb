' The program's status window: the steps of a run, a line each, coloured by the prefix of the text
' (#C red, #P orange, #Z green, #N blue), which it does not show.
Public Module Module_Form_Status

    Private Okno As Form
    Private Lista As RichTextBox

    Friend Sub Form_Status_Dodaj_Linie(_Tekst As String, _Kolor As Color)

        If Okno Is Nothing OrElse Okno.IsDisposed Then
            Okno = New Form With {.Text = "Status", .Size = New Size(640, 400)}
            Lista = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
            Okno.Controls.Add(Lista)
        End If

        If Not Okno.Visible Then Okno.Show()

        Lista.SelectionStart = Lista.TextLength
        Lista.SelectionColor = _Kolor
        Lista.SelectedText = _Tekst & vbLf
        Okno.Refresh()

    End Sub

    ' The other arguments of the callers' form are not used by the window.
    Public Sub Form_Status_Dodaj_Opis(_Tekst As String, _Opcja2 As Boolean, _Opcja3 As String, _Opcja4 As Boolean, _Opcja5 As Boolean)

        Dim i As Integer = Array.IndexOf({"#C", "#P", "#Z", "#N"}, Left(_Tekst, 2))

        If i < 0 Then
            Form_Status_Dodaj_Linie(_Tekst, Color.Black)
        Else
            Form_Status_Dodaj_Linie(Mid(_Tekst, 3), {Color.Red, Color.DarkOrange, Color.Green, Color.Blue}(i))
        End If

    End Sub

    ' True starts a run in a cleared window; False ends it and leaves the window to be read.
    Public Sub JK_Powiedz(_Start As Boolean)

        If _Start AndAlso Lista IsNot Nothing Then Lista.Clear()

        Form_Status_Dodaj_Linie(If(_Start, "Start: ", "Koniec: ") & Now, Color.Black)

        Cursor.Current = If(_Start, Cursors.WaitCursor, Cursors.Default)

    End Sub

End Module
