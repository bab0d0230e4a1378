' Lets the dispatcher run pending work: DoEvents pushes a nested frame, and ExitFrames, queued at
' Background priority, ends that frame and raises ReEv(True).
Imports System.Runtime.Remoting.Channels
Imports System.Windows.Threading

Public Class DoEvents
    Public Sub DoEvents()

        Dim frame As New DispatcherFrame()
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(AddressOf ExitFrames), frame)
        Dispatcher.PushFrame(frame)

    End Sub

    Public Function ExitFrames(f As Object) As Object
        DirectCast(f, DispatcherFrame).[Continue] = False
        RaiseEvent ReEv(True)


        Return Nothing
    End Function

    Public Event ReEv(b As Boolean)

End Class
