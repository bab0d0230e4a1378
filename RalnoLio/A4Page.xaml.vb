' Code-behind for a XAML-defined UserControl; its Loaded handler does nothing yet.
Imports System.Windows.Controls
Imports System.Windows
Partial Public Class A4Page
    Inherits UserControl
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub A4Page_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub
End Class
