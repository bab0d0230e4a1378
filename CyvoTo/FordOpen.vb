''' <summary>
''' Shows a folder in the system's file manager.
''' </summary>
Public Class FordOpen
    Sub SelectFile(ByVal path As String)
        Process.Start("explorer.exe", """" & path & """")
    End Sub
End Class
