' Stand-in for the interface library FishFace40 and the fischertechnik interface (the device).
' FISHFACE_PORT names where the interface sits (USB, the default, or COM1 - COM4); FISHFACE_INPUTS
' names a text file with the numbers of the inputs that are on (e.g. "3 4"), read at every read.
' Each call that changes the device prints one line on standard output. Escape held is Finish().

Imports System.IO
Imports System.Threading

Public Enum Inp
  I1 = 1
  I2
  I3
  I4
  I5
  I6
End Enum

Public Enum Out
  M1 = 1
  M2
  M3
  M4
End Enum

Public Enum Dir
  Off
  Left
  Right
End Enum

Public Enum Speed
  Full = 15
End Enum

Public Enum IFTypen
  ftROBO_first_USB
  ftIntelligent_IF
End Enum

Public Class FishFaceException
  Inherits Exception

  Public Sub New(ByVal message As String)

    MyBase.New(message)

  End Sub

End Class

Public Class FishFace

  Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
  Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
  Private Declare Function XQueryKeymap Lib "libX11.so.6" (ByVal display As IntPtr, ByVal keys() As Byte) As Integer

  Private Shared display As IntPtr

  ' The third argument of the serial interface is taken and not used here.
  Public Sub OpenInterface(ByVal type As IFTypen, ByVal port As Integer, Optional ByVal extra As Integer = 0)

    Dim wanted As String = If(type = IFTypen.ftROBO_first_USB, "USB", "COM" & port)
    If wanted <> If(Environment.GetEnvironmentVariable("FISHFACE_PORT"), "USB") Then
      Throw New FishFaceException("Kein Interface an " & wanted & " gefunden")
    End If
    Report("OpenInterface", type, port, extra)

  End Sub

  Public Sub CloseInterface()

    Report("CloseInterface")

  End Sub

  Public Sub ClearMotors()

    Report("ClearMotors")

  End Sub

  Public Sub SetMotor(ByVal output As Out, ByVal direction As Dir)

    Report("SetMotor", output, direction)

  End Sub

  Public Sub SetMotor(ByVal output As Out, ByVal direction As Dir, ByVal speed As Speed)

    Report("SetMotor", output, direction, speed)

  End Sub

  ' Bit 0 is I1 ... bit 5 is I6.
  Public Function GetInputs() As Integer

    Dim path As String = Environment.GetEnvironmentVariable("FISHFACE_INPUTS")
    Dim bits As Integer = 0
    If path <> "" AndAlso File.Exists(path) Then
      For Each number As String In File.ReadAllText(path).Split(New Char() {" "c, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
        bits = bits Or (1 << (CInt(number) - 1))
      Next
    End If
    Return bits

  End Function

  Public Function GetInput(ByVal input As Inp) As Boolean

    Return (GetInputs() And (1 << (input - 1))) <> 0

  End Function

  Public Sub WaitForInput(ByVal input As Inp)

    Do Until GetInput(input) OrElse Finish()
      Pause(10)
    Loop

  End Sub

  ' Each change off to on and on to off counts.
  Public Sub WaitForChange(ByVal input As Inp, ByVal count As Integer)

    Dim last As Boolean = GetInput(input)
    Do While count > 0 AndAlso Not Finish()
      Pause(10)
      If GetInput(input) <> last Then
        last = Not last
        count -= 1
      End If
    Loop

  End Sub

  Public Sub Pause(ByVal milliseconds As Integer)

    Thread.Sleep(milliseconds)

  End Sub

  ' True while the Escape key is held, read from the X display.
  Public Function Finish() As Boolean

    If display = IntPtr.Zero Then display = XOpenDisplay(IntPtr.Zero)
    If display = IntPtr.Zero Then Return False
    Dim keys(31) As Byte
    XQueryKeymap(display, keys)
    Dim code As Integer = XKeysymToKeycode(display, New IntPtr(&HFF1B))   ' XK_Escape
    Return (keys(code \ 8) And (1 << (code Mod 8))) <> 0

  End Function

  Private Shared Sub Report(ByVal ParamArray parts() As Object)

    Console.WriteLine(String.Join(" ", parts))
    Console.Out.Flush()

  End Sub

End Class
