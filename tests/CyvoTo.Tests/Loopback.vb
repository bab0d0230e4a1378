Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' An HTTP listener on 127.0.0.1 that answers every request with Reply and keeps the last request.
''' </summary>
Public Class Loopback
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system choose a free port, which Url reads back from LocalEndpoint.
    ''' </summary>
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' Latin-1 maps each byte to one character, so character offsets in the header text equal byte
    ''' offsets in buf.
    ''' </summary>
    Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding("ISO-8859-1")
    Public Property Reply As String
    Public Property Request As String = ""

    Sub New(ByVal reply As String)
        Me.Reply = reply
        Listener.Start()
        ' A background thread does not keep the test process alive after the tests end.
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & CType(Listener.LocalEndpoint, IPEndPoint).Port & "/"
        End Get
    End Property

    Private Sub Serve()
        Try
            While True
                ' Each connection carries exactly one request and one reply, and the reply says
                ' Connection: close.
                Using c = Listener.AcceptTcpClient(), s = c.GetStream()
                    ' Once all 65536 bytes are filled, the next Read asks for zero bytes and
                    ' returns 0, so the loop ends there and a longer request is cut off.
                    Dim buf(65535) As Byte, got As Integer = 0
                    Do
                        Dim n = s.Read(buf, got, buf.Length - got)
                        If n = 0 Then Exit Do
                        got += n
                        Dim head = Latin1.GetString(buf, 0, got)
                        Dim e = head.IndexOf(vbCrLf & vbCrLf)
                        If e >= 0 Then
                            Dim m = Regex.Match(head, "Content-Length:\s*(\d+)", RegexOptions.IgnoreCase)
                            ' The loop stops once the headers end and either there is no
                            ' Content-Length or the body is complete. For example, with the blank
                            ' line at e = 100 and Content-Length 30, it stops once got reaches
                            ' 134.
                            If Not m.Success OrElse got - e - 4 >= CInt(m.Groups(1).Value) Then Exit Do
                        End If
                    Loop
                    Request = Encoding.UTF8.GetString(buf, 0, got)
                    Dim body = Encoding.UTF8.GetBytes(Reply)
                    ' Content-Length counts UTF-8 bytes, not characters: "新版本" is 3 characters but
                    ' 9 bytes.
                    Dim answer = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf &
                                                         "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    s.Write(answer, 0, answer.Length)
                    s.Write(body, 0, body.Length)
                End Using
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
    End Sub
End Class
