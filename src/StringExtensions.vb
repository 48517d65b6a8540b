Imports System.Data.SqlClient
Imports System.Web
Imports System.Security.Cryptography


''' <summary>
''' Extension helpers on String and Date: doubling quotes for SQL text, formatting dates for display
''' and for SQL, title casing, two reversible cipher pairs and URL decoding. Each function stands
''' alone and keeps no shared state. Encrypt and Decrypt build the same key from the pass string, so
''' text round-trips only when both get the same pass. XOREncryption and XORDecryption pair up the
''' same way over a hex string.
''' </summary>
Public Module StringExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function FormatSQL(ByVal [String] As String) As String
        ' Doubling each single quote lets the value sit inside a quoted SQL literal, so O'Neil
        ' becomes O''Neil.
        Return Replace([String], "'", "''")
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DisplayFormat(ByVal Input As String) As String
        ' CDate parses with the current culture and throws if the text is not a date; "T" is that
        ' culture's long time pattern, shown in parentheses after the date.
        Return CDate(Input).ToString("dd-MMM-yyyy") & " (" & CDate(Input).ToString("T") & ")"
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DisplayFormat2(ByVal Input As String) As String
        Return CDate(Input).ToString("ddd dd MMM yyyy") & " (" & CDate(Input).ToString("T") & ")"
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function CaseTitle(ByVal [String] As String) As String
        ' Lowercasing first is needed because ToTitleCase leaves all-uppercase words unchanged, so
        ' "HELLO WORLD" becomes "Hello World" only after this step.
        Return System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase([String].ToLower)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SQLDateTime(ByVal [Date] As Date, Optional ByVal [Option] As Integer = 1) As String
        Dim res As String = ""
        ' Option values outside 1 to 6 match no case and return an empty string. Options 1 and 3
        ' use an unpadded hour (9:05:00), while 4 and 5 pad it (09:05:00).
        Select Case [Option]
            Case 1
                res = [Date].ToString("yyyy-MM-dd H:mm:ss")
            Case 2
                res = [Date].ToString("yyyy-MM-dd")
            Case 3
                res = [Date].ToString("yyyy-MM-dd-H-mm-ss")
            Case 4
                res = [Date].ToString("yyyy-MM-dd HH:mm:ss")
            Case 5
                res = [Date].ToString("HH:mm:ss")
            Case 6
                res = [Date].ToString("ddd dd/MM/yy HH:mm:ss")
        End Select
        Return res
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function Encrypt(ByVal input As String, ByVal pass As String) As String
        Dim AES As New RijndaelManaged


        Dim md5 As New MD5CryptoServiceProvider
        Dim res As String = ""


        Try

            ' The first copy puts the MD5 digest in bytes 0-15. The second writes it again at
            ' 15-30, replacing byte 15 with digest byte 0, and byte 31 stays zero. Decrypt builds
            ' the same bytes, which lets it reverse this output.
            Dim hash(31) As Byte
            Dim temp As Byte() = md5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            ' ECB mode uses no IV, so the output is Base64 of the padded cipher blocks alone.
            AES.Mode = CipherMode.ECB
            Dim encryptor As ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
            res = Convert.ToBase64String(encryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Catch ex As Exception

        End Try
        ' Any exception in the Try is swallowed and leaves res empty, so callers get "" instead of
        ' an error.
        Return res

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Decrypt(ByVal input As String, ByVal pass As String) As String
        Dim AES As New RijndaelManaged
        Dim md5 As New MD5CryptoServiceProvider
        Dim res As String = ""
        Try

            Dim hash(31) As Byte
            Dim temp As Byte() = md5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim decryptor As ICryptoTransform = AES.CreateDecryptor
            ' Input must be Base64 text as produced by Encrypt; a Base64 or decryption error ends
            ' in the empty result below.
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            res = System.Text.Encoding.UTF8.GetString(decryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Catch ex As Exception

        End Try
        Return res

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function XORDecryption(ByVal input As String, CodeKey As String) As String
        On Error Resume Next
        Dim res As String = ""
        Dim Inputstring_Len, t As Long
        Dim Keychar_Dec, Inputchar_Dec As Integer
        ' Each plaintext character was written as two hex digits, so half the length gives the
        ' character count.
        Inputstring_Len = Len(input) / 2
        For t = 1 To Inputstring_Len
            Inputchar_Dec = Val("&H" & Mid((input), 2 * (t) - 1, 2))
            ' The key index is (t Mod length)+1, so for key "abc" t=1 uses 'b', t=2 'c', t=3 'a'.
            ' It must match XOREncryption for text to round-trip.
            Keychar_Dec = Asc(Mid((CodeKey), ((t) Mod Len(CodeKey)) + 1, 1))
            res = res & Chr(Inputchar_Dec Xor Keychar_Dec)
        Next
        Return res
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function XOREncryption(ByVal input As String, CodeKey As String) As String
        On Error Resume Next
        Dim res As String = ""
        Dim Inputstring_Len, t As Long
        Dim Inputchar_Dec, Keychar_Dec, Cryptchar_Dec As Integer
        Dim Cryptchar_Hex As String
        Inputstring_Len = Len(input)
        For t = 1 To Inputstring_Len
            Inputchar_Dec = Asc(Mid((input), t, 1))
            Keychar_Dec = Asc(Mid((CodeKey), ((t) Mod Len(CodeKey)) + 1, 1))
            Cryptchar_Dec = Inputchar_Dec Xor Keychar_Dec
            Cryptchar_Hex = Hex(Cryptchar_Dec)
            ' Padding to two digits keeps pairs fixed-width for XORDecryption, so 10 becomes "0A"
            ' rather than "A".
            If Len(Cryptchar_Hex) = 1 Then Cryptchar_Hex = "0" & Cryptchar_Hex
            res = res & Cryptchar_Hex
        Next
        Return res
    End Function

    <Global.System.Runtime.CompilerServices.Extension()>
    Public Function HTMLDecode(ByVal Input As String) As String
        ' UrlDecode turns %xx escapes and plus signs into characters, and Trim then drops
        ' surrounding whitespace.
        Return System.Web.HttpUtility.UrlDecode(Input).Trim
    End Function

End Module
