Imports System.Reflection

Namespace AppSharedCS

    ''' <summary>
    ''' The window-message calls the program makes, without Win32: the message is handed to the
    ''' WndProc of the control that owns the handle, queued on its thread (Post) or run at once (Send).
    ''' </summary>
    Public Class WinAPI

        Public Const WM_SETREDRAW As Integer = &HB
        Public Const WM_CLOSE As Integer = &H10

        ''' <summary>
        ''' WndProc is protected on Control, so it is looked up once by reflection and called
        ''' through this field.
        ''' </summary>
        Private Shared ReadOnly mWndProc As MethodInfo =
            GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

        Private Shared Function Consegna(ByVal ctl As Control, ByVal msg As Message) As IntPtr
            Dim args() As Object = {msg}
            ' Message is a structure passed by reference, and reflection writes the changed value
            ' back into args(0). That is why the result is read from the array.
            mWndProc.Invoke(ctl, args)
            Return CType(args(0), Message).Result
        End Function

        Public Shared Function PostMessageA(ByVal hWnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
            Dim ctl As Control = Control.FromHandle(hWnd)
            If ctl Is Nothing OrElse ctl.IsDisposed Then Return False
            Dim m As Message = Message.Create(hWnd, CInt(wMsg), wParam, lParam)
            ' True means only that the message was queued. The disposed check runs again at
            ' delivery, because the control may be gone by then.
            ctl.BeginInvoke(New Action(Sub() If Not ctl.IsDisposed Then Consegna(ctl, m)))
            Return True
        End Function

        Public Shared Function SendMessageA(ByVal hWnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            Dim ctl As Control = Control.FromHandle(hWnd)
            If ctl Is Nothing OrElse ctl.IsDisposed Then Return IntPtr.Zero
            Dim m As Message = Message.Create(hWnd, CInt(wMsg), wParam, lParam)
            ' From another thread, Invoke runs the delivery on the control's thread and waits for
            ' its result. An unknown or disposed handle returns IntPtr.Zero without sending
            ' anything.
            If ctl.InvokeRequired Then Return CType(ctl.Invoke(New Func(Of IntPtr)(Function() Consegna(ctl, m))), IntPtr)
            Return Consegna(ctl, m)
        End Function

        Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
            ' Only handles of forms are acted on; any other control gives False.
            Dim frm As Form = TryCast(Control.FromHandle(hWnd), Form)
            If frm Is Nothing Then Return False
            frm.Activate()
            Return True
        End Function

    End Class

End Namespace
