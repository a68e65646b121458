' The program's values in the registry, under its own key.
Public Module JK_Rejestry

    Private Function Klucz(_Globalnie As Boolean) As Microsoft.Win32.RegistryKey
        Return If(_Globalnie, Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser).CreateSubKey("Software\JK\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(_Nazwa As String, _Wartosc As Object, _Globalnie As Boolean)
        Using k = Klucz(_Globalnie)
            k.SetValue(_Nazwa, _Wartosc)
        End Using
    End Sub

    ' A value never saved gives the default of the parameter registered under that name, else "".
    Public Function Rejestr_Odczytaj(_Nazwa As String, _Globalnie As Boolean) As Object
        Dim parametr As JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy = Nothing
        MyApp_Par_Dodatkowe.Parametry.TryGetValue(_Nazwa, parametr)
        Using k = Klucz(_Globalnie)
            Return k.GetValue(_Nazwa, If(parametr?.Domyslna, ""))
        End Using
    End Function

End Module
