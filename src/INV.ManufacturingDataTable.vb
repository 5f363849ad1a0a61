' Builds a gear's manufacturing data table in an Inventor drawing and keeps track of text boxes
' placed on the sheet. SetProdProperty makes sure a drawing document is active and picks a
' template, either from a dialog or the standard one. It takes the placement point from a user
' click or the origin and passes all of it to MakeTable. Setprop and Getprop write and read custom
' document properties in one fixed property set. The reference-key helpers store keys of a text
' box and its parent as string attributes in the sheet's AttribNameGALBEDORProp set and later bind
' them back to objects, while an Ende attribute in the same set acts as a flag read by
' GetEndAttrib.
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Module INV
#Region "Produktdaten"


    ''' <summary>
    ''' Finds the centre (u, v) of a circle of radius r through both ends of the constructed
    ''' involute. Subtracting the two circle equations gives a straight line for the centre, and
    ''' substituting that line into the first circle gives a quadratic in u. The result lands in
    ''' array(0) and array(1), so the caller must pass an array with at least two elements.
    ''' </summary>
    Private Sub GetMittelpunkt(ByRef array() As Double)
        'Mittelpunkt bestimmen
        Dim r As Double = gear.rho_ao * gear.m

        'Zuerst alles in X positiv umrechnen (um die Inventor-Geometrie zu bekommen):
        Dim X1 As Double = gear.StartKonstruierteEvolvente.x * -1.0
        ' X is negated for both points, so the centre comes out in this mirrored frame rather than
        ' in the gear's own coordinates.
        Dim Y1 As Double = gear.StartKonstruierteEvolvente.y
        Dim X2 As Double = gear.EndeKonstruierteEvolvente.x * -1.0
        Dim Y2 As Double = gear.EndeKonstruierteEvolvente.y

        Dim X1sq As Double = X1 ^ 2
        Dim Y1sq As Double = Y1 ^ 2
        Dim X2sq As Double = X2 ^ 2
        Dim Y2sq As Double = Y2 ^ 2
        'Quadratische Ergänzung
        Dim M1 As Double = X1sq + Y1sq - X2sq - Y2sq
        ' The subtracted circle equations reduce to M1 + M2*u - M3*v = 0. Every later step divides
        ' by M3, so the two points must have different Y values.
        Dim M2 As Double = -2 * X1 + 2 * X2
        Dim M3 As Double = 2 * Y1 - 2 * Y2

        ' Pq, Qq and Rq are the coefficients of the quadratic in u after v = M1/M3 + (M2/M3)*u is
        ' put into (u-X1)^2 + (v-Y1)^2 = r^2. Dividing by Pq makes it monic, giving u^2 + p*u + q
        ' = 0.
        Dim Pq As Double = 1 + M2 / M3 * (M2 / M3)
        Dim Qq As Double = -2 * X1 - 2 * Y1 * (M2 / M3) + 2 * (M1 / M3) * (M2 / M3)
        Dim Rq As Double = X1sq + Y1sq - 2 * Y1 * (M1 / M3) + M1 / M3 * (M1 / M3) - r * r
        Dim p As Double = Qq / Pq
        Dim q As Double = Rq / Pq
        ' Only the root with the minus sign is taken, which is the centre with the smaller u of
        ' the two candidates. If r is too small to reach both points, the value under the root is
        ' negative and Math.Sqrt returns NaN.
        Dim u As Double = -(p / 2) - Math.Sqrt(p / 2 * (p / 2) - q)               'P/Q-Formel

        ' Example: mirrored points (0,0) and (2,2) with r = 2 give M1 = -8, M2 = 4, M3 = -4, then
        ' p = -2 and q = 0. So u = 1 - 1 = 0 and v = 2, and the centre (0,2) lies 2 from both
        ' points. The other root would have given (2,0).
        Dim v As Double = M1 / M3 + M2 * u / M3

        array(0) = u
        array(1) = v

    End Sub

    ''' <summary>
    ''' type selects which templates XML offers and is passed on to MakeTable. Every path after
    ''' DeactivateProjectObjectsAsConstructionGeometry calls
    ''' ResetProjectObjectsAsConstructionGeometry again. Both document references are released after
    ''' the Try, whatever the outcome.
    ''' </summary>
    Public Sub SetProdProperty(ByRef type As Integer)
        'Abfrage, ob Document offen
        Dim MyDraw As Inventor.DrawingDocument = Nothing
        Dim MyDraw2 As Inventor.DrawingDocument = Nothing
        Try
            ' prodDataCounter is set back to 0 at the start of each call.
            prodDataCounter = 0
            Dim pathname As String
            Dim scala, length As Double
            Dim doppelklick As Boolean

            ' Without a running Inventor instance nothing can be drawn, so the call ends with a
            ' message before any state is changed.
            If Not InvApp Is Nothing Then
                InvApp.Visible = True
            Else
                MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
                Exit Sub
            End If

            'Abfrage, ob Document offen
            If Not InvApp.ActiveDocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject Then
                Try
                    ' When the active document is not a drawing, a new visible drawing is created
                    ' from Inventor's default drawing template. If that fails, the call stops with
                    ' the same message as a missing application.
                    MyDraw = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kDrawingDocumentObject, _
                                                  InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kDrawingDocumentObject), True)
                Catch ex As Exception
                    MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
                    Exit Sub
                End Try
            Else
                MyDraw = InvApp.ActiveDocument
            End If

            ' Called only once a drawing exists, which is why the early exits above need no
            ' matching reset.
            DeactivateProjectObjectsAsConstructionGeometry()

            If (Not MyDraw Is Nothing) Then
                ' The dialog appears only when the options flag is False and
                ' showManufactoringdataDialog is True. Cancelling ends without placing a table,
                ' after the sketch option is reset; the releases below still run.
                If Not bManufactoringDataOptions And showManufactoringdataDialog Then
                    Dim frmMan As New FrmManufactoringdata With {.TopMost = True}
                    frmMan.SetTemplates(XML.GetTemplateFiles(type))
                    If frmMan.ShowDialog() = DialogResult.OK Then
                        pathname = frmMan.GetSelectedTemplateFileName
                        frmMan.Dispose()
                    Else
                        frmMan.Dispose()
                        ResetProjectObjectsAsConstructionGeometry()
                        Exit Try
                    End If
                Else
                    pathname = XML.GetStandardTemplateFile(type)
                End If

                ' ActiveDocument is read again after the optional dialog, so the table goes into
                ' whatever drawing is active at that moment.
                MyDraw2 = InvApp.ActiveDocument
                scala = 2
                length = 40
                ' A double click by the user supplies the insertion point from opoint; otherwise
                ' the table is anchored at the sheet origin (0,0).
                doppelklick = Userklick()
                Dim ptref As Inventor.Point2d
                If doppelklick Then
                    ptref = InvApp.TransientGeometry.CreatePoint2d(opoint.X, opoint.Y)
                Else
                    ptref = InvApp.TransientGeometry.CreatePoint2d(0, 0)
                End If

                MakeTable(MyDraw2, ptref, type, pathname)


            End If

            ResetProjectObjectsAsConstructionGeometry()
        Catch ex As Exception
            ' An exception also fills VB's Err object, so its description is shown once and then
            ' cleared.
            If Not Err.Number = 0 Then
                MsgBox(Err.Description, , msgboxHeadline)
                Err.Clear()
            End If
            ResetProjectObjectsAsConstructionGeometry()
        End Try

        ' Runs after both the normal and the error path, including the cancelled dialog that
        ' leaves through Exit Try.
        If Not MyDraw2 Is Nothing Then
            Marshal.ReleaseComObject(MyDraw2)
            MyDraw2 = Nothing
        End If
        If Not MyDraw Is Nothing Then
            Marshal.ReleaseComObject(MyDraw)
            MyDraw = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes propvalue under name in the property set fetched by the fixed identifier and returns
    ''' True only if reading it back gives the same value. Under On Error Resume Next, a property
    ''' that does not exist yet makes the write fail silently, and the Add call then creates it.
    ''' </summary>
    Private Function Setprop(ByRef name As String, ByRef propvalue As Object, ByRef drawing As Object) As Boolean
        Dim istGesetzt As String = ""
        Dim bGesetzt As Boolean
        Dim oPropertySets As Inventor.PropertySets
        Dim oPropertySet As Inventor.PropertySet

        On Error Resume Next

        bGesetzt = False

        oPropertySets = drawing.PropertySets
        oPropertySet = oPropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")
        ' If this write or the following read fails, execution simply continues and istGesetzt
        ' keeps its initial value, so the comparison below decides whether Add is tried.
        oPropertySet(name).Value = propvalue


        istGesetzt = oPropertySet(name).Value

        'Testen auf richtigen Wert
        If Not (istGesetzt = propvalue) Then
            'Eigenschaft anlegen
            oPropertySet.Add(propvalue, name)
        End If

        ' True only when the property now reads back the value; a failed read leaves False.
        bGesetzt = (oPropertySet(name).Value = propvalue)

        ' Error trapping is switched off before the cleanup, so a failure while releasing raises a
        ' normal exception to the caller.
        On Error GoTo 0

        ' Every property set and every property reached through Item(i) is released before the
        ' references are dropped. The loops start at 1 because these collections are 1-based.
        If Not oPropertySets Is Nothing Then
            For i As Integer = 1 To oPropertySets.Count
                If Not oPropertySets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oPropertySets.Item(i))
                End If
            Next
            oPropertySets = Nothing
        End If

        If Not oPropertySet Is Nothing Then
            For i As Integer = 1 To oPropertySet.Count
                If Not oPropertySet.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oPropertySet.Item(i))
                End If
            Next
            oPropertySet = Nothing
        End If

        Return bGesetzt
    End Function

    'Gets a Propertyvalue
    'returns a blank if unsuccessfull
    Private Function Getprop(ByRef name As String, ByRef drawing As Object) As String
        ' Returns the value of the named custom property, or a single space when the property is
        ' missing or cannot be read. Errors never reach the caller because of On Error Resume
        ' Next.
        Dim oPropertySets As Inventor.PropertySets = Nothing
        Dim oPropertySet As Inventor.PropertySet = Nothing

        On Error Resume Next

        oPropertySets = drawing.PropertySets
        oPropertySet = oPropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")

        Getprop = oPropertySet(name).Value

        ' A missing property leaves Getprop as Nothing after the failed read, and this turns that
        ' into " ".
        If Getprop = Nothing Then
            Getprop = " "
        End If

        If Not oPropertySets Is Nothing Then
            For i As Integer = 1 To oPropertySets.Count
                If Not oPropertySets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oPropertySets.Item(i))
                End If
            Next
            oPropertySets = Nothing
        End If

        If Not oPropertySet Is Nothing Then
            For i As Integer = 1 To oPropertySet.Count
                If Not oPropertySet.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oPropertySet.Item(i))
                End If
            Next
            oPropertySet = Nothing
        End If
    End Function

    ''' <summary>
    ''' Stores the text box's reference key as a string attribute named notename in the set
    ''' AttribNameGALBEDORProp on the active sheet. An existing entry is overwritten.
    ''' </summary>
    Private Sub SetReferenceKeyFromText(ByRef oTextbox As Inventor.TextBox, ByRef notename As String)
        'Funktion, die einen "ReferenceKey" auf eine Textbox setzt (Textbox kann sich an beliebbiger Postion auf dem Blatt befinden
        ' Die Textbox sollte nicht zum Symbol anderer Zeichenelemente gehören (Segmente, Ansichten ... sonst geht es schief ! )
        Dim oDrawDoc As Inventor.DrawingDocument = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttribSet As Inventor.AttributeSet = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        Dim lContext As Integer
        Dim context() As Byte
        Dim refKeyStr As String

        ' The one-byte array is only a starting buffer; GetReferenceKey fills context with the
        ' real key bytes.
        context = New Byte(0) {}

        On Error GoTo AttrErr
        oDrawDoc = InvApp.ActiveDocument

        ' A key context is created first because GetReferenceKey needs one to produce the key.
        lContext = oDrawDoc.ReferenceKeyManager.CreateKeyContext
        oTextbox.GetReferenceKey(context, lContext)

        'Convert to a string
        refKeyStr = oDrawDoc.ReferenceKeyManager.KeyToString(context)

        'Sketch speichern:
        oAttribSets = oDrawDoc.ActiveSheet.AttributeSets
        ' Existing entries are updated in place. A missing set is created together with the entry
        ' and the parent key.
        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)
                oAttrib.Value = refKeyStr
            Else
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Add(notename, ValueTypeEnum.kStringType, refKeyStr)
            End If
        Else
            ' The parent's key is stored as GALBEDORSketch only when the set is created here, so later
            ' calls never refresh it.
            oAttribSet = oAttribSets.Add("AttribNameGALBEDORProp", False)
            oAttrib = oAttribSet.Add(notename, ValueTypeEnum.kStringType, refKeyStr)

            'Get a reference key to the parent of the object, store it.
            lContext = oDrawDoc.ReferenceKeyManager.CreateKeyContext
            oTextbox.Parent.GetReferenceKey(context, lContext)
            refKeyStr = oDrawDoc.ReferenceKeyManager.KeyToString(context)
            oAttrib = oAttribSet.Add("GALBEDORSketch", ValueTypeEnum.kStringType, refKeyStr)
        End If
' Normal completion also passes this label, so a message appears only when Err.Number shows an
' error.
AttrErr:
        If Not Err.Number = 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            Err.Clear()
        End If
        If Not oDrawDoc Is Nothing Then
            Marshal.ReleaseComObject(oDrawDoc)
            oDrawDoc = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            For i As Integer = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
        If Not oAttribSet Is Nothing Then
            For i As Integer = 1 To oAttribSet.Count
                If Not oAttribSet.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSet.Item(i))
                End If
            Next
            oAttribSet = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Looks up the key string stored under notename, turns it back into a key and binds it to an
    ''' object returned through oTextbox. The result is False when the set or the entry does not
    ''' exist, and also when the bind leaves oTextbox as Nothing.
    ''' </summary>
    Private Function GetReferenceKeyFromText(ByRef oTextbox As Inventor.TextBox, ByRef notename As String) As Boolean
        'Funktion, die eine Textbox mit Hilfe eines "ReferenceKeys" findet
        Dim oDrawDoc As Inventor.DrawingDocument = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        Dim lContext As Integer
        Dim context() As Byte

        context = New Byte(0) {}

        On Error GoTo AttrErr

        'Default Rückgabewert
        GetReferenceKeyFromText = False

        oDrawDoc = InvApp.ActiveDocument
        oAttribSets = oDrawDoc.ActiveSheet.AttributeSets
        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)
                Dim refKeyStr As String = oAttrib.Value

                ' StringToKey reverses the KeyToString call made when the entry was stored,
                ' putting the key bytes back into context.
                oDrawDoc.ReferenceKeyManager.StringToKey(refKeyStr, context)

                ' A failing bind is suppressed here, so it produces no message box. Only the state
                ' of oTextbox afterwards decides the result.
                On Error Resume Next
                oTextbox = oDrawDoc.ReferenceKeyManager.BindKeyToObject(context, lContext)
                On Error GoTo AttrErr
                If oTextbox Is Nothing Then
                    GetReferenceKeyFromText = False
                Else
                    GetReferenceKeyFromText = True
                End If
            End If
        End If

