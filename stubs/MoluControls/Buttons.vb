' Stand-in for the FButton and MButton of the maker's MoluControls library, which is not part of
' this source: plain buttons.
Imports System.Windows.Controls

Public Class FButton
    Inherits Button
End Class

Public Class MButton
    Inherits Button
End Class
