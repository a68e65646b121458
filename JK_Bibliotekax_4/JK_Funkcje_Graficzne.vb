' The look of the program's windows.
Public Module JK_Funkcje_Graficzne

    ' The colour of an error's line in the status window.
    Public Enum _Tlo
        Czerwony = KnownColor.Red
    End Enum

    ' The icon of an error's message box.
    Public Enum _Ikona
        Blad = MessageBoxIcon.Error
    End Enum

    ' Every button on the control, at any depth, turns flat, with the border colour set in its
    ' FlatAppearance, while the mouse is on it.
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(_Kontrolka As Control)
        For Each kontrolka As Control In _Kontrolka.Controls
            If TypeOf kontrolka Is Button Then
                Dim przycisk As Button = kontrolka
                Dim styl As FlatStyle = przycisk.FlatStyle
                AddHandler przycisk.MouseEnter, Sub() przycisk.FlatStyle = FlatStyle.Flat
                AddHandler przycisk.MouseLeave, Sub() przycisk.FlatStyle = styl
                ' Mono draws no flat border on a button with a background image, so it is drawn here.
                AddHandler przycisk.Paint, Sub(sender, e) If przycisk.FlatStyle = FlatStyle.Flat Then ControlPaint.DrawBorder(e.Graphics, przycisk.ClientRectangle, przycisk.FlatAppearance.BorderColor, ButtonBorderStyle.Solid)
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(kontrolka)
        Next
    End Sub

End Module
