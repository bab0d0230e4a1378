' Holds DoEStr, a module-wide value typed Object because it lacks an As clause.
Imports System.Windows

Module PubStr
    Public DoEStr = ""
End Module
