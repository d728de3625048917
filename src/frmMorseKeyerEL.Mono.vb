Partial Class frmMorseKeyerEL

	' Mono's SerialPort never raises DataReceived. On Mono only, this timer calls the two
	' DataReceived handlers while their port has bytes waiting; on .NET Framework it stays off.
	Private WithEvents tmrSerialPoll As New Timer With {.Interval = 10, .Enabled = Type.GetType("Mono.Runtime") IsNot Nothing}

	Private Sub tmrSerialPoll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSerialPoll.Tick
		If comWinKeyer.IsOpen AndAlso comWinKeyer.BytesToRead > 0 Then comWinKeyer_DataReceived(comWinKeyer, Nothing)
		If comInput.IsOpen AndAlso comInput.BytesToRead > 0 Then comInput_DataReceived(comInput, Nothing)
	End Sub

End Class
