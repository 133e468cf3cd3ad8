Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Partial Class PrideTor
Friend Class Crypt

    Friend Class AES

      ''' <summary>
      ''' pwd also serves as the salt, so it needs at least 8 characters.
      ''' </summary>
      Friend Shared Function Encrypt(ByVal input As String, ByVal pwd As String) As String
        ' We use same PWD for salt to simplify calling methods
        Return Encrypt(input, pwd, pwd)
      End Function

      ''' <summary>
      ''' The salt must be at least 8 bytes in UTF-8, or Rfc2898DeriveBytes throws. The check below
      ''' fails early when pwd doubles as the salt.
      ''' </summary>
      Friend Shared Function Encrypt(ByVal input As String, ByVal pwd As String, ByVal salt As String) As String
        ' Very simple Pwd-Check
        If pwd = salt AndAlso pwd.Length < 8 Then
          ' Eine Exception  ist hier angebracht, weil der Aufrufer seine Parameter zu prüfen hat!
          Throw New ArgumentException("pwd")
        End If

        ' The key (32 bytes) and then the IV (16 bytes) are read from the same derived byte
        ' stream. Decrypt must use the same pwd and salt and read in the same order.
        Dim db As New Rfc2898DeriveBytes(pwd, System.Text.Encoding.UTF8.GetBytes(salt))
        Dim aes As New AesManaged()
        aes.KeySize = 256
        aes.BlockSize = 128
        aes.Mode = CipherMode.CBC

        ' Use the password to generate pseudo-random bytes for the encryption key.
        aes.Key = db.GetBytes(aes.KeySize \ 8)
        ' Use the password to generate pseudo-random bytes for the encryption IV. 
        ' Physically adding IV to SALT would be much better...but here we give AES the rest.
        aes.IV = db.GetBytes(aes.BlockSize \ 8)

        Dim enc As String
        Dim ms As New MemoryStream()
        Dim cs As CryptoStream
        Dim data() As Byte
        ' AES-Streams erzeugen
        cs = New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)

        ' The plaintext is encoded as UTF-8, and the result is returned as Base64 text.
        data = System.Text.Encoding.UTF8.GetBytes(input)
        ' Jetzt erst AES arbeiten lassen:
        cs.Write(data, 0, data.Length)

        ' Jetzt ist alles encrypted, aber MemoryStream enthält nur die encrypted  Bytes
        cs.FlushFinalBlock()
        cs.Close()
        enc = System.Convert.ToBase64String(ms.ToArray())
        ms.Close()
        aes.Clear()
        Return enc
      End Function

      Friend Shared Function Decrypt(ByVal input As String, ByVal pwd As String) As String
        ' We use same PWD for salt to simplify calling methods
        Return Decrypt(input, pwd, pwd)
      End Function

      ''' <summary>
      ''' A wrong password, wrong salt, bad Base64 or damaged data all surface as
      ''' ArgumentException("pwd").
      ''' </summary>
      Friend Shared Function Decrypt(ByVal input As String, ByVal pwd As String, ByVal salt As String) As String
        ' Very simple Pwd-Check
        If pwd = salt AndAlso pwd.Length < 8 Then
          ' Eine Exception  ist hier angebracht, weil der Aufrufer seine Parameter zu prüfen hat!
          Throw New ArgumentException("pwd")
        End If

        Dim dec As String = ""
        Dim db As New Rfc2898DeriveBytes(pwd, System.Text.Encoding.UTF8.GetBytes(salt))
        Dim aes As New AesManaged()
        aes.KeySize = 256
        aes.BlockSize = 128
        aes.Mode = CipherMode.CBC

        ' Use the password to generate pseudo-random bytes for the encryption key.
        aes.Key = db.GetBytes(aes.KeySize \ 8)
        ' Use the password to generate pseudo-random bytes for the encryption IV. 
        ' Physically adding IV to SALT would be much better...but here we give AES the rest.
        aes.IV = db.GetBytes(aes.BlockSize \ 8)

        Dim ms As New MemoryStream()
        Dim cs As New CryptoStream(ms, aes.CreateDecryptor(), CryptoStreamMode.Write)
        Dim data() As Byte
        Try
          data = System.Convert.FromBase64String(input)
          ' AES entschlüsseln
          cs.Write(data, 0, data.Length)
          cs.FlushFinalBlock()
          cs.Close()
          dec = System.Text.Encoding.UTF8.GetString(ms.ToArray())
          ms.Close()
          aes.Clear()
        Catch ex As Exception
          ' Eine Exception  ist auch hier angebracht, weil der Aufrufer nur prüfen kann, ob die Funktion irgendwas zurück geliefert hat!
          Throw New ArgumentException("pwd")
        End Try
        Return dec
      End Function

    End Class

    Friend Class MD5Hash

    ''' <summary>
    ''' Returns the 32-character lowercase hex MD5 of the UTF-16 little-endian bytes of Input. A
    ''' hash computed over the UTF-8 bytes of the same text differs.
    ''' </summary>
    Friend Shared Function Compute(ByVal Input As String) As String
      Using md5Hash As MD5 = MD5.Create()
        ' Convert input string to byte array and compute hash.
        Dim data As Byte() = System.Text.Encoding.Unicode.GetBytes(Input)
        data = md5Hash.ComputeHash(data)
        Dim sb As StringBuilder = New StringBuilder()
        Dim i As Int32
        For i = 0 To data.Length - 1
          sb.Append(data(i).ToString("x2"))
        Next i
        ' Return the hexadecimal string.
        Return sb.ToString()
      End Using
    End Function

    ''' <summary>
    ''' The comparison ignores case, so an uppercase stored hash also matches.
    ''' </summary>
    Friend Shared Function Verify(ByVal Input As String, ByVal Md5Hash As String) As Boolean
      ' Hash-Wert des Inputs ermitteln
      Dim hashOfInput As String = Compute(Input)

      ' Hashes mit einem OrdinalIgnoreCase StringComparer vergleichen
      Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

      If 0 = comparer.Compare(hashOfInput, Md5Hash) Then
        Return True
      Else
        Return False
      End If
    End Function

  End Class

End Class
End Class