' Reached on success as well. Here the message names the entry, so the user can see which text box
' could not be found.
AttrErr:
        If Not Err.Number = 0 Then
            MsgBox("Fehler in Modul GetReferenceKeyFromText bei " & notename & "  " & Err.Description, , msgboxHeadline)
            Err.Clear()
        End If
        If Not oDrawDoc Is Nothing Then
            Marshal.ReleaseComObject(oDrawDoc)
            oDrawDoc = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            For i As Integer = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the bound object untyped. With notename GALBEDORSketch it yields the key saved for the
    ''' text box's parent. A failed bind goes to AttrErr, shows a message and returns False.
    ''' </summary>
    Private Function GetSketchReference(ByRef oSketch As Object, ByRef notename As String) As Boolean
        'Funktion, die einen eine Zeichnungsskizze als Object zurück gibt
        Dim oDrawDoc As Inventor.DrawingDocument = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        Dim lContext As Integer
        Dim context() As Byte

        ' Unlike GetReferenceKeyFromText, this function does not suppress bind errors, so any
        ' failure is reported by message.
        context = New Byte(0) {}

        'Default Rückgabewert
        GetSketchReference = False

        On Error GoTo AttrErr
        oDrawDoc = InvApp.ActiveDocument
        oAttribSets = oDrawDoc.ActiveSheet.AttributeSets
        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed(notename) Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item(notename)
                Dim refKeyStr As String = oAttrib.Value

                oDrawDoc.ReferenceKeyManager.StringToKey(refKeyStr, context)

                oSketch = oDrawDoc.ReferenceKeyManager.BindKeyToObject(context, lContext)

                ' Set only after BindKeyToObject returned, so True means an object was bound for
                ' the stored key.
                GetSketchReference = True
            End If
        End If

