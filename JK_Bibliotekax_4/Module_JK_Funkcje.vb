' Small helpers used all over the program.
Public Module Module_JK_Funkcje

    ' A place for a breakpoint; does nothing.
    Public Sub oo()
    End Sub

    ' Marks in the debugger's output where a procedure starts.
    Public Sub JK_Stop(_Miejsce As String)
        Debug.WriteLine(_Miejsce)
    End Sub

    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
    End Sub

    ' Encodes a text: its UTF-8 bytes XOR the key's (the library's own key when _Klucz is empty), in
    ' Base64. The program only ever encodes with it.
    Public Function JK_Kr(_Tekst As String, _Koduj As Boolean, _Klucz As String) As String
        Dim klucz As Byte() = Text.Encoding.UTF8.GetBytes(If(_Klucz = "", "JK_Bibliotekax_4", _Klucz))
        Dim bajty As Byte() = Text.Encoding.UTF8.GetBytes(_Tekst)
        For i = 0 To bajty.Length - 1
            bajty(i) = bajty(i) Xor klucz(i Mod klucz.Length)
        Next
        Return Convert.ToBase64String(bajty)
    End Function

    Public Function JK_Split(_Tekst As String, _Separator As String, _Opcje As StringSplitOptions) As String()
        Return _Tekst.Split({_Separator}, _Opcje)
    End Function

    Public Function JK_MIN(_a As Double, _b As Double) As Double
        Return Math.Min(_a, _b)
    End Function

End Module
