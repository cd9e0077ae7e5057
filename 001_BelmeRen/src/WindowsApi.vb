Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Creates a flashing border on the app.
''' </summary>
Public Class WindowsApi
	<StructLayout(LayoutKind.Sequential)> _
	Public Structure FLASHWINFO
		Public cbSize As UInteger
		Public hwnd As IntPtr
		Public dwFlags As FlashWindowFlags
		Public uCount As UInteger
		Public dwTimeout As UInteger
	End Structure

	'Stop flashing. The system restores the window to its original state.  
	'Flash the window caption.  
	'Flash the taskbar button.  
	'Flash both the window caption and taskbar button.   This is equivalent to setting the FLASHW_CAPTION | FLASHW_TRAY flags.  
	'Flash continuously, until the FLASHW_STOP flag is set.  
	'Flash continuously until the window comes to the foreground.  
	Public Enum FlashWindowFlags As UInteger
		FLASHW_STOP = 0
		FLASHW_CAPTION = 1
		FLASHW_TRAY = 2
		FLASHW_ALL = 3
		FLASHW_TIMER = 4
		''' <summary>
		''' FLASHW_TIMER (4) combined with 8.
		''' </summary>
		FLASHW_TIMERNOFG = 12
	End Enum

	''' <summary>
	''' The result is the window's state before the call, nonzero if it was active, not success.
	''' </summary>
	Private Declare Function FlashWindowEx Lib "User32" (ByRef fwInfo As FLASHWINFO) As Boolean

	Public Shared Function FlashWindow(ByRef handle As IntPtr, FlashTitleBar As Boolean, FlashTray As Boolean, FlashCount As Integer) As Boolean
		' IntPtr.Zero returns False without flashing.
		If handle = Nothing Then Return False

		Try
			Dim fwi As New FLASHWINFO
			fwi.hwnd = handle

			If FlashTitleBar Then
				fwi.dwFlags = fwi.dwFlags Or FlashWindowFlags.FLASHW_CAPTION
			End If

			If FlashTray Then
				fwi.dwFlags = fwi.dwFlags Or FlashWindowFlags.FLASHW_TRAY
			End If

			' A negative count makes CUInt throw, and the Catch then returns False.
			fwi.uCount = CUInt(FlashCount) 'how many times to flash

			'without a count, flash until the window comes to the foreground
			If FlashCount = 0 Then fwi.dwFlags = fwi.dwFlags Or FlashWindowFlags.FLASHW_TIMERNOFG
			' With 0, Windows uses the default cursor blink rate.
			fwi.dwTimeout = 0   'speed of flashing

			' FlashWindowEx needs cbSize set to the structure size.
			fwi.cbSize = CUInt(Marshal.SizeOf(fwi))
			Return FlashWindowEx(fwi)
		Catch
			Return False
		End Try
	End Function
End Class
