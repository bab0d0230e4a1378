Imports System.Windows
Imports System.Windows.Controls
Imports System.Printing
Imports System.Xml.Serialization
Imports System.Windows.Media.Animation
''' <summary>
''' An empty class that adds no members beyond those of Object.
''' </summary>
Public Class Paper

End Class
