Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Writes a text to a file encrypted with DES under TheKay, as Base64 text, and reads it back.
''' </summary>
Public Class MyDes
    Private _Text As String = ""
    Private _Path As String = ""
    Private _TheKay As String = "CyvoToKy"

    Sub New()
    End Sub

    Sub New(ByVal text As String, ByVal path As String)
        _Text = text
        _Path = path
    End Sub

    ''' <summary>
    ''' Any text serves as a key: its MD5 gives the 8-byte DES key and the 8-byte IV.
    ''' </summary>
    Public Property TheKay As String
        Get
            Return _TheKay
        End Get
        Set(value As String)
            _TheKay = value
        End Set
    End Property

    Private Function GetDes() As DESCryptoServiceProvider
        Dim h As Byte()
        Using md5 As New MD5CryptoServiceProvider
            h = md5.ComputeHash(Encoding.UTF8.GetBytes(_TheKay))
        End Using
        Dim des As New DESCryptoServiceProvider
        des.Key = h.Take(8).ToArray()
        des.IV = h.Skip(8).ToArray()
        Return des
    End Function

    Sub WriteStr()
        Using des = GetDes(), enc = des.CreateEncryptor()
            Dim b As Byte() = Encoding.UTF8.GetBytes(_Text)
            File.WriteAllText(_Path, Convert.ToBase64String(enc.TransformFinalBlock(b, 0, b.Length)))
        End Using
    End Sub

    ''' <summary>
    ''' Throws when the file is missing, or when the key is wrong (bad padding or bytes that are no
    ''' UTF-8).
    ''' </summary>
    Function ReadStrFn() As String
        Dim b As Byte() = Convert.FromBase64String(File.ReadAllText(_Path))
        Using des = GetDes(), dec = des.CreateDecryptor()
            Return New UTF8Encoding(False, True).GetString(dec.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    ''' <summary>
    ''' The strings the program hides are not decoded in this source: this always returns "".
    ''' </summary>
    Function decrypt(ByVal s As String) As String
        Return ""
    End Function
End Class
