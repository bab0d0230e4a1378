' Saves the font list FontLib to Fonts.json in the application's base directory through MyJson,
' and reads it back. Js_Obj replaces FontLib with a deserialized list.
Imports MoluControls
Imports Newtonsoft.Json
Imports CyvoTo
Imports RalnoLio
Imports System.IO
Imports System.Windows

Public Class Setting
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim path = AppDomain.CurrentDomain.BaseDirectory & "\Fonts.json"
        ' GetFonts runs before the MyJson is built, so Obj takes whatever list FontLib refers to
        ' after that call.
        GetFonts()
        Dim j = New MyJson With {
           .Obj = FontLib,
            .Path = path
                }
        ' SaveJson signals failure by returning the string "Fail", and the message shows the full
        ' path that was tried.
        If j.SaveJson() = "Fail" Then MsgBox("保存失败：" & path)
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)
        Dim path = AppDomain.CurrentDomain.BaseDirectory + "\Fonts.json"
        Dim j = New MyJson With {
           .Obj = FontLib,
            .Path = path
                }
        j.ReadJson()

        For i As Integer = 0 To FontLibTmp.Count - 1 Step 1
            Trace.WriteLine(FontLibTmp(i).Name)
        Next

        MsgBox(FontLibTmp.Count)
    End Sub

    Private Sub Js_Obj(ByVal o As Object)
        ' Clear empties the old list before the reassignment, so any other holder of that list
        ' also sees it empty. CType throws if o is not a List(Of Ziti).
        FontLib.Clear()
        FontLib = CType(o, List(Of Ziti))

        MsgBox(FontLib.Count)
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub
End Class
