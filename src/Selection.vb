' Lets the user pick a point in the Inventor model. Click shows a message, starts interaction
' events and waits; the click handler stores the model position in opoint and sets klickpoint to
' end the wait.
Option Strict Off
Option Explicit On

Class Selection
	''''''''''picks up a point in the model by mouse click

	Private WithEvents MouseEvents As Inventor.MouseEvents
	Public Function Click(ByRef Msg As String) As Boolean
		MsgBox(Msg, MsgBoxStyle.OkOnly, msgboxHeadline)
		klickpoint = False

		Dim oInterEvents As Inventor.InteractionEvents

		oInterEvents = INV.InvApp.CommandManager.CreateInteractionEvents
		oInterEvents.InteractionDisabled = False
		MouseEvents = oInterEvents.MouseEvents

		oInterEvents.Start()
		' DoEvents lets the click event fire during this loop.
		Do Until klickpoint = True
			System.Windows.Forms.Application.DoEvents()
		Loop
		oInterEvents.Stop()

		Click = True
		MouseEvents = Nothing


	End Function
	Private Sub MouseEvents_OnMouseClick(ByVal Button As Inventor.MouseButtonEnum, ByVal ShiftKeys As Inventor.ShiftStateEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles MouseEvents.OnMouseClick
		opoint = ModelPosition
		klickpoint = True
	End Sub

End Class
