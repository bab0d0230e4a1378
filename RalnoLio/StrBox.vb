' Defines a control with no visual logic of its own: what it draws comes from a template in a
' default style keyed to the StrBox type. It holds seven dependency properties with defaults, and
' a template or bindings can read them. Each CLR property only forwards to GetValue or SetValue,
' so bindings, styles and animations reach the same stored value.
Imports System.Windows.Controls.Control
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Controls

Public Class StrBox
    Inherits Control
    ''' <summary>
    ''' A shared constructor runs once, before the first StrBox is created or any of its shared
    ''' members is used.
    ''' </summary>
    Shared Sub New()
        'This OverrideMetadata call tells the system that this element wants to provide a style that is different than its base class.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(StrBox), New FrameworkPropertyMetadata(GetType(StrBox)))
    End Sub

    ''' <summary>
    ''' The default has to be the Double literal 1.0; an Integer default would not match the
    ''' registered type, and registration would throw.
    ''' </summary>
    Public Shared ReadOnly DigeProperty As DependencyProperty =
             DependencyProperty.Register("Dige", GetType(Double), GetType(StrBox), New FrameworkPropertyMetadata(1.0))

    Public Property Dige As Double
        Get
            ' Returns the effective value: the metadata default until a local value, style setter
            ' or binding provides one.
            Return GetValue(DigeProperty)
        End Get
        Set(value As Double)
            SetValue(DigeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden still reserves layout space, unlike Collapsed, so toggling this property does not
    ''' move neighbouring elements.
    ''' </summary>
    Public Shared ReadOnly MigeProperty As DependencyProperty =
             DependencyProperty.Register("Mige", GetType(Visibility), GetType(StrBox), New FrameworkPropertyMetadata(Visibility.Hidden))

    Public Property Mige As Visibility
        Get
            Return GetValue(MigeProperty)
        End Get
        Set(value As Visibility)
            SetValue(MigeProperty, value)
        End Set
    End Property

    Public Shared ReadOnly TiangeProperty As DependencyProperty =
             DependencyProperty.Register("Tiange", GetType(Visibility), GetType(StrBox), New FrameworkPropertyMetadata(Visibility.Hidden))

    Public Property Tiange As Visibility
        Get
            Return GetValue(TiangeProperty)
        End Get
        Set(value As Visibility)
            SetValue(TiangeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The default leaves all four sides at zero.
    ''' </summary>
    Public Shared ReadOnly WeiyiProperty As DependencyProperty =
             DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(StrBox), New FrameworkPropertyMetadata(New Thickness(0, 0, 0, 0)))

    Public Property Weiyi As Thickness
        Get
            ' If no value object comes back, the getter returns a Thickness with every side at
            ' zero, the same as the registered default.
            Dim d = GetValue(WeiyiProperty)
            If d Is Nothing Then
                Return New Thickness()
            End If
            Return d
        End Get
        Set(value As Thickness)
            SetValue(WeiyiProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Starts at 0.5 and stays at that value until it is set or bound.
    ''' </summary>
    Public Shared ReadOnly KongxinProperty As DependencyProperty =
             DependencyProperty.Register("Kongxin", GetType(Double), GetType(StrBox), New FrameworkPropertyMetadata(0.5))

    Public Property Kongxin As Double
        Get
            Return GetValue(KongxinProperty)
        End Get
        Set(value As Double)
            SetValue(KongxinProperty, value)
        End Set
    End Property

    Public Shared ReadOnly WenziOpProperty As DependencyProperty =
         DependencyProperty.Register("WenziOp", GetType(Double), GetType(StrBox), New FrameworkPropertyMetadata(1.0))

    Public Property WenziOp As Double
        Get
            Return GetValue(WenziOpProperty)
        End Get
        Set(value As Double)
            SetValue(WenziOpProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Until Input is assigned, it reads "Q".
    ''' </summary>
    Public Shared ReadOnly InputProperty As DependencyProperty =
        DependencyProperty.Register("Input", GetType(String), GetType(StrBox), New FrameworkPropertyMetadata("Q"))

    Public Property Input As String
        Get
            Return GetValue(InputProperty)
        End Get
        Set(value As String)
            SetValue(InputProperty, value)
        End Set
    End Property

End Class
