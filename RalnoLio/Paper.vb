Imports System.Windows
Imports System.Windows.Controls
Imports System.Printing
Imports System.Xml.Serialization
Imports System.Windows.Media.Animation
''' <summary>
''' A paper size offered to the user, known by its Name such as "A4" or "A3".
''' </summary>
Public Class Paper
    Public Property Name As String
End Class
