Imports System.Security.Cryptography
Imports System.Text

Module modEncrypt
    Private Const EncryptActive As Boolean = True
    Private Const EncryptKey As String = "ENCRYPT_KEY_PLACEHOLDER"

    ''' <summary>
    ''' Blank text, or text already starting with "#/#", comes back trimmed and unchanged, so
    ''' encrypting twice has no effect. Other text becomes "#/#" plus the Base64 of its ciphertext.
    ''' </summary>
    Public Function Encrypt(ByVal text As String) As String
        On Error Resume Next

        Dim simple As String = SimpleSecrit(EncryptKey)
        Dim result As String = ""
        If 0 Or text.Trim = "" Or Microsoft.VisualBasic.Left(text.Trim, 3) = "#/#" Then
            result = text.Trim
        Else
            Dim myRijndael As RijndaelManaged = New RijndaelManaged
            Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
            ' The 32-byte array makes a 256-bit key. The second MD5 copy starts at index 15,
            ' overwriting the first copy's last byte and leaving index 31 at zero. Decrypt must
            ' build exactly these bytes.
            Dim arrKeyValue(31) As Byte
            Array.Copy(md5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(simple)), 0, arrKeyValue, 0, 16)
            Array.Copy(md5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(simple)), 0, arrKeyValue, 15, 16)
            myRijndael.Key = arrKeyValue
            myRijndael.Mode = CipherMode.ECB
            Dim encryptor As ICryptoTransform = myRijndael.CreateEncryptor
            ' Text is encoded as UTF-16, which Decrypt mirrors with Encoding.Unicode.GetString.
            Dim toEncrypt() As Byte = System.Text.Encoding.Unicode.GetBytes(text)
            result = Convert.ToBase64String(encryptor.TransformFinalBlock(toEncrypt, 0, toEncrypt.Length))
            result = "#/#" & result

        End If
        Return result
    End Function

    ''' <summary>
    ''' Text without "#/#" is treated as plain and returned trimmed. If Base64 decoding or
    ''' decryption fails, the skipped assignment leaves result empty, and that empty string is
    ''' returned.
    ''' </summary>
    Public Function Decrypt(ByVal text As String) As String
        On Error Resume Next

        Dim simple As String = SimpleSecrit(EncryptKey)
        Dim result As String = ""
        If Microsoft.VisualBasic.Left(text.Trim, 3) = "#/#" Then
            text = Microsoft.VisualBasic.Mid(text, 4)
            Dim myRijndael As RijndaelManaged = New RijndaelManaged()
            Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
            Dim arrKeyValue(31) As Byte

            Array.Copy(md5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(simple)), 0, arrKeyValue, 0, 16)
            Array.Copy(md5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(simple)), 0, arrKeyValue, 15, 16)

            myRijndael.Key = arrKeyValue
            myRijndael.Mode = CipherMode.ECB
            Dim decryptor As ICryptoTransform = myRijndael.CreateDecryptor
            Dim encrypted As Byte() = Convert.FromBase64String(text)
            result = System.Text.Encoding.Unicode.GetString(decryptor.TransformFinalBlock(encrypted, 0, encrypted.Length))
            Return result
        Else
            Return text.Trim
        End If
    End Function

    ''' <summary>
    ''' Mirrors each character's position p in the 62-character alphabet to 63 - p: "0" (1) becomes
    ''' "z" (62), and "A" (11) becomes "p" (52). Other characters pass through, and applying it
    ''' twice restores the input.
    ''' </summary>
    Public Function SimpleSecrit(ByVal data)
        Dim newValue, NewLetter, letter, st
        st = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"
        NewLetter = ""
        For nCount = 1 To Len(data)
            letter = Mid(data, nCount, 1)
            newValue = InStr(st, letter)
            If newValue > 0 Then
                NewLetter = NewLetter & Mid(st, (Len(st) - newValue) + 1, 1)
            Else
                NewLetter = NewLetter & letter
            End If
        Next
        SimpleSecrit = NewLetter
    End Function

End Module
