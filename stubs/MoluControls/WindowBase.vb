' Stand-in for MoluControls.WindowBase of the maker's control library, which is not part of this
' source: a window whose frame (Themes/Generic.xaml) shows one button above the content.
Imports System.Windows
Imports System.Windows.Controls

<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>

Public Class WindowBase
    Inherits Window

    ''' <summary>
    ''' Raised with "Power" when the user clicks the frame's button.
    ''' </summary>
    Public Event PowerEve(ByVal s As String)

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(WindowBase), New FrameworkPropertyMetadata(GetType(WindowBase)))
    End Sub

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        Dim b = TryCast(GetTemplateChild("PART_Power"), Button)
        If b IsNot Nothing Then AddHandler b.Click, Sub() RaiseEvent PowerEve("Power")
    End Sub
End Class
