' A WPF user control whose display is driven by seven dependency properties, each registered once
' per type with a default. Each CLR property only forwards to GetValue or SetValue, so XAML,
' styles, bindings and code all read and write the same property store. The constructor calls
' InitializeComponent to build the children declared in the control's markup.
Imports CyvoTo
Imports System
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class CharBox
    Inherits UserControl
#Region "依赖属性"
    ''' <summary>
    ''' Every CharBox shares this registration, and an instance reports the metadata default until a
    ''' local value, style or binding supplies one.
    ''' </summary>
    Public Shared ReadOnly DigeProperty As DependencyProperty = DependencyProperty.Register("Dige", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly MigeProperty As DependencyProperty = DependencyProperty.Register("Mige", GetType(Visibility), GetType(CharBox), New FrameworkPropertyMetadata(Visibility.Hidden))
    Public Shared ReadOnly TiangeProperty As DependencyProperty = DependencyProperty.Register("Tiange", GetType(Visibility), GetType(CharBox), New FrameworkPropertyMetadata(Visibility.Hidden))
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(CharBox), New FrameworkPropertyMetadata(New Thickness(0.0, 0.0, 0.0, 0.0)))
    Public Shared ReadOnly KongxinProperty As DependencyProperty = DependencyProperty.Register("Kongxin", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(0.5))
    Public Shared ReadOnly WenziOpProperty As DependencyProperty = DependencyProperty.Register("WenziOp", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly InputProperty As DependencyProperty = DependencyProperty.Register("InPut", GetType(String), GetType(CharBox), New FrameworkPropertyMetadata(" "))

#End Region

#Region "定义属性"
    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    Public Property Dige As Double
        Get
            ' GetValue returns Object, and Visual Basic's implicit conversion turns it into
            ' Double; this works because the property only accepts Double values.
            Return GetValue(DigeProperty)
        End Get
        Set(ByVal value As Double)
            ' WPF sets dependency properties from XAML and bindings without calling this setter,
            ' so checks or side effects added here would be skipped; put them in the property
            ' metadata callbacks instead.
            SetValue(DigeProperty, value)
        End Set
    End Property
    Public Property Mige As Visibility
        Get
            Return GetValue(MigeProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(MigeProperty, value)
        End Set
    End Property
    Public Property Tiange As Visibility
        Get
            Return GetValue(TiangeProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(TiangeProperty, value)
        End Set
    End Property
    Public Property Weiyi As Thickness
        Get
            Return GetValue(WeiyiProperty)
        End Get
        Set(ByVal value As Thickness)
            SetValue(WeiyiProperty, value)
        End Set
    End Property
    Public Property Kongxin As Double
        Get
            Return GetValue(KongxinProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(KongxinProperty, value)
        End Set
    End Property
    Public Property WenziOp As Double
        Get
            Return GetValue(WenziOpProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(WenziOpProperty, value)
        End Set
    End Property
    Public Property Input As String
        Get
            ' The stored Object is converted back to String, and it reads as a single space until
            ' something is assigned.
            Return GetValue(InputProperty)
        End Get
        Set(ByVal value As String)
            SetValue(InputProperty, value)
        End Set
    End Property
#End Region


End Class
