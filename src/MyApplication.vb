Namespace My

    ' The start: the application framework shows Form1.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            MainForm = New Form1
        End Sub

    End Class

End Namespace
