Imports System.Runtime.InteropServices

Public Module TextBoxExtensions
    Private Const ECM_FIRST As UInteger = &H1500
    ''' <summary>
    ''' This is &amp;H1500 + 1 = &amp;H1501.
    ''' </summary>
    Private Const EM_SETCUEBANNER As UInteger = ECM_FIRST + 1

    ''' <summary>
    ''' The cue text is sent as a UTF-16 string.
    ''' </summary>
    Private Declare Unicode Function SendMessageW Lib "user32.dll" (
        ByVal hWnd As IntPtr,
        ByVal Msg As UInteger,
        ByVal wParam As IntPtr,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) _
        As IntPtr

    ' Sets a watermark to be displayed on the given TextBox.
    ' TextBox is under WinForms, and watermark is (light grey) text that disappears when typing is detected.
    Public Sub SetWaterMark(tb As TextBox, watermark As String)
        ' Passing 0 hides the hint while the box has focus.
        SendMessageW(tb.Handle, EM_SETCUEBANNER, 0, watermark)
    End Sub
End Module
