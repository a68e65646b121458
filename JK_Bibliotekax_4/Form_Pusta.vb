' The base form of the program's windows: a top status strip showing the current company, a bottom
' one with the status line, and the button that opens the settings window,
' kept in front of the controls that a form adds.
Public Class Form_Pusta
    Inherits Form

    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top}
    Public TSL_Firma As New ToolStripStatusLabel
    Public SS_Dolny As New StatusStrip
    Public TSL_Status As New ToolStripStatusLabel
    Public WithEvents _Form_Opcje As New Button With {.Text = "Opcje", .Size = New Size(75, 21)}

    Public Sub New()
        SS_Gorny.Items.Add(TSL_Firma)
        SS_Dolny.Items.Add(TSL_Status)
        Controls.AddRange({_Form_Opcje, SS_Gorny, SS_Dolny})
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        TSL_Firma.Text = "Firma: " & _Firma_Nazwa
        _Form_Opcje.BringToFront()
        MyBase.OnLoad(e)
    End Sub

    Private Sub _Form_Opcje_Click(sender As Object, e As EventArgs) Handles _Form_Opcje.Click
        Using okno As New Form_Opcje
            okno.ShowDialog(Me)
        End Using
    End Sub

End Class
