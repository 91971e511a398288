' Runs a delegate on the thread that owns a control, calling it directly when already on that
' thread.
Imports System.Windows.Forms

Module ControlExtensions

    Public Sub UIThread(ByVal control As Control, ByVal code As Action)
        If control.InvokeRequired Then
            ' Queues without waiting, while UIThreadInvoke blocks until the delegate finishes.
            control.BeginInvoke(code)
        Else
            code.Invoke()
        End If
    End Sub

    Public Sub UIThreadInvoke(ByVal control As Control, ByVal code As Action)
        If control.InvokeRequired Then
            control.Invoke(code)
        Else
            code.Invoke()
        End If
    End Sub

End Module
