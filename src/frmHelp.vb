''' <summary>
''' Fills a text box, when the form loads, with a fixed reference of the program's keys, message
''' macros and toolbar controls.
''' </summary>
Public Class frmHelp

    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The lines are joined with CR LF so that each item shows on its own line, and the space
        ' padding lines the descriptions up in one column when the box uses a fixed-width font.
        txtHelp.Text = Join(New String() {
            "KEYS",
            "  Enter            Send the text typed in the buffer",
            "  \AR, \SK, ...    Prosign: backslash and two letters, sent as one",
            "  F1 - F12         Send the message of that button (or left click)",
            "  Alt + F-key      Repeat the message after the repeat delay",
            "                   (or right click, with Repeat on in Options)",
            "  Ctrl + F-key     Quick edit the message (or Ctrl + click)",
            "  Esc              Stop sending (or Abort, or the message's key)",
            "",
            "MACROS",
            "  {CALL}           Callsign box",
            "  {NAME}           Name box",
            "  {MYCALL}         Your callsign (Options)",
            "  {PTTON}          PTT on",
            "  {PTTOFF}         PTT off",
            "  {KEYn}           Key down for n seconds",
            "  {WAITn}          Wait n seconds",
            "  {SPEEDn}         Speed n wpm",
            "  {SPEED+n}        Speed raised by n wpm",
            "  {SPEED-n}        Speed lowered by n wpm",
            "  {SPEEDOFF}       Back to the normal speed",
            "",
            "TOOLBAR",
            "  Profile list     Choose the messages' profile",
            "  WinKeyer         Open or close the keyer's host mode",
            "  MorseKeyerEL =   The program sets the speed (spinner)",
            "  Speed Pot        The keyer's speed pot sets the speed",
            "  Immediate        Send each character as it is typed",
            "  Red X            Clear the callsign and name boxes"}, vbCrLf)
        ' Puts the caret before the first line, so the text is shown from its top.
        txtHelp.SelectionStart = 0
    End Sub

End Class
