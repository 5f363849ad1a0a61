' Declares the Inventor add-in server class, registered with COM under a fixed GUID and ProgID so
' Inventor can load it, along with the shared state it keeps: individually named button
' definitions whose events can be handled, a ribbon tab, ribbon panels, an object collection and
' an array of further button definitions.
#Region "Import"
Imports Inventor
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports stdole
#End Region

Namespace obtevan
	<GuidAttribute("6DF5AFA8-67CE-4BED-9891-1E99240D063D"), _
		ProgIdAttribute("obtevan.obtevan")> _
	Partial Public Class obtevan
		Implements Inventor.ApplicationAddInServer

#Region "Variablen"

		''' <summary>
		''' WithEvents lets Handles clauses bind to each button's events; assigning a new
		''' ButtonDefinition to a field moves those handlers to it, and assigning Nothing detaches
		''' them.
		''' </summary>
		WithEvents oButtonDefinition1 As ButtonDefinition
		WithEvents oButtonDefinition2 As ButtonDefinition
		WithEvents oButtonDefinition3 As ButtonDefinition
		WithEvents oButtonDefinition4 As ButtonDefinition
		WithEvents oButtonDefinition5 As ButtonDefinition
		WithEvents oButtonDefinition6 As ButtonDefinition
		WithEvents oButtonDefinition7 As ButtonDefinition
		WithEvents oButtonDefinition8 As ButtonDefinition
		WithEvents oButtonDefinition9 As ButtonDefinition
		WithEvents oButtonDefinition10 As ButtonDefinition
		WithEvents oButtonDefinition11 As ButtonDefinition
		WithEvents oButtonDefinition12 As ButtonDefinition
		WithEvents oButtonDefinition13 As ButtonDefinition
		WithEvents oButtonDefinition14 As ButtonDefinition
		WithEvents oButtonDefinition15 As ButtonDefinition
		WithEvents oButtonDefinition16 As ButtonDefinition
		WithEvents oButtonDefinition17 As ButtonDefinition
		WithEvents oButtonDefinition18 As ButtonDefinition
		WithEvents oButtonDefinition19 As ButtonDefinition
		WithEvents oButtonDefinition20 As ButtonDefinition
		WithEvents oButtonDefinition21 As ButtonDefinition
		WithEvents oButtonDefinition22 As ButtonDefinition
		WithEvents oButtonDefinition23 As ButtonDefinition
		WithEvents oButtonDefinition24 As ButtonDefinition
		WithEvents oButtonDefinition25 As ButtonDefinition
		WithEvents oButtonDefinition28 As ButtonDefinition
		WithEvents oButtonDefinition29 As ButtonDefinition
		WithEvents oButtonDefinition30 As ButtonDefinition
		WithEvents oButtonDefinition31 As ButtonDefinition
		WithEvents oButtonDefinition32 As ButtonDefinition
		WithEvents oButtonDefinition33 As ButtonDefinition
		WithEvents oButtonDefinition34 As ButtonDefinition
		WithEvents oButtonDefinition35 As ButtonDefinition
		WithEvents oButtonDefinition36 As ButtonDefinition
		WithEvents oButtonDefinition37 As ButtonDefinition
		WithEvents oButtonDefinition38 As ButtonDefinition
		WithEvents oButtonDefinition39 As ButtonDefinition
		WithEvents oButtonDefinition40 As ButtonDefinition
		WithEvents oButtonDefinition41 As ButtonDefinition
		WithEvents oButtonDefinition42 As ButtonDefinition

		Dim objRibbonTab As RibbonTab
		''' <summary>
		''' An upper bound of 3 gives four panels, indices 0 through 3.
		''' </summary>
		Dim objRibbonPanel(3) As RibbonPanel
		Dim objCol As ObjectCollection
		''' <summary>
		''' Upper bound 14 gives fifteen slots, 0 through 14; these are not WithEvents, so a button
		''' held only here cannot raise Handles-bound events.
		''' </summary>
		Dim oButtonDefinition(14) As ButtonDefinition

#End Region
	End Class
End Namespace
