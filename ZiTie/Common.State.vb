' Shared global state: a list of Paper values and the IsEveing flag, which starts False.
Partial Module Common
    Public PaperList As New List(Of Paper)
    Public IsEveing As Boolean = False

End Module
