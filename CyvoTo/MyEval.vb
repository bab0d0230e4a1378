' Compiles a hard-coded VB class into an in-memory library through VBCodeProvider, finds the
' compiled MainClass by name and calls its shared Eval function by reflection, then shows the
' returned value in a message box.
Imports System
Imports Microsoft.VisualBasic
Public Class MyEval
    Sub Run()

        '利用 CodeDom 執行腳本來進行運算，
        'CodeDom 可以視為「程式語言的 API」，
        '更能動態執行生成的原始碼。

        Dim p As Microsoft.VisualBasic.VBCodeProvider = New Microsoft.VisualBasic.VBCodeProvider()

        '透過 VBCodeProvider 來編譯 VB.Net 語法可以取得 Compiler。
        Dim cParams As System.CodeDom.Compiler.CompilerParameters = New System.CodeDom.Compiler.CompilerParameters()
        Dim obj As Object = Nothing
        Dim code As String = "Public Class MainClass " & vbCrLf & _
                "   Public Shared Function Eval() As Integer" & vbCrLf & _
                "      Return 3 + 4" & vbCrLf & _
                "   End Function" & vbCrLf & _
                "End Class"
        ' /t:library builds a DLL, so the source needs no Main entry point, and GenerateInMemory
        ' makes the result available through CompiledAssembly in this process.
        cParams.CompilerOptions = "/t:library"
        cParams.GenerateInMemory = True
        Dim result As System.CodeDom.Compiler.CompilerResults = p.CompileAssemblyFromSource(cParams, code)
        If result.Errors.Count <> 0 Then
            MsgBox("Error")
        End If

        '取得 Compile 透過 CompiledAssembly 可以取得編譯的組件，在透過組件取得類別
        Dim MainClass As System.Type = result.CompiledAssembly.GetType("MainClass")

        '透過反射取叫用 Eval() 函式
        'InvokeMethod 是呼叫方法的反射呼叫標記，Binder、target、args 為 Nothing。
        obj = MainClass.InvokeMember("Eval", System.Reflection.BindingFlags.InvokeMethod, _
                                     Nothing, Nothing, Nothing)

        ' Eval returns 3 + 4, so obj holds a boxed 7 and the box reads "method 2: 7".
        MsgBox("method 2: " & obj)

    End Sub
End Class
