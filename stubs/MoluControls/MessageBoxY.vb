' Stand-in for MoluControls.MessageBoxY of the maker's control library, which is not part of this
' source: a Yes/No message box.
Imports System.Windows

Public Class MessageBoxY
    ''' <summary>
    ''' Shows text with the choice to agree (Yes) or not; True when the user agrees.
    ''' </summary>
    Public Shared Function OneRun(ByVal text As String, ByVal owner As Window) As Boolean
        Dim r As MessageBoxResult
        If owner Is Nothing Then
            r = MessageBox.Show(text, "声明", MessageBoxButton.YesNo)
        Else
            r = MessageBox.Show(owner, text, "声明", MessageBoxButton.YesNo)
        End If
        Return r = MessageBoxResult.Yes
    End Function
End Class
