' Stand-in host: the window that does Inventor's part (Inventor is not available here): ribbon, documents, selection, point clicks, macro.
Imports System.Globalization
Imports System.IO

Public Class HostForm
	Inherits Form

	Private ReadOnly app As Inventor.Application
	Private ReadOnly addIn As Inventor.ApplicationAddInServer
	Private ReadOnly macro As List(Of String)
	Private ReadOnly savePath As String
	Private ReadOnly exitAfter As Boolean
	Private ReadOnly ribbonView As New TabControl With {.Dock = DockStyle.Top, .Height = 250}
	Private ReadOnly docList As New ListBox With {.Dock = DockStyle.Top, .Height = 110, .IntegralHeight = False}
	Private ReadOnly objList As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended, .HorizontalScrollbar = True, .IntegralHeight = False}
	Private ReadOnly docText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 9)}
	Private ReadOnly clickPanel As New Panel With {.Dock = DockStyle.Bottom, .Height = 180, .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle}
	Private ReadOnly pointBox As New TextBox With {.Width = 120, .Text = "0,0"}
	Private ReadOnly poll As New Timer With {.Interval = 250}
	Private busy, updating As Boolean

	''' <summary>A list entry: the object and the line that names it.</summary>
	Private Class Entry
		Public ReadOnly Obj As Object, Text As String
		Public Sub New(obj As Object, text As String)
			Me.Obj = obj : Me.Text = text
		End Sub
		Public Overrides Function ToString() As String
			Return Text
		End Function
	End Class

	Public Sub New(app As Inventor.Application, addIn As Inventor.ApplicationAddInServer, macro As List(Of String), savePath As String, exitAfter As Boolean)
		Me.app = app : Me.addIn = addIn : Me.macro = macro : Me.savePath = savePath : Me.exitAfter = exitAfter
		Text = "Inventor stand-in host (version " & app.SoftwareVersion.Major & ")"
		Size = New Size(1200, 850)

		Dim left As New Panel With {.Dock = DockStyle.Left, .Width = 380}
		left.Controls.Add(objList)
		left.Controls.Add(New Label With {.Text = "Selectable objects (selection = SelectSet)", .Dock = DockStyle.Top})
		left.Controls.Add(docList)
		left.Controls.Add(New Label With {.Text = "Open documents (selection = active document)", .Dock = DockStyle.Top})

		Dim pointBar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
		Dim pointButton As New Button With {.Text = "Click point", .AutoSize = True}
		pointBar.Controls.Add(New Label With {.Text = "Point x,y (cm):", .AutoSize = True, .Margin = New Padding(3, 8, 3, 0)})
		pointBar.Controls.Add(pointBox)
		pointBar.Controls.Add(pointButton)

		Dim toolbar As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
		toolbar.Items.Add("Save as text...", Nothing, AddressOf SaveAsText)

		Controls.Add(docText)
		Controls.Add(clickPanel)
		Controls.Add(pointBar)
		Controls.Add(left)
		Controls.Add(ribbonView)
		Controls.Add(toolbar)

		AddHandler docList.SelectedIndexChanged, AddressOf DocumentChosen
		AddHandler objList.SelectedIndexChanged, AddressOf ObjectsChosen
		AddHandler clickPanel.MouseClick, Sub(s, e) ClickAt(e.X / 10, (clickPanel.ClientSize.Height - e.Y) / 10)
		AddHandler clickPanel.Paint, Sub(s, e) e.Graphics.DrawString("Click a point here when the add-in asks for one (x = pixel/10 cm, y up)" &
			If(app.CommandManager.ActiveInteraction Is Nothing, "", ": waiting for a click"), Font, Brushes.Black, 4, 4)
		AddHandler pointButton.Click, AddressOf PointTyped
		' the panel shows whether an interaction waits for a click (the add-in loops on DoEvents meanwhile)
		AddHandler poll.Tick, Sub()
								  Dim waiting As Boolean = app.CommandManager.ActiveInteraction IsNot Nothing
								  If (clickPanel.BackColor = Color.LightYellow) <> waiting Then
									  clickPanel.BackColor = If(waiting, Color.LightYellow, Color.White)
									  clickPanel.Invalidate()
								  End If
							  End Sub
		poll.Start()
		RefreshView()
	End Sub

	''' <summary>Runs the macro (control-definition names from the command line) once the message loop runs.</summary>
	Protected Overrides Sub OnShown(e As EventArgs)
		MyBase.OnShown(e)
		For Each name As String In macro
			Dim def As Inventor.ButtonDefinition = Nothing
			Try
				def = app.CommandManager.ControlDefinitions.Item(name)
				If def Is Nothing Then Throw New ArgumentException("no control definition named " & name)
			Catch ex As Exception
				Fail("run " & name, ex)
			End Try
			If def IsNot Nothing Then RunCommand(def)
			RefreshView()
		Next
		If savePath IsNot Nothing Then SaveText(savePath)
		If exitAfter Then Close()
	End Sub

	Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
		poll.Stop()
		Try
			addIn.Deactivate()
			Say("deactivated")
		Catch ex As Exception
			Fail("deactivate", ex)
		End Try
		MyBase.OnFormClosing(e)
	End Sub

	Private Sub RunCommand(def As Inventor.ButtonDefinition)
		' While a command runs, for example one waiting for a point, any further command is
		' dropped here. Inventor instead ends the running interaction and starts the new command.
		If busy Then Return ' a command is still running (e.g. waiting for a point)
		busy = True
		Say("run " & def.InternalName)
		Try
			def.Execute()
		Catch ex As Exception
			Fail("run " & def.InternalName, ex)
		Finally
			busy = False
		End Try
	End Sub

	''' <summary>Runs a command clicked in the ribbon once the click is over (the menu has closed), then rebuilds the view.</summary>
	Private Sub ClickCommand(def As Inventor.ButtonDefinition)
		BeginInvoke(New MethodInvoker(Sub()
											  RunCommand(def)
											  RefreshView()
										  End Sub))
	End Sub

	Private Sub RefreshView()
		If IsDisposed Then Return
		updating = True
		Dim page As Integer = ribbonView.SelectedIndex
		For Each old As TabPage In ribbonView.TabPages
			old.Dispose()
		Next
		ribbonView.TabPages.Clear()
		' Only the Part and Drawing ribbons are shown here. Inventor has further ribbons, such as
		' Assembly and the one used when no document is open.
		For Each name As String In {"Part", "Drawing"}
			ribbonView.TabPages.Add(RibbonPage(name))
		Next
		If page >= 0 Then ribbonView.SelectedIndex = page
		docList.Items.Clear()
		For Each doc As Inventor.Document In app.Documents
			docList.Items.Add(New Entry(doc, doc.DisplayName))
			If doc Is app.ActiveDocument Then docList.SelectedIndex = docList.Items.Count - 1
		Next
		ShowActiveDocument()
		updating = False
	End Sub

	''' <summary>One page per ribbon: each panel of its tabs as a group box with its buttons and popups.</summary>
	Private Function RibbonPage(name As String) As TabPage
		Dim page As New TabPage(name)
		Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
		page.Controls.Add(flow)
		Dim ribbon As Inventor.Ribbon = app.UserInterfaceManager.Ribbons.Item(name)
		For Each tab As Inventor.RibbonTab In ribbon.RibbonTabs
			For Each panel As Inventor.RibbonPanel In tab.RibbonPanels
				Dim strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .Location = New Point(4, 18), .BackColor = SystemColors.Control}
				For Each control As Inventor.CommandControl In panel.CommandControls
					strip.Items.Add(ControlItem(control))
				Next
				Dim box As New GroupBox With {.Text = tab.DisplayName & ": " & panel.DisplayName, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
				box.Controls.Add(strip)
				flow.Controls.Add(box)
			Next
		Next
		Return page
	End Function

	''' <summary>A button, or a popup as a drop-down listing its child definitions.</summary>
	Private Function ControlItem(control As Inventor.CommandControl) As ToolStripItem
		Dim def As Inventor.ButtonDefinition = control.ControlDefinition
		Dim item As ToolStripItem
		If control.ControlType = Inventor.CommandControlTypeEnum.kPopupControl Then
			Dim drop As New ToolStripDropDownButton(def.DisplayName)
			For Each child As Inventor.ButtonDefinition In control.ChildDefinitions
				drop.DropDownItems.Add(New ToolStripMenuItem(child.DisplayName, Nothing, Sub() ClickCommand(child)) With {.ToolTipText = child.ToolTipText})
			Next
			item = drop
		Else
			item = New ToolStripButton(def.DisplayName, Nothing, Sub() ClickCommand(def))
		End If
		item.ToolTipText = def.ToolTipText
		item.TextAlign = ContentAlignment.MiddleLeft
		Return item
	End Function

	Private Sub ShowActiveDocument()
		Dim doc As Inventor.Document = app.ActiveDocument
		objList.Items.Clear()
		If doc Is Nothing Then
			docText.Text = ""
			Return
		End If
		Try
			docText.Text = doc.ToText().Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
			For Each obj As Object In doc.SelectableObjects()
				objList.Items.Add(New Entry(obj, Inventor.Document.Describe(obj)))
			Next
			For i As Integer = 1 To doc.SelectSet.Count
				For k As Integer = 0 To objList.Items.Count - 1
					If CType(objList.Items(k), Entry).Obj Is doc.SelectSet.Item(i) Then objList.SetSelected(k, True)
				Next
			Next
		Catch ex As Exception
			docText.Text = ex.ToString()
		End Try
	End Sub

	Private Sub DocumentChosen(sender As Object, e As EventArgs)
		If updating OrElse docList.SelectedItem Is Nothing Then Return
		app.ActiveDocument = CType(docList.SelectedItem, Entry).Obj
		updating = True
		ShowActiveDocument()
		updating = False
	End Sub

	Private Sub ObjectsChosen(sender As Object, e As EventArgs)
		If updating OrElse app.ActiveDocument Is Nothing Then Return
		app.ActiveDocument.SelectSet.Clear()
		For Each entry As Entry In objList.SelectedItems
			app.ActiveDocument.SelectSet.Select(entry.Obj)
		Next
	End Sub

	''' <summary>A click at model position (x, y) in cm, handed to the interaction the add-in started.</summary>
	Private Sub ClickAt(x As Double, y As Double)
		Dim interaction As Inventor.InteractionEvents = app.CommandManager.ActiveInteraction
		If interaction Is Nothing Then Return
		Say("click " & x.ToString(CultureInfo.InvariantCulture) & "," & y.ToString(CultureInfo.InvariantCulture))
		interaction.MouseEvents.Click(x, y)
		If Not busy Then RefreshView()
	End Sub

	Private Sub PointTyped(sender As Object, e As EventArgs)
		Dim parts As String() = pointBox.Text.Split(New Char() {","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
		Dim x, y As Double
		If parts.Length = 2 AndAlso Double.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso
			Double.TryParse(parts(1), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then ClickAt(x, y)
	End Sub

	Private Sub SaveAsText(sender As Object, e As EventArgs)
		Using dialog As New SaveFileDialog With {.Filter = "Text (*.txt)|*.txt|All files|*.*"}
			If dialog.ShowDialog(Me) = DialogResult.OK Then SaveText(dialog.FileName)
		End Using
	End Sub

	Private Sub SaveText(path As String)
		If app.ActiveDocument Is Nothing Then
			Say("error save: no active document")
			Return
		End If
		File.WriteAllText(path, app.ActiveDocument.ToText())
		Say("saved " & path)
	End Sub
End Class
