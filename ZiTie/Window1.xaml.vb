Imports RalnoLio
Imports System.Windows.Controls

''' <summary>
''' Declares no fields, so the window keeps no state of its own.
''' </summary>
Public Class Window1

    Private Sub WPFTextBox_TextChanged(sender As Object, e As TextChangedEventArgs)


    End Sub

End Class
