''' <summary>
''' Reversibly scrambles text by XORing each character with the matching character of a fixed,
''' repeating key. Encripta writes each result as two hex digits, and DesEncripta reads those digits
''' back in pairs to undo it.
''' </summary>
Public Class EncriptClass

    '-- funcion para encriptar las contraseñas (pass = la contraseña a encriptar)
    Public Shared Function Encripta(ByVal pass As String) As String
        Dim Cad As String
        Dim Cod As String = "%ü&/@#$A%"
        Dim CadStr As String
        Dim CodStr As String
        Dim Cont As Integer
        Encripta = ""
        For Cont = 1 To Len(pass)
            CadStr = Mid(pass, Cont, 1)
            ' The key wraps around, so the tenth character reuses the first key character.
            CodStr = Mid(Cod, ((Cont - 1) Mod Len(Cod)) + 1, 1)
            Cad = Hex$(Asc(CodStr) Xor Asc(CadStr))
            ' Padding turns a value like "5" into "05", keeping exactly two digits per character,
            ' which DesEncripta's step of 2 relies on.
            Encripta = Encripta & Right("0" & Cad, 2)
        Next
        Return Encripta
    End Function

    '-- funcion para desencriptar contraseñas (pass = contraseña a desencriptar)
    Public Shared Function DesEncripta(ByVal pass As String) As String
        Dim Cad As String
        Dim Cod As String = "%ü&/@#$A%"
        Dim CadStr As String
        Dim CodStr As String
        Dim Cont1, Cont2 As Integer
        DesEncripta = ""
        Cont2 = 1
        ' Cont2 counts decoded characters, so it selects the same key character that encoding
        ' used.
        For Cont1 = 1 To Len(pass) Step 2
            CadStr = Mid(pass, Cont1, 2)
            CodStr = Mid(Cod, ((Cont2 - 1) Mod Len(Cod)) + 1, 1)
            ' The "&h" prefix makes Val read the pair as hexadecimal, e.g. "4A" gives 74.
            Cad = Chr(Asc(CodStr) Xor CLng(Val("&h" & CadStr)))
            DesEncripta = DesEncripta & Cad
            Cont2 = Cont2 + 1
        Next
        Return DesEncripta
    End Function

End Class
