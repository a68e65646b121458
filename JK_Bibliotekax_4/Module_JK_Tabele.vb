' Reading tables through ADO.NET, with the provider and connection string that App.config names.
Public Module Module_JK_Tabele

    ' SELECT _Kolumny FROM _Tabela [WHERE _Warunek] [ORDER BY _Sortowanie], from the current company's
    ' database or, with _Czy_Konfiguracja, from the configuration database. _Parametry are the values
    ' of @p0, @p1, ... in the condition; a _Timeout above 0 is the command's timeout in seconds.
    Public Function Tabela_Select(_Kolumny As String, _Tabela As String, _Warunek As String, _Sortowanie As String,
                                  _Czy_Konfiguracja As Boolean, _Timeout As Integer, ParamArray _Parametry() As Object) As DataTable

        Dim ustawienia = ConfigurationManager.ConnectionStrings("Konfiguracja")
        Dim polaczenie As New DbConnectionStringBuilder With {.ConnectionString = ustawienia.ConnectionString}

        If Not _Czy_Konfiguracja Then polaczenie("Database") = _Firma_Baza

        Using cn = DbProviderFactories.GetFactory(ustawienia.ProviderName).CreateConnection(), cmd = cn.CreateCommand()

            cn.ConnectionString = polaczenie.ConnectionString
            cmd.CommandText = "SELECT " & _Kolumny & " FROM " & _Tabela & IIf(_Warunek <> "", " WHERE " & _Warunek, "") & IIf(_Sortowanie <> "", " ORDER BY " & _Sortowanie, "")
            If _Timeout > 0 Then cmd.CommandTimeout = _Timeout

            For i = 0 To _Parametry.Length - 1
                Dim parametr = cmd.CreateParameter()
                parametr.ParameterName = "@p" & i
                parametr.Value = _Parametry(i)
                cmd.Parameters.Add(parametr)
            Next

            cn.Open()

            Dim dt As New DataTable
            dt.Load(cmd.ExecuteReader())
            Return dt

        End Using

    End Function

End Module
