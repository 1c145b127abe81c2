Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Calls into Windows (user32). Where user32 is absent (Mono on Linux) a call does nothing.
''' </summary>
Friend Class NativeMethods
    <DllImport("user32.dll")> _
    Private Shared Sub keybd_event(ByVal bytVk As Byte, ByVal bytScan As Byte, ByVal intFlags As Integer, ByVal intExtraInfo As Integer)
    End Sub

    ''' <summary>
    ''' Turns Caps Lock on (True) or off (False) by pressing and releasing the key when its state
    ''' differs.
    ''' </summary>
    Public Sub SetCapsLockKey(ByVal blnOn As Boolean)
        On Error Resume Next
        If Control.IsKeyLocked(Keys.CapsLock) <> blnOn Then
            keybd_event(Keys.CapsLock, &H45, 1, 0)     'KEYEVENTF_EXTENDEDKEY: key down
            keybd_event(Keys.CapsLock, &H45, 3, 0)     'and KEYEVENTF_KEYUP: key up
        End If
    End Sub
End Class
