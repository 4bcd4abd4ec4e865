' The jobs of ../shared/JOBS.md through the form as the program creates it. The sensors are set
' through the stand-in's inputs file, the motor commands are read from what it prints.

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives the form FTS08 by clicking its buttons and checks, line by line, what the FishFace class
''' prints on standard output, with each status change logged as "status &lt;text&gt;". The sensor
''' states go into a temporary file named by FISHFACE_INPUTS, and the FishFace class reads it at
''' each read. Run feeds these states from a second thread while the click blocks the test thread.
''' If a job is still running after the last state, Run holds Escape through xdotool. Open clears
''' the log after the interface opens, so traces start at the command.
''' </summary>
Public Class JobTests
  Implements IDisposable

  ''' <summary>
  ''' FishFace polls inputs every 10 ms, so a state held 50 ms is seen about five times before the
  ''' next one.
  ''' </summary>
  Private Const Pace = 50   ' ms that each sensor state is held
  ''' <summary>
  ''' GetTempFileName creates an empty file, which GetInputs reads as 0, meaning no input on.
  ''' </summary>
  Private ReadOnly inputs As String = Path.GetTempFileName()
  Private ReadOnly log As New StringWriter()
  Private ReadOnly form As New Global.FTS08.FTS08()
  ''' <summary>
  ''' Counted from the last state fed; the Escape test lowers it to 300.
  ''' </summary>
  Private escapeAfter As Integer = 5000   ' a job still running then is ended with Escape held

  Public Sub New()

    ' Set before the form opens the interface, because OpenInterface compares its port with this
    ' value.
    Environment.SetEnvironmentVariable("FISHFACE_PORT", "USB")
    Environment.SetEnvironmentVariable("FISHFACE_INPUTS", inputs)
    ' Redirected before any click, so every line that FishFace reports lands in log.
    Console.SetOut(log)
    ' Status texts are printed into the same log, so they interleave in order with the motor
    ' commands.
    AddHandler Find("lblStatus").TextChanged, Sub() Console.WriteLine("status " & Find("lblStatus").Text)
    form.Show()

  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose

    form.Dispose()
    File.Delete(inputs)

  End Sub

  Private Function Find(ByVal name As String) As Control

    ' Searching child controls finds controls inside containers such as pnlCommands; an unknown
    ' name throws on index 0.
    Return form.Controls.Find(name, True)(0)

  End Function

  Private Sub Click(ByVal name As String)

    CType(Find(name), Button).PerformClick()

  End Sub

  Private Function Lines() As String()

    ' Trimming turns the feeder's "> " for an empty state into ">", which is what Logged produces
    ' for "".
    Return log.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray()

  End Function

  ' Opens the interface on USB; only what is printed after it is kept.
  Private Sub Open()

    Click("cmdAction")
    log.GetStringBuilder().Clear()

  End Sub

  ' Clicks a command while the sensors go through the states, the first from the start, each next
  ' one logged ("> 1 5") and then set after Pace ms.
  Private Function Run(ByVal name As String, ByVal ParamArray states() As String) As String()

    ' Written before the thread starts, so the first state holds from the very beginning of the
    ' click.
    File.WriteAllText(inputs, states(0))
    Dim done As New Threading.ManualResetEvent(False)
    Dim feeder As New Threading.Thread(
      Sub()
        For Each state In states.Skip(1)
          ' Set once the click has returned, so a job that ends early stops the feeding.
          If done.WaitOne(Pace) Then Return
          ' Logged before the file changes, so in the trace "> state" comes before any motor
          ' reaction to it.
          Console.WriteLine("> " & state)
          File.WriteAllText(inputs & ".new", state)
          ' The new content replaces the file in one step, so a poll never reads a half-written
          ' list.
          File.Replace(inputs & ".new", inputs, Nothing)
        Next
        If done.WaitOne(escapeAfter) Then Return
        ' Escape stays held until the click returns, because Finish only sees the key while it is
        ' down.
        Process.Start("xdotool", "keydown Escape").WaitForExit()
        done.WaitOne()
        Process.Start("xdotool", "keyup Escape").WaitForExit()
      End Sub)
    feeder.Start()
    ' PerformClick runs the job synchronously and returns only when the job has finished.
    Click(name)
    done.Set()
    feeder.Join()
    Return Lines()

  End Function

  ' I1 changes count times, the inputs in others staying on.
  Private Shared Function Pulses(ByVal count As Integer, ByVal others As String) As String()

    ' Pulses(3, "5") gives "1 5", "5", "1 5"; with no others, Trim turns "1 " into "1".
    Return Enumerable.Range(1, count).Select(Function(i) If(i Mod 2 = 1, ("1 " & others).Trim(), others)).ToArray()

  End Function

  Private Shared Function Logged(ByVal states As String()) As IEnumerable(Of String)

    Return states.Select(Function(s) ("> " & s).Trim())

  End Function

  Private Shared Function Segment(ByVal trace As String(), ByVal from As String, ByVal upTo As String) As String()

    ' The result starts with the from line itself and excludes upTo, which is why callers skip the
    ' first line.
    Return trace.SkipWhile(Function(l) l <> from).TakeWhile(Function(l) l <> upTo).ToArray()

  End Function

  ' The statuses, the lift, the stops of the right wheel and the horn, for the order of the steps.
  Private Function StepsOf(ByVal name As String) As String

    ' I1 toggles on every state and I5 and I6 stay on, so each change count and lift wait is met;
    ' 200 states last about 10 s.
    Dim track = Enumerable.Range(0, 200).Select(Function(i) If(i Mod 2 = 0, "5 6", "1 3 4 5 6")).ToArray()
    Return String.Join("|", Run(name, track).Where(Function(l) l.StartsWith("status") OrElse l.StartsWith("SetMotor M4") _
      OrElse l = "SetMotor M1 Off" OrElse l = "SetMotor M3 Left").Select(Function(l) l.Replace("SetMotor ", "")))

  End Function

  <Fact>
  Public Sub Start_OpensTheWindowWithUsbChosenAndTheCommandsDisabled()

    Assert.Equal("Mobile Robots II : Fahrerloses Transportsystem", form.Text)
    Dim ports = CType(Find("cboPortName"), ComboBox)
    Assert.Equal(New String() {"USB", "COM1", "COM2", "COM3", "COM4"}, ports.Items.Cast(Of String)().ToArray())
    Assert.Equal("USB", ports.Text)
    Assert.False(Find("pnlCommands").Enabled)

  End Sub

  <Fact>
  Public Sub Action_OpensTheUsbInterfaceClearsTheMotorsAndEnablesTheCommands()

    Click("cmdAction")
    Assert.Equal(New String() {"OpenInterface ftROBO_first_USB 0 0", "status --- Bei der Arbeit ---", "ClearMotors"}, Lines())
    Assert.False(Find("cmdAction").Enabled)
    Assert.Equal("&ENDE", Find("cmdEnde").Text)
    Assert.True(Find("pnlCommands").Enabled)

  End Sub

  <Fact>
  Public Sub Action_WithNoInterfaceAtTheComPortShowsTheMessageAndLetsAnotherPortBeTried()

    Environment.SetEnvironmentVariable("FISHFACE_PORT", "COM2")
    Dim ports = CType(Find("cboPortName"), ComboBox)
    ports.SelectedIndex = 1
    Dim shown As String = Nothing
    Dim closer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
    AddHandler closer.Tick,
      Sub()
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToArray()
          ' The timer ticks on the UI thread while the message box is open, reading the private
          ' msgbox_text field of each other form before closing it.
          shown = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
          box.Close()
        Next
      End Sub
    Click("cmdAction")
    closer.Dispose()
    Assert.Contains("COM1", shown)
    ' The failed open leaves only CloseInterface; OpenInterface threw before printing anything.
    Assert.Equal(New String() {"CloseInterface"}, Lines())
    Assert.True(Find("cmdAction").Enabled)
    Assert.False(Find("pnlCommands").Enabled)

    ports.SelectedIndex = 2
    Click("cmdAction")
    ' Index 1, because the earlier CloseInterface is still in the log; 2 is the COM number, and 5
    ' is the extra argument.
    Assert.Equal("OpenInterface ftIntelligent_IF 2 5", Lines()(1))
    Assert.True(Find("pnlCommands").Enabled)

  End Sub

  <Fact>
  Public Sub Ende_ClosesTheWindow()

    Open()
    Click("cmdEnde")
    Assert.True(form.IsDisposed)

  End Sub

  <Fact>
  Public Sub SpurFahren_SteersBackToTheTrackUntilBothSensorsAreOffItThenStopsAndHonksTwice()

    Open()
    Dim trace = Run("cmdSpur", "", "3", "4", "3 4")
    ' Segment starts at the status line, which Skip(1) drops, so only motor lines before I3 turns
    ' on are checked.
    Assert.All(Segment(trace, "status SpurFahren", "> 3").Skip(1), Sub(l) Assert.EndsWith("Left Full", l))
    Assert.Contains("SetMotor M2 Right Full", Segment(trace, "> 3", "> 4"))
    Assert.DoesNotContain("SetMotor M1 Right Full", Segment(trace, "> 3", "> 4"))
    Assert.Contains("SetMotor M1 Right Full", Segment(trace, "> 4", "> 3 4"))
    Dim ending = New String() {"SetMotor M1 Off", "SetMotor M2 Off", "SetMotor M3 Left", "SetMotor M3 Off",
                               "SetMotor M3 Left", "SetMotor M3 Off", "status Bereit für neue Befehle"}
    ' The last seven lines are the stop, two on-off cycles of M3 and the ready status.
    Assert.Equal(ending, trace.Skip(trace.Length - 7))

    ' Both sensors on: the right one is asked first, so only the left motor runs back.
    log.GetStringBuilder().Clear()
    Dim watch = Stopwatch.StartNew()
    Assert.Equal(New String() {"status SpurFahren", "SetMotor M1 Left Full", "SetMotor M2 Left Full",
                               "SetMotor M2 Right Full"}.Concat(ending), Run("cmdSpur", "3 4"))
    ' With 333 and 222 ms pauses twice, the job cannot finish in under 1110 ms.
    Assert.True(watch.ElapsedMilliseconds >= 2 * (333 + 222))

  End Sub

  <Fact>
  Public Sub Drehen_TurnsOnTheSpotWhileBothTrackSensorsAreOn()

    Open()
    ' The job keeps turning through "3 4 5" and stops only when I4 goes off; the final empty state
    ' is never fed.
    Assert.Equal(New String() {"status Drehen", "SetMotor M1 Left Full", "SetMotor M2 Right Full", "> 3 4 5", "> 3",
                               "SetMotor M1 Off", "SetMotor M2 Off", "status Bereit für neue Befehle"},
                 Run("cmdDrehen", "3 4", "3 4 5", "3", ""))

  End Sub

  <Theory>
  <InlineData("Aufladen", "5", "Right")>
  <InlineData("Abladen", "6", "Left")>
  Public Sub Laden_DrivesEightPulsesMovesTheLiftUntilItsSensorAndBacksOffSevenPulses(ByVal job As String, ByVal liftSensor As String, ByVal liftDirection As String)

    Open()
    Dim forward = Pulses(8, ""), back = Pulses(7, liftSensor)
    Dim expected = New String() {"status " & job, "SetMotor M1 Left Full", "SetMotor M2 Left Full"}.Concat(Logged(forward)) _
      .Concat({"SetMotor M1 Off", "SetMotor M2 Off", "SetMotor M4 " & liftDirection, "> " & liftSensor, "SetMotor M4 Off",
               "SetMotor M1 Right Full", "SetMotor M2 Right Full"}).Concat(Logged(back)) _
      .Concat({"SetMotor M1 Off", "SetMotor M2 Off", "status Bereit für neue Befehle"})
    ' The states are: empty start, eight pulses, then the lift sensor alone, then seven pulses
    ' that keep it on.
    Assert.Equal(expected, Run("cmd" & job, {""}.Concat(forward).Concat({liftSensor}).Concat(back).ToArray()))

  End Sub

  <Fact>
  Public Sub Holen_LowersFollowsTheTrackLoadsTurnsFollowsTheTrackAndUnloads()

    Open()
    Assert.Equal("status Senken|M4 Left|M4 Off|status SpurFahren|M1 Off|M3 Left|M3 Left|" &
                 "status Aufladen|M1 Off|M4 Right|M4 Off|M1 Off|status Drehen|M1 Off|" &
                 "status SpurFahren|M1 Off|M3 Left|M3 Left|status Abladen|M1 Off|M4 Left|M4 Off|M1 Off|" &
                 "status Bereit für neue Befehle", StepsOf("cmdHolen"))

  End Sub

  <Fact>
  Public Sub Bringen_FollowsLoadsTurnsFollowsUnloadsTurnsAndFollows()

    Open()
    Assert.Equal("status AnFahren|M1 Off|M3 Left|M3 Left|status Aufladen|M1 Off|M4 Right|M4 Off|M1 Off|" &
                 "status Drehen|M1 Off|status SpurFahren|M1 Off|M3 Left|M3 Left|" &
                 "status Abladen|M1 Off|M4 Left|M4 Off|M1 Off|status Drehen|M1 Off|" &
                 "status SpurFahren|M1 Off|M3 Left|M3 Left|status Bereit für neue Befehle", StepsOf("cmdBringen"))

  End Sub

  <Fact>
  Public Sub Escape_EndsTheLoopsOfDrehenAndSpurFahren()

    Open()
    ' Drehen with "3 4" held never ends by itself, so Escape after 300 ms is what stops it.
    escapeAfter = 300
    Assert.Equal(New String() {"status Drehen", "SetMotor M1 Left Full", "SetMotor M2 Right Full",
                               "SetMotor M1 Off", "SetMotor M2 Off", "status Bereit für neue Befehle"}, Run("cmdDrehen", "3 4"))
    log.GetStringBuilder().Clear()
    Dim trace = Run("cmdSpur", "")
    ' Seven lines from the end, only the stop and the first M3 Left are checked.
    Assert.Equal(New String() {"SetMotor M1 Off", "SetMotor M2 Off", "SetMotor M3 Left"}, trace.Skip(trace.Length - 7).Take(3))

  End Sub

End Class
