' Turns four direction button clicks into one ReOr event, so a single handler receives "Top",
' "Bot", "Left" or "Right".
Imports System.Windows

Public Class MoveControl
    Public Event ReOr(o As String)
    ''' <summary>
    ''' Handlers must compare against these exact strings; the bottom case is "Bot", not "Bottom".
    ''' </summary>
    Private Sub ToTop_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReOr("Top")
    End Sub

    Private Sub ToBot_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReOr("Bot")
    End Sub

    Private Sub ToLeft_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReOr("Left")
    End Sub

    Private Sub ToRight_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReOr("Right")
    End Sub
End Class
