Imports System
Imports Microsoft.Win32

''' <summary>
''' Manages named values under the current user's Run key, which Windows reads to start programs at
''' sign-in.
''' </summary>
Public Class Automatic

    Public Function IsExistKey(ByVal keyName As String) As Boolean
        Dim RegCe As RegistryKey
        Dim ValueName As String()
        Dim MR As Boolean = False
        RegCe = Registry.CurrentUser
        Dim RegDs As RegistryKey
        RegDs = RegCe.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        If RegDs Is Nothing Then
            ' A lookup can therefore create the Run key when it does not exist yet.
            RegDs = RegCe.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        End If
        ValueName = RegDs.GetValueNames()
        RegDs.Close()
        For Each edp As String In ValueName
            ' Names match ignoring case, so "App" finds "APP".
            If edp.ToUpper() = keyName.ToUpper() Then
                MR = True
                Return MR
            End If
        Next
        Return MR
    End Function

    ' 写入程序名到注册表中
    Public Function WriteKey(ByVal keyName As String, ByVal keyValue As String) As Boolean
        Dim r As Boolean
        Dim RegCe = Registry.CurrentUser
        Dim RegDs = RegCe.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        ' Any failure, including a missing Run key, is caught and reported as False.
        Try
            RegDs.SetValue(keyName, keyValue)
            RegDs.Close()
            r = True
        Catch
            r = False
        End Try
        Return r
    End Function

    ' 删除注册表中指定的程序名
    Public Sub DeleteKey(ByVal keyName As String)
        Dim RegDs = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        Try
            ' Every value whose name matches ignoring case is removed; errors such as a missing
            ' Run key are swallowed.
            Dim ST As String() = RegDs.GetValueNames()
            For Each S As String In ST
                If S.ToUpper() = keyName.ToUpper() Then
                    RegDs.DeleteValue(S, False)
                End If
            Next
            RegDs.Close()
        Catch
        End Try
    End Sub
End Class
