''' <summary>
''' Waits for typing to pause: Run, on its own thread, raises ReSleep(True) once the quiet spell has
''' passed since ConSleep was last set, so a burst of changes gives one event.
''' </summary>
Public Class Sleep
    Public Event ReSleep(ByVal b As Boolean)
    Private ReadOnly Quiet As TimeSpan = TimeSpan.FromMilliseconds(500)
    Private ReadOnly Lock As New Object
    Private _ConSleep As Boolean = False
    Private LastSet As DateTime

    Public Property ConSleep As Boolean
        Get
            Return _ConSleep
        End Get
        Set(value As Boolean)
            SyncLock Lock
                _ConSleep = value
                LastSet = DateTime.Now
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Never returns.
    ''' </summary>
    Sub Run()
        While True
            Dim fire As Boolean = False
            SyncLock Lock
                If _ConSleep AndAlso DateTime.Now - LastSet >= Quiet Then
                    _ConSleep = False
                    fire = True
                End If
            End SyncLock
            If fire Then RaiseEvent ReSleep(True)
            Threading.Thread.Sleep(50)
        End While
    End Sub
End Class
