' Waits the given seconds by DateAndTime.Timer while pumping Windows Forms messages every 250 ms,
' so it can overshoot by up to that; returns True.
Option Strict On
Option Explicit On

Imports System.Threading
Public Module Pause

  Public Function Wait(ByVal Sec As Double) As Boolean

    Dim StartTime As Double
    Dim FinishTime As Double

    StartTime = DateAndTime.Timer

    FinishTime = StartTime + Sec

    Do While DateAndTime.Timer < FinishTime
      System.Windows.Forms.Application.DoEvents()
      Thread.Sleep(250)
    Loop
    Return True
  End Function

End Module
