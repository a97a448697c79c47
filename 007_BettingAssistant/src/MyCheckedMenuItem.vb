''' <summary>
''' Menu item whose constructor sets its caption and subscribes the given handler to Click.
''' </summary>
Public Class MyCheckedMenuItem
	Inherits MenuItem
	Private clickHandler As System.EventHandler

	Public Sub New(caption As String, onClickHandler As EventHandler)
		Text = caption
		clickHandler = onClickHandler
		AddHandler Click, clickHandler
	End Sub
End Class
