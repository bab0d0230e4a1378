' Exposes the metadata of the assembly holding this code through a friend property of the
' application.
Partial Public Class Application
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            ' Each read builds a new AssemblyInfo, so callers reading it repeatedly get separate
            ' objects.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly)
        End Get
    End Property
End Class
