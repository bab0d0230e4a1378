Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows
Imports System.ComponentModel

Public Class WPFTextBox
    Inherits TextBox
    ''' <summary>
    ''' Defaults to Normal, in which typing and pasting are not filtered.
    ''' </summary>
    Public Shared ReadOnly InputModeProperty As DependencyProperty = DependencyProperty.Register("InputMode", _
GetType(MyTextBoxMode), GetType(WPFTextBox), New PropertyMetadata(MyTextBoxMode.Normal))

    <Bindable(True), _
     Category("Data"), _
     DefaultValue("Normal"), _
     Description("Work mode")>
    Public Property InputMode As MyTextBoxMode
        Get
            Return GetValue(InputModeProperty)
        End Get
        Set(value As MyTextBoxMode)
            SetValue(InputModeProperty, value)
        End Set
    End Property

    Public Sub New()
        DataObject.AddPastingHandler(Me, New DataObjectPastingEventHandler(AddressOf TextBoxPastingEventHandler))
    End Sub

    ''' <summary>
    ''' Each typed chunk is checked alone, not the text it would produce.
    ''' </summary>
    Private Sub WPFTextBox_PreviewTextInput(ByVal sender As Object, ByVal e As TextCompositionEventArgs) Handles Me.PreviewTextInput
        Dim current_sender As WPFTextBox = TryCast(sender, WPFTextBox)
        Dim Result As Integer
        Dim Result_Double As Double

        Select Case current_sender.InputMode
            Case MyTextBoxMode.OnlyDigits
                ' A lone "-" or "." does not parse, so signs and separators are rejected in this
                ' mode.
                If Not Integer.TryParse(e.Text, Result) Then
                    e.Handled = True
                End If

            Case MyTextBoxMode.DigitsWithDecimal
                ' A "." passes only when the text has none yet; anything else must parse as a
                ' number by itself.
                If Not (e.Text = "." And current_sender.Text.IndexOf(".") = -1) AndAlso Not Double.TryParse(e.Text, Result_Double) Then
                    e.Handled = True
                End If


        End Select
    End Sub

    Private Sub TextBoxPastingEventHandler(ByVal sender As Object, ByVal e As DataObjectPastingEventArgs)
        Dim Result As Integer
        Dim Result_Double As Double
        Dim number As String

        Dim current_sender As WPFTextBox = TryCast(sender, WPFTextBox)


        If current_sender.InputMode = MyTextBoxMode.Normal Then
            Return
        End If

        ' Nothing when the clipboard holds no text, which fails both parses and cancels the paste.
        number = TryCast(e.DataObject.GetData(GetType(String)), String)

        Select Case current_sender.InputMode

            Case MyTextBoxMode.OnlyDigits
                If Integer.TryParse(number, Result) Then
                    Return
                End If

            Case MyTextBoxMode.DigitsWithDecimal
                If Double.TryParse(number, Result_Double) Then
                    Return
                End If
        End Select

        ' Reached when the pasted text does not parse for the current mode.
        e.CancelCommand()
        e.Handled = True
    End Sub

End Class
