Imports Microsoft.Win32

''' <summary>
''' Folders and the open-file dialog.
''' </summary>
Public Class Ford
    ''' <summary>
    ''' Creates the folder and any missing parents.
    ''' </summary>
    Sub BuildMoreFord(ByVal path As String)
        IO.Directory.CreateDirectory(path)
    End Sub

    ''' <summary>
    ''' Asks for a text file; "" when the dialog is cancelled.
    ''' </summary>
    Function GetAs() As String
        Dim dlg As New OpenFileDialog With {.Filter = "文本文件|*.txt|所有文件|*.*"}
        If dlg.ShowDialog() = True Then Return dlg.FileName
        Return ""
    End Function
End Class
