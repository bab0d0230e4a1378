''' <summary>
''' Hands on a stream that arrives; nothing in this source raises it.
''' </summary>
Public Class Chat
    Public Event ReStream(ByVal s As IO.MemoryStream)
End Class
