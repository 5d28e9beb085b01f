''' <summary>
''' Help window filled by its callers: About and Getting Started set the title, the message and
''' the button's caption.
''' </summary>
Public Class frmHelp

	''' <summary>
	''' Both callers end the message with the address of the page the button names.
	''' </summary>
	Private Sub btnGoToWebsite_Click(sender As Object, e As RoutedEventArgs) Handles btnGoToWebsite.Click
		Dim MsgLines() As String = Split(txtHelpMessage.Text, vbCr)

		Process.Start(MsgLines(UBound(MsgLines)))
	End Sub
End Class
