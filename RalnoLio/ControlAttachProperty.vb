Imports System.Windows

''' <summary>
''' Attached values that MyPanel stores on its ItemsControl and that the item template draws from:
''' the box size and centre, its lines, and the character's outline, opacity and offset.
''' </summary>
Public Class ControlAttachProperty
    ''' <summary>
    ''' Metadata carries only the default, with no layout or inheritance options, so a new value
    ''' triggers no measure or arrange, and values set on the ItemsControl do not flow down to item
    ''' containers; the template has to reach the ItemsControl itself. The default's type must match
    ''' t, which is why the calls below pass 50.0 rather than 50.
    ''' </summary>
    Private Shared Function Reg(ByVal name As String, ByVal t As Type, ByVal d As Object) As DependencyProperty
        Return DependencyProperty.RegisterAttached(name, t, GetType(ControlAttachProperty), New FrameworkPropertyMetadata(d))
    End Function

    ''' <summary>
    ''' With WSize and HSize at 50 and CenterX and CenterY at 25, the default centre is the middle
    ''' of the default box; nothing here keeps them in step, so a caller that changes the size must
    ''' set the centre too.
    ''' </summary>
    Public Shared ReadOnly WSizeProperty As DependencyProperty = Reg("WSize", GetType(Double), 50.0)
    Public Shared ReadOnly HSizeProperty As DependencyProperty = Reg("HSize", GetType(Double), 50.0)
    Public Shared ReadOnly CenterXProperty As DependencyProperty = Reg("CenterX", GetType(Double), 25.0)
    Public Shared ReadOnly CenterYProperty As DependencyProperty = Reg("CenterY", GetType(Double), 25.0)
    Public Shared ReadOnly KongxinProperty As DependencyProperty = Reg("Kongxin", GetType(Double), 0.0)
    ''' <summary>
    ''' WenziOp defaults to 1.0, fully opaque, and Kongxin to 0.0, so an element with nothing set
    ''' shows the character plainly.
    ''' </summary>
    Public Shared ReadOnly WenziOpProperty As DependencyProperty = Reg("WenziOp", GetType(Double), 1.0)
    ''' <summary>
    ''' Both line properties default to Collapsed, so the lines stay hidden and take no layout space
    ''' until set to Visible.
    ''' </summary>
    Public Shared ReadOnly MigeProperty As DependencyProperty = Reg("Mige", GetType(Visibility), Visibility.Collapsed)
    Public Shared ReadOnly TiangeProperty As DependencyProperty = Reg("Tiange", GetType(Visibility), Visibility.Collapsed)
    ''' <summary>
    ''' Thickness is a structure: each getter returns a copy, so changing a field of the returned
    ''' value leaves the stored one as it was; write it back through the setter.
    ''' </summary>
    Public Shared ReadOnly WaixianProperty As DependencyProperty = Reg("Waixian", GetType(Thickness), New Thickness(0))
    Public Shared ReadOnly NeixianProperty As DependencyProperty = Reg("Neixian", GetType(Thickness), New Thickness(0))
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = Reg("Weiyi", GetType(Thickness), New Thickness(0))

    ''' <summary>
    ''' The GetX and SetX pairs named after each registered name are what lets XAML set these as
    ''' attached properties. A getter on an object where nothing was set returns the default, such
    ''' as 50.0 for WSize; a Nothing argument throws.
    ''' </summary>
    Public Shared Function GetWSize(ByVal d As DependencyObject) As Double
        Return d.GetValue(WSizeProperty)
    End Function
    Public Shared Sub SetWSize(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(WSizeProperty, value)
    End Sub

    Public Shared Function GetHSize(ByVal d As DependencyObject) As Double
        Return d.GetValue(HSizeProperty)
    End Function
    Public Shared Sub SetHSize(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(HSizeProperty, value)
    End Sub

    Public Shared Function GetCenterX(ByVal d As DependencyObject) As Double
        Return d.GetValue(CenterXProperty)
    End Function
    Public Shared Sub SetCenterX(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(CenterXProperty, value)
    End Sub

    Public Shared Function GetCenterY(ByVal d As DependencyObject) As Double
        Return d.GetValue(CenterYProperty)
    End Function
    Public Shared Sub SetCenterY(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(CenterYProperty, value)
    End Sub

    ''' <summary>
    ''' Read from whichever object MyPanel set it on; asking a container or other element returns
    ''' 0.0, because the value is not inherited.
    ''' </summary>
    Public Shared Function GetKongxin(ByVal d As DependencyObject) As Double
        Return d.GetValue(KongxinProperty)
    End Function
    Public Shared Sub SetKongxin(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(KongxinProperty, value)
    End Sub

    Public Shared Function GetWenziOp(ByVal d As DependencyObject) As Double
        Return d.GetValue(WenziOpProperty)
    End Function
    Public Shared Sub SetWenziOp(ByVal d As DependencyObject, ByVal value As Double)
        d.SetValue(WenziOpProperty, value)
    End Sub

    Public Shared Function GetMige(ByVal d As DependencyObject) As Visibility
        Return d.GetValue(MigeProperty)
    End Function
    Public Shared Sub SetMige(ByVal d As DependencyObject, ByVal value As Visibility)
        d.SetValue(MigeProperty, value)
    End Sub

    Public Shared Function GetTiange(ByVal d As DependencyObject) As Visibility
        Return d.GetValue(TiangeProperty)
    End Function
    Public Shared Sub SetTiange(ByVal d As DependencyObject, ByVal value As Visibility)
        d.SetValue(TiangeProperty, value)
    End Sub

    ''' <summary>
    ''' Waixian, Neixian and Weiyi share the Thickness default of all zeros, so each has no effect
    ''' until set.
    ''' </summary>
    Public Shared Function GetWaixian(ByVal d As DependencyObject) As Thickness
        Return d.GetValue(WaixianProperty)
    End Function
    Public Shared Sub SetWaixian(ByVal d As DependencyObject, ByVal value As Thickness)
        d.SetValue(WaixianProperty, value)
    End Sub

    Public Shared Function GetNeixian(ByVal d As DependencyObject) As Thickness
        Return d.GetValue(NeixianProperty)
    End Function
    Public Shared Sub SetNeixian(ByVal d As DependencyObject, ByVal value As Thickness)
        d.SetValue(NeixianProperty, value)
    End Sub

    Public Shared Function GetWeiyi(ByVal d As DependencyObject) As Thickness
        Return d.GetValue(WeiyiProperty)
    End Function
    Public Shared Sub SetWeiyi(ByVal d As DependencyObject, ByVal value As Thickness)
        d.SetValue(WeiyiProperty, value)
    End Sub
End Class
