' Computes a file's MD5 digest as a lowercase hex string. It copies the file to a sibling path
' with "e" appended, hashes that copy and then deletes it.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Partial Module Common
    ''' <summary>
    ''' 获取文件MD5
    ''' </summary>
    ''' <param name="filePath">文件的包含路径的文件名</param>
    Public Function GetFileMd5Code(ByVal filePath As String) As String
        Dim sb As New StringBuilder
        '创建md5对象
        Using md5 As New MD5CryptoServiceProvider
            ' The hash is read from a copy, not the original file. File.Copy is called without
            ' overwrite, so it throws if a file named filePath plus "e" already exists.
            System.IO.File.Copy(filePath, filePath + Convert.ToString("e"))
            '打开一个文件流
            Using fs As New FileStream(filePath + Convert.ToString("e"), FileMode.Open)
                '将文件流转换为md5码
                Dim result() As Byte = md5.ComputeHash(fs)
                '循环拼接md5码
                For i As Integer = 0 To result.Length - 1
                    ' "x2" gives two lowercase hex digits per byte, so MD5's 16 bytes become 32
                    ' characters.
                    sb.Append(result(i).ToString("x2"))
                Next
            End Using
            System.IO.File.Delete(filePath + Convert.ToString("e"))
        End Using
        '返回md5码
        Return sb.ToString
    End Function
End Module
