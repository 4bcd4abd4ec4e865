Imports System.Threading    ' nicht im Premium Pack : entspricht Sleep

Imports FishFace40
Imports FishFace40.FishFace
Imports FishFace40.Inp
Imports FishFace40.Out
Imports FishFace40.Dir
Imports FishFace40.Speed

Public Class FTS08

  ''' <summary>
  ''' This single interface object is shared by all handlers and opened in cmdAction_Click.
  ''' </summary>
  Dim ft As New FishFace()

  ' Ausgänge - Farbanordnung an der CLASSIC-Schaltschiene
  '            (sie werden nicht umkonfiguriert)
  Const mRechts = Out.M1     ' orangener 4mm-Stecker / braunes Kabel
  Const mLinks = Out.M2      ' gelber 4mm-Stecker / blaues Kabel

  ' Eingänge - Farbanordnung der Fotowiderstände an den Eingängen ab C4 aufwärts
  Const iImpulseR = Inp.I1    ' orangener 4mm-Stecker / braunes Kabel
  Const iImpulseL = Inp.I2    ' gelber 4mm-Stecker / blaues Kabel

  ' Betriebsrichtungen
  Const dVor = Dir.Left
  Const dRuck = Dir.Right
  Const dAus = Dir.Off        ' Motor aus
  Const schnell = Speed.Full  ' Fahrmotoren volle Geschwindigkeit

  ' Eingänge - Farbanordnung der Fotodioden an Eingängen ab C4 aufwärts
  Const iRechtsRaus = Inp.I3  ' Spuren verlassen
  Const iLinksRaus = Inp.I4   ' Spuren verlassen

  ' Ausgänge - auf den selben 4mm-Steckern parken zwei Funktionen, daher die Zuordnung
  Const mHupe = Out.M3        ' orangener 4mm-Stecker / braunes Kabel
  Const mHub = Out.M4         ' gelber 4mm-Stecker / blaues Kabel

  ' Eingänge - Farbanordnung der Fotodioden an Eingängen ab C4 aufwärts
  Const iHubOben = Inp.I5     ' Von zwei Fotodioden gewährleistet
  Const iHubUnten = Inp.I6    ' quasi eine "Und-Verknüpfung"

  ' Betriebsrichtungen
  Const dAb = Dir.Left
  Const dAuf = Dir.Right

  ' wird vom Formular gerufen
  Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAction.Click

    Try

      ' Interface öffnen
      If cboPortName.SelectedIndex = 0 Then
        ' USB-Interface
        ft.OpenInterface(IFTypen.ftROBO_first_USB, 0)
      Else
        ' COM1: - COM4:
        ft.OpenInterface(IFTypen.ftIntelligent_IF, cboPortName.SelectedIndex, 5)
      End If

      ' Button (diesen), Text (anderen Button), Label (neue Message) ändern
      cmdAction.Enabled = False
      cmdEnde.Text = "&ENDE"
      lblStatus.Text = "--- Bei der Arbeit ---"

      ' Everything is switched off before the command panel is enabled, so no output is left
      ' running from an earlier session.
      ft.ClearMotors()    ' Alle Motore auf IDLE und Alle OUTPUTS aus

      ' Befehlssatz eingeblendet
      pnlCommands.Enabled = True

    Catch ex As FishFaceException

      MsgBox(ex.Message)
      ' The interface is closed after a failure. cmdAction stays enabled, so opening can be tried
      ' again.
      ft.CloseInterface()   ' Nur zur Sicherheit

    End Try

  End Sub

  ' wird vom Formular gerufen
  Private Sub cmdEnde_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEnde.Click

    Me.Close()

  End Sub

  Private Sub ManBeispiele_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    ' Combobox vorbelegen
    cboPortName.SelectedIndex = 0

  End Sub

  Private Sub Heben()

    ft.SetMotor(mHub, dAuf)       ' FT kippen
    ' Blocks the UI thread until I5 reports the top position. The motor keeps running until then.
    ft.WaitForInput(iHubOben)     ' Warten bis er oben ist
    ft.SetMotor(mHub, dAus)       ' Stoppen

  End Sub

  Private Sub Senken()

    ft.SetMotor(mHub, dAb)        ' FT senken
    ft.WaitForInput(iHubUnten)    ' Warten bis er unten ist
    ft.SetMotor(mHub, dAus)       ' Stoppen 

  End Sub

  Private Sub Rueck(ByVal Schritte As Integer)

    ft.SetMotor(mRechts, dRuck, schnell)      ' FT geht rückwärts
    ft.SetMotor(mLinks, dRuck, schnell)       ' FT geht rückwärts
    ' Only the right-hand pulse input I1 is counted, so the distance follows the right wheel
    ' alone.
    ft.WaitForChange(iImpulseR, Schritte)     ' Wartet bis FT soweit rückwärts gefahren ist
    ft.SetMotor(mRechts, dAus)                ' Stoppen
    ft.SetMotor(mLinks, dAus)                 ' Stoppen

  End Sub

  Private Sub Vor(ByVal Schritte As Integer)

    ft.SetMotor(mRechts, dVor, schnell)       ' FT fährt vorwärts
    ft.SetMotor(mLinks, dVor, schnell)        ' FT fährt vorwärts
    ft.WaitForChange(iImpulseR, Schritte)     ' wartet bis Bedingung erfüllt
    ft.SetMotor(mRechts, dAus)                ' Stoppen
    ft.SetMotor(mLinks, dAus)                 ' Stoppen

  End Sub

  Private Sub Hupen(ByVal nrHupen As Integer)

    ' Each beep is 333 ms on and 222 ms off, so Hupen(2) takes about 1.1 s.
    For i As Integer = 1 To nrHupen
      ft.SetMotor(mHupe, dAb)            ' FT hupt, ist an den M3 und M4 - Ausgängen abgestöpselt 
      ft.Pause(333)                      ' Es wird nicht aufgeräumt, die Motoren bleiben kurz stehen wenn Comlogger
      ft.SetMotor(mHupe, dAus)           ' nicht läuft. Dech ab PrintFish geht es auch so.
      ft.Pause(222)
    Next

  End Sub

  Private Sub SpurFahren()

    Dim blnInputReady As Boolean

    Do

      ft.SetMotor(mRechts, dVor, schnell)   ' FT fährt vorwärts
      ft.SetMotor(mLinks, dVor, schnell)    ' FT fährt vorwärts
      ' The right sensor is checked first. If both are set, only the left motor reverses, and the
      ' loop then ends at the mask test.
      blnInputReady = ft.GetInput(iRechtsRaus)
      If blnInputReady Then

        ' The left motor runs backwards while the right runs forwards, so the vehicle turns on the
        ' spot back towards the track.
        ft.SetMotor(mLinks, dRuck, schnell)   ' linker Motor rückwärts
      Else
        blnInputReady = ft.GetInput(iLinksRaus)
        If blnInputReady Then

          ft.SetMotor(mRechts, dRuck, schnell)   ' rechter Motor rückwärts
        End If
      End If

      ft.Pause(12)
      ' Keeps driving while I3 and I4 are not both set and ft.Finish() is False. Example: inputs
      ' &H4 give &H4 <> &HC, so the loop continues; &HC stops it.
      blnInputReady = (ft.GetInputs() And &HC) <> &HC And Not ft.Finish()   ' Bits 2 und 3 
    Loop While blnInputReady                                                      ' (also I3 und I4)     

    ft.SetMotor(mRechts, dAus)              ' Stoppen
    ft.SetMotor(mLinks, dAus)               ' Stoppen

    Hupen(2)    ' von Spur abgekommen

  End Sub

  Private Sub Drehen()

    ft.SetMotor(mRechts, dVor, schnell)     ' FT bewegt sich vorwärts
    ft.SetMotor(mLinks, dRuck, schnell)     ' FT bewegt sich rückwärts >> Drehen

    ' Maske : Bits 2 und 3 von insgesamt 4.
    ' Die anderen Bits dürfen dann = 0 sein 
    ' Sind die Bits gesetzt, auf die nicht abgefragt wird, ist es egal.

    Do
      Application.DoEvents()
      ft.Pause(12)
    Loop While (ft.GetInputs() And &HC) = &HC And Not ft.Finish()

    ft.SetMotor(mRechts, dAus)              ' Stoppen
    ft.SetMotor(mLinks, dAus)               ' Stoppen

  End Sub

  Private Sub Abladen()

    Vor(8)       ' bis Gestell erreicht
    Senken()
    Rueck(7)    ' ca. 5 nicht rund, Zahnreihe fährt unter die Wa.

  End Sub

  Private Sub Aufladen()

    Vor(8)       ' bis Gestell erreicht
    Heben()
    Rueck(7)    ' ca. 5 nicht rund, Zahnreihe fährt unter die Wa.

  End Sub

  Private Sub cmdSpur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSpur.Click

    lblStatus.Text = "SpurFahren"
    SpurFahren()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

  Private Sub cmdAbladen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbladen.Click

    lblStatus.Text = "Abladen"
    Abladen()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

  Private Sub cmdAufladen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAufladen.Click

    lblStatus.Text = "Aufladen"
    Aufladen()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

  Private Sub cmdDrehen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDrehen.Click

    lblStatus.Text = "Drehen"
    Drehen()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

  Private Sub cmdHolen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHolen.Click

    ' Schrittweiser Procedere
    lblStatus.Text = "Senken"
    ' The lift goes down first, so Aufladen always starts from the lower position.
    Senken()
    lblStatus.Text = "SpurFahren"
    SpurFahren()
    lblStatus.Text = "Aufladen"
    Aufladen()
    lblStatus.Text = "Drehen"
    Drehen()
    lblStatus.Text = "SpurFahren"
    SpurFahren()
    lblStatus.Text = "Abladen"
    Abladen()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

  Private Sub cmdBringen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBringen.Click

    ' Schrittweiser Ablauf
    lblStatus.Text = "AnFahren"
    SpurFahren()
    lblStatus.Text = "Aufladen"
    Aufladen()
    lblStatus.Text = "Drehen"
    Drehen()
    lblStatus.Text = "SpurFahren"
    SpurFahren()
    lblStatus.Text = "Abladen"
    Abladen()
    lblStatus.Text = "Drehen"
    Drehen()
    lblStatus.Text = "SpurFahren"
    SpurFahren()
    lblStatus.Text = "Bereit für neue Befehle"

  End Sub

End Class
