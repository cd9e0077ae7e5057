Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Hooks the Windows message boxes shown on the current thread and sets the text of their buttons in English.
''' </summary>
Public Class CSysMsgBoxHookEn
    Inherits ISusMsgBoxHook
    ''' <summary> The window hook type for a computer-based training (CBT) hook. </summary>
    Private Const WH_CBT As Long = 5
    ''' <summary> The the value that windows sends to hook callback proccessors when a window is about to be activated. </summary>
    Private Const HCBT_ACTIVATE As Long = 5
    ''' <summary> The identifyer codes for buttons in Windows built-in dialogs. </summary>
    Private Const ID_BUT_OK As Integer = 1
    ''' <summary>
    ''' These match the Win32 IDOK to IDNO control IDs. SetDlgItemText finds each message box
    ''' button by its ID.
    ''' </summary>
    Private Const ID_BUT_CANCEL As Integer = 2
    Private Const ID_BUT_ABORT As Integer = 3
    Private Const ID_BUT_RETRY As Integer = 4
    Private Const ID_BUT_IGNORE As Integer = 5
    Private Const ID_BUT_YES As Integer = 6
    Private Const ID_BUT_NO As Integer = 7
    ''' <summary> The button text to show for english language when displaying dialogs </summary>
    Private Const BUT_OK As String = "Ok"
    ''' <summary>
    ''' Each text goes to the button whose ID constant has the same suffix, for example
    ''' BUT_RETRY to ID_BUT_RETRY.
    ''' </summary>
    Private Const BUT_CANCLE As String = "Cancel"
    Private Const BUT_ABORT As String = "Abort"
    Private Const BUT_RETRY As String = "Retry"
    Private Const BUT_IGNORE As String = "Ignore"
    Private Const BUT_YES As String = "Yes"
    Private Const BUT_NO As String = "No"

    ''' <summary>The Delagete function that can be used to declare hook call back proccessors. </summary>
    Private Delegate Function HookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary> The Win32 call for seting a Windows hook. </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal lpfn As HookProc, ByVal hInstance As IntPtr, ByVal threadId As Integer) As IntPtr
    End Function

    ''' <summary> The Win32 call for freeing a Windows hook. </summary>
    <DllImport("user32.dll")> _
    Private Shared Function UnhookWindowsHookEx(ByVal idHook As IntPtr) As Integer
    End Function

    ''' <summary> The Win32 call for passing the hook around to other hooks. </summary>
    <DllImport("user32.dll")> _
    Private Shared Function CallNextHookEx(ByVal idHook As IntPtr, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary> The Win32 call for setting the dialog box controls text. </summary>
    <DllImport("user32.dll")> _
    Private Shared Function SetDlgItemText(ByVal hWnd As IntPtr, ByVal nIDDlgItem As Integer, ByVal lpString As String) As Boolean
    End Function

    ''' <summary> The retrieved system Windows hook identifyer. This variable is used needed to remove the hook. </summary>
    Private _hook As IntPtr
    ''' <summary> Keeps the hook callback delegate alive while the native hook may call it. </summary>
    Private _hookProc As HookProc

    ''' <summary>
    ''' Creates the system Windows hook object.
    ''' </summary>
    Public Overrides Sub HookDialog()
        ' force the current hook to be removed. This will allow this class to be blindly called successivly and still
        ' not cause a chain of Windows hooks to occure
        UnHookDialog()
        ' Hooking windows specifically for the current application thread.
        _hookProc = New HookProc(AddressOf DialogHookProc)
        _hook = SetWindowsHookEx(WH_CBT, _hookProc, IntPtr.Zero, AppDomain.GetCurrentThreadId())
    End Sub

    ''' <summary>
    ''' Removes the system Windows hook
    ''' </summary>
    Public Overrides Sub UnHookDialog()
        ' verify that the hook ID is initialized
        If Not _hook.Equals(IntPtr.Zero) Then
            ' Release the Window messaging hook
            UnhookWindowsHookEx(_hook)
        End If
    End Sub

    ''' <summary>
    ''' The call back function that is required by the Windows Hook Sub-system. Here we look for the activation of a
    ''' dialog and change the text in its buttons to our language.
    ''' </summary>
    ''' <param name="nCode">The Windows Hook code</param>
    ''' <param name="wParam">The handle to the window that is being process by this message.</param>
    ''' <param name="lParam">Additional information that is required to process this message. This value is different for
    ''' each Windows Message.</param>
    ''' <returns>The value returned by the next hook in the chain.</returns>
    Private Function DialogHookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ' Check if hook is being processed. If the window code is less than zero then Windows is saying that
        ' this class should just pass it on.
        If nCode < 0 Then Return CallNextHookEx(_hook, nCode, wParam, lParam)

        ' check that we are on an activate dialog hook. This means that this window is being intercepted before it becomes
        ' active so that this code can affect the message before it is being procesed.
        If nCode = HCBT_ACTIVATE Then
            ' Change the window message buttons text to English
            SetDlgItemText(wParam, ID_BUT_OK, BUT_OK)
            ' Every ID is written even when the box has no such button. SetDlgItemText then
            ' fails and its result is ignored, so one path covers OK, OKCancel, YesNo,
            ' AbortRetryIgnore and the other layouts.
            SetDlgItemText(wParam, ID_BUT_CANCEL, BUT_CANCLE)
            SetDlgItemText(wParam, ID_BUT_ABORT, BUT_ABORT)
            SetDlgItemText(wParam, ID_BUT_RETRY, BUT_RETRY)
            SetDlgItemText(wParam, ID_BUT_IGNORE, BUT_IGNORE)
            SetDlgItemText(wParam, ID_BUT_YES, BUT_YES)
            ' HCBT_ACTIVATE comes for any window activated on this thread, not only message
            ' boxes. The hook removes itself after the first one, so HookDialog must run just
            ' before each message box. Otherwise another window, or no window, gets these
            ' texts.
            SetDlgItemText(wParam, ID_BUT_NO, BUT_NO)
            ' Remove the messaging hook so that it doesn't become a performance hit.
            UnhookWindowsHookEx(_hook)
        End If

        ' Pass the Message to the other Hook functions.
        Return CallNextHookEx(_hook, nCode, wParam, lParam)
    End Function
End Class
