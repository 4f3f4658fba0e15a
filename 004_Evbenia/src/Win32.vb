Imports System.Runtime.InteropServices

''' <summary>
''' The user32 window calls the labels use. They call user32 only on Windows; elsewhere (Mono on
''' Linux or macOS, where user32 is missing) they return Zero / False and leave the RECT empty.
''' </summary>
Public Class Win32

    ''' <summary>
    ''' Sequential layout keeps the four fields in declared order, so they line up with the native
    ''' RECT that GetWindowRect writes through the ByRef argument.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer

        Public ReadOnly Property Location() As Point
            Get
                Return New Point(Left, Top)
            End Get
        End Property

        ''' <summary>
        ''' Width and Height are simple differences: Left 100 and Right 400 give 300, and a RECT the
        ''' fallback never filled gives 0.
        ''' </summary>
        Public ReadOnly Property Width() As Integer
            Get
                Return Right - Left
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return Bottom - Top
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' The private declarations are the real entry points, and the public wrappers below check the
    ''' platform before calling them.
    ''' </summary>
    Private Declare Function NativeGetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As IntPtr
    Private Declare Function NativeGetWindowRect Lib "user32" Alias "GetWindowRect" (ByVal hWnd As IntPtr, ByRef r As RECT) As Boolean
    ''' <summary>
    ''' Auto lets the runtime pick the ANSI or Unicode entry point for the two strings.
    ''' </summary>
    Private Declare Auto Function NativeFindWindowEx Lib "user32" Alias "FindWindowEx" (ByVal parent As IntPtr, ByVal childAfter As IntPtr, ByVal className As String, ByVal windowTitle As String) As IntPtr

    ''' <summary>True where user32 is there to call.</summary>
    Private Shared ReadOnly Property OnWindows() As Boolean
        Get
            ' Only Win32NT counts, so Unix, MacOSX and older Win32 platform IDs all take the
            ' fallback.
            Return Environment.OSVersion.Platform = PlatformID.Win32NT
        End Get
    End Property

    Public Shared Function GetForegroundWindow() As IntPtr
        If Not OnWindows Then Return IntPtr.Zero
        Return NativeGetForegroundWindow()
    End Function

    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef r As RECT) As Boolean
        ' On the fallback, r is not written and keeps whatever the caller passed.
        If Not OnWindows Then Return False
        Return NativeGetWindowRect(hWnd, r)
    End Function

    Public Shared Function FindWindowEx(ByVal parent As IntPtr, ByVal childAfter As IntPtr, ByVal className As String, ByVal windowTitle As String) As IntPtr
        If Not OnWindows Then Return IntPtr.Zero
        Return NativeFindWindowEx(parent, childAfter, className, windowTitle)
    End Function

End Class