AttrErr:
        If Not Err.Number = 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            Err.Clear()
        End If
        If Not oDrawDoc Is Nothing Then
            Marshal.ReleaseComObject(oDrawDoc)
            oDrawDoc = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            For i As Integer = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
    End Function
    ''' <summary>
    ''' True adds the Ende marker. False deletes the whole AttribNameGALBEDORProp set, including every
    ''' stored reference key and GALBEDORSketch. Nothing happens while the set does not exist.
    ''' </summary>
    Private Sub SetEndAttrib(ByRef gesetzt As Boolean)
        'Parameter = Ende gesetzt / nicht gesetzt

        Dim oDrawDoc As Inventor.DrawingDocument = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        On Error GoTo AttrErr
        ' Works on the active sheet of the active document, the same place where
        ' SetReferenceKeyFromText stores its entries.
        oDrawDoc = InvApp.ActiveDocument
        oAttribSets = oDrawDoc.ActiveSheet.AttributeSets
        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then
            If gesetzt = True Then
                'Attribut überschreiben
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Add("Ende", ValueTypeEnum.kStringType, "Ende")
            Else
                'Attribut löschen
                oAttribSets.Item("AttribNameGALBEDORProp").Delete()
            End If
        End If
AttrErr:
        If Not Err.Number = 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            Err.Clear()
        End If

        ' COM references are released on the success and the error path alike.
        If Not oDrawDoc Is Nothing Then
            Marshal.ReleaseComObject(oDrawDoc)
            oDrawDoc = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            For i As Integer = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the AttribNameGALBEDORProp set exists on the active sheet, contains
    ''' an Ende entry and that entry holds the text "Ende", as written by SetEndAttrib(True). Any
    ''' error shows a message and leaves the result False.
    ''' </summary>
    Private Function GetEndAttrib() As Boolean
        'kein Parameter, Rückgabewert ist, ob das Attribut schon gesetzt ist
        Dim oDrawDoc As Inventor.DrawingDocument = Nothing
        Dim oAttribSets As Inventor.AttributeSets = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing

        On Error GoTo AttrErr

        'Default-Rückgabewert
        GetEndAttrib = False

        oDrawDoc = InvApp.ActiveDocument
        oAttribSets = oDrawDoc.ActiveSheet.AttributeSets
        If oAttribSets.NameIsUsed("AttribNameGALBEDORProp") Then
            If oAttribSets.Item("AttribNameGALBEDORProp").NameIsUsed("Ende") Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDORProp").Item("Ende")
                ' The value is compared as well, so an Ende entry with any other content counts as
                ' not set.
                If oAttrib.Value = "Ende" Then
                    GetEndAttrib = True
                End If
            End If
        End If
AttrErr:
        If Not Err.Number = 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            Err.Clear()
        End If

        If Not oDrawDoc Is Nothing Then
            Marshal.ReleaseComObject(oDrawDoc)
            oDrawDoc = Nothing
        End If
        If Not oAttrib Is Nothing Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If
        If Not oAttribSets Is Nothing Then
            For i As Integer = 1 To oAttribSets.Count
                If Not oAttribSets.Item(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAttribSets.Item(i))
                End If
            Next
            oAttribSets = Nothing
        End If
    End Function

#End Region

End Module
