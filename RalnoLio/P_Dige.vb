' Settings record with an Id, a Name, two Thickness values and two Visibility values that start as
' Visible; each property only stores and returns its field. Wai and Nei start as the default
' Thickness, which is zero on every side, while GridBorder's thicknesses start at 1.
Imports System.Security.Permissions
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects
Imports System.Windows.Media.TextFormatting
Imports System.Windows.Shell
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization


Public Class P_Dige
    Private _Id As Integer = 0
    ''' <summary>
    ''' Name defaults to "田字格" rather than Nothing, so a new instance already has displayable text.
    ''' </summary>
    Private _Name As String = "田字格"
    Private _Wai As Thickness
    Private _Nei As Thickness
    Private _Tian As System.Windows.Visibility = Visibility.Visible
    Private _Mi As System.Windows.Visibility = Visibility.Visible


    ''' <summary>
    ''' Id starts at 0, and nothing here keeps Ids unique or positive.
    ''' </summary>
    Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Property Wai As Thickness
        Get
            Return _Wai
        End Get
        Set(value As Thickness)
            _Wai = value
        End Set
    End Property

    Property Nei As Thickness
        Get
            Return _Nei
        End Get
        Set(value As Thickness)
            _Nei = value
        End Set
    End Property

    Property Tian As Visibility
        Get
            Return _Tian
        End Get
        Set(value As Visibility)
            _Tian = value
        End Set
    End Property

    Property Mi As Visibility
        Get
            Return _Mi
        End Get
        Set(value As Visibility)
            _Mi = value
        End Set
    End Property

End Class
