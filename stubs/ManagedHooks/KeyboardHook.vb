' Stand-in for the Kennedy.ManagedHooks global keyboard hook: polls the X server's keymap
' (libX11, on $DISPLAY) and raises KeyDown / KeyUp for Ctrl, Shift and the letters a-z.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Kennedy.ManagedHooks
    Public Enum KeyboardEvents
        KeyDown
        KeyUp
    End Enum

    Public Class KeyboardHook
        Public Event KeyboardEvent(ByVal kEvent As KeyboardEvents, ByVal key As Keys)

        <DllImport("libX11")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
        End Function
        <DllImport("libX11")> Private Shared Function XQueryKeymap(ByVal display As IntPtr, ByVal keys As Byte()) As Integer
        End Function
        <DllImport("libX11")> Private Shared Function XKeysymToKeycode(ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
        End Function

        Private Display As IntPtr = IntPtr.Zero
        Private WithEvents Poll As Timer
        Private Watched As New Dictionary(Of Byte, Keys)
        Private Down As New HashSet(Of Byte)

        Public ReadOnly Property IsHooked() As Boolean
            Get
                Return Display <> IntPtr.Zero
            End Get
        End Property

        Public Sub InstallHook()
            If IsHooked Then Exit Sub
            Try
                Display = XOpenDisplay(IntPtr.Zero)
            Catch ex As Exception
                Exit Sub
            End Try
            If Not IsHooked Then Exit Sub
            Watch(&HFFE3, Keys.Control)
            Watch(&HFFE4, Keys.Control)
            Watch(&HFFE1, Keys.Shift)
            Watch(&HFFE2, Keys.Shift)
            For i As Integer = 0 To 25
                Watch(&H61 + i, Keys.A + i)
            Next
            Poll = New Timer With {.Interval = 30}
            Poll.Start()
        End Sub

        Private Sub Watch(ByVal keysym As Integer, ByVal key As Keys)
            Dim code As Byte = XKeysymToKeycode(Display, New IntPtr(keysym))
            If code <> 0 Then Watched(code) = key
        End Sub

        Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
            Dim map(31) As Byte
            XQueryKeymap(Display, map)
            For Each code As Byte In Watched.Keys
                Dim pressed As Boolean = (map(code >> 3) And (1 << (code And 7))) <> 0
                If pressed = Down.Contains(code) Then Continue For
                If pressed Then Down.Add(code) Else Down.Remove(code)
                RaiseEvent KeyboardEvent(If(pressed, KeyboardEvents.KeyDown, KeyboardEvents.KeyUp), Watched(code))
            Next
        End Sub
    End Class
End Namespace
