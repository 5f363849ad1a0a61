' Places text notes in Inventor sketches from document properties and saves or reloads calculation
' data as XML text kept in Inventor attributes. MakeCnote has two modes, chosen by GetEndAttrib.
' In drawing mode it creates fitted text boxes and tags each named one with a reference key. In
' attribute mode it finds those boxes by that key and rewrites their text. SavedatatoCAD writes an
' XML document into attribute GWJeA of set AttribNameGALBEDOR on one object, and LoaddataCAD
' collects every such attribute in the active part to pick one by calculation type. Each routine
' releases the COM objects it took before leaving.
Imports System.Runtime.InteropServices
Imports Inventor
Imports Inventor.ObjectTypeEnum
Imports System.Xml
Imports obtevan.Allgemeines

Partial Module INV
    '###################################################################################################################################
    'global benötigte Variablen
    '###################################################################################################################################
    Public opoint As Point
    ''' <summary>
    ''' MakeCnote adds one to this for each text box it places or rewrites.
    ''' </summary>
    Private prodDataCounter As Short

    Public Const INVver As Short = 28 'INV-Version
    Public Const INVverString As String = "2024" 'Präfix I-Logic profil 
    Public Const msgdebug As Boolean = False 'True=Meldungen sollen ausgegeben werden
    ''' <summary>
    ''' MakeCnote and LoaddataCAD reach the active document, selection and transient geometry
    ''' through this, so it must be set before either runs.
    ''' </summary>
    Public InvApp As Application
    Public klickpoint As Boolean
    Public INVversion As Short
    Public bUserdata As Boolean
    Public bfrmOffset As Boolean  'Überwacht, ob das Anwenderfenster frmoffset geöffnet ist
    Public abbruch As Boolean
    Public bAbout As Boolean
    Public bMessageGE As Boolean
    Public bManufactoringDataOptions As Boolean
    Public bOptions As Boolean
    Public auslauf1 As Double
    Public auslauf2 As Double
    Public fraeserRadius As Double
    Public auslaufAnfang As Boolean
    Public auslaufEnde As Boolean


    '###################################################################################################################################
    '###################################################################################################################################
    'Template Generierung in IV - Beschriftungssektion
    'Erzeugt einen Notiz aus Vorlagen und Platzhaltern (iParts)
    '###################################################################################################################################
    '###################################################################################################################################
    Private Sub MakeCnote(ByRef oSketch As Object, ByRef posx As Double, ByRef posy As Double, ByRef notename As String,
                          ByRef notetext As String, ByRef userstyle As Boolean, ByRef texth As Double, ByRef vert As Boolean,
                          ByRef bold As Boolean, ByRef italic As Boolean, ByRef underlined As Boolean,
                          ByRef fontname As String, ByRef fontcolor As Color)

        Dim oTG As TransientGeometry = Nothing
        Dim oTB As TextBox = Nothing

        ' Any error shows a message naming notename, then releases oTG and oTB. Nothing is
        ' rethrown, so the caller continues as if the note had been made.
        On Error GoTo fehler

        ' An empty text is replaced by two spaces, so an unnamed note is never placed with an
        ' empty string.
        If notetext = "" Then notetext = "  "
        If userstyle Then
            ' Booleans are concatenated as True/False, and texth is concatenated as text in the
            ' style override. A texth of 0 leaves the size to the style; the fitted height is
            ' read once the box is made.
            notetext = "<StyleOverride Font='" & fontname & "' Bold='" & bold &
                "' Italic='" & italic & "' Underline='" & underlined & If(texth = 0.0, "", "' FontSize='" & texth) & "'>" &
                notetext & "</StyleOverride>"
        End If

        ' Attribute mode: the boxes were placed earlier in drawing mode. Each named box is found
        ' again through the reference key stored under notename, and only its text changes.
        ' Unnamed notes and the Ende marker do nothing in this branch.
        If GetEndAttrib() = True Then   'Modus Attribut für Rück- und flachprofildokument

            If notename <> "" AndAlso notename <> "Ende" Then
                ' A True result is not enough on its own; oTB is still checked for Nothing before
                ' use.
                If GetReferenceKeyFromText(oTB, notename) Then
                    If oTB IsNot Nothing Then
                        InvApp.ActiveDocument.SelectSet.Select(oTB)
                        If userstyle Then

                            ' FittedTextHeight is read before the text is replaced, so the
                            ' existing box's height becomes the FontSize. Because texth is ByRef,
                            ' the caller also gets that height back.
                            If texth = 0.0 Then texth = oTB.FittedTextHeight

                            oTB.FormattedText = "<StyleOverride Font='" & fontname & "' Bold='" & bold &
                            "' Italic='" & italic & "' Underline='" & underlined & "' FontSize='" & texth & "'>" &
                            Getprop(notename, InvApp.ActiveDocument) & "</StyleOverride>"
                        Else
                            oTB.FormattedText = Getprop(notename, InvApp.ActiveDocument)

                            ' Without a style, the height is read after the rewrite and only
                            ' passed back through texth.
                            If texth = 0.0 Then texth = oTB.FittedTextHeight
                        End If
                        prodDataCounter += 1S
                    End If
                End If
            End If

        Else            'Modus Zeichnungsdokument
            oTG = InvApp.TransientGeometry

            If notename <> "" Then
                ' Ende places no text. It only calls SetEndAttrib(True), the flag that
                ' GetEndAttrib is tested against at the top.
                If notename = "Ende" Then
                    SetEndAttrib(True)
                Else
                    Dim notetext2 As String
                    If userstyle Then
                        ' Example: fontname Arial, bold True, italic and underlined False, texth
                        ' 0.35 gives <StyleOverride Font='Arial' Bold='True' Italic='False'
                        ' Underline='False' FontSize='0.35'> followed by the property value and
                        ' the closing tag.
                        notetext2 = "<StyleOverride Font='" & fontname & "' Bold='" & bold &
                    "' Italic='" & italic & "' Underline='" & underlined & If(texth = 0.0, "", "' FontSize='" & texth) & "'>" &
                    Getprop(notename, InvApp.ActiveDocument) & "</StyleOverride>"
                        oTB = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(posx, posy), notetext2)

                        If texth = 0.0 Then texth = oTB.FittedTextHeight
                    Else
                        oTB = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(posx, posy), Getprop(notename, InvApp.ActiveDocument))

                        If texth = 0.0 Then texth = oTB.FittedTextHeight
                    End If

                    ' The key is stored under notename so that attribute mode can find this box
                    ' again.
                    SetReferenceKeyFromText(oTB, notename)
                    prodDataCounter += 1S
                End If
            Else
                ' An unnamed note uses notetext, already wrapped at the top when userstyle is set.
                ' It gets no reference key, so attribute mode cannot find it later.
                oTB = oSketch.TextBoxes.AddFitted(oTG.CreatePoint2d(posx, posy), notetext)
                prodDataCounter += 1S
                ' Here the height is passed back only when a style was requested.
                If userstyle Then
                    If texth = 0.0 Then texth = oTB.FittedTextHeight
                End If

            End If
        End If

        ' Both COM references are released on the normal path; the error path below repeats this.
        If Not oTG Is Nothing Then
            Marshal.ReleaseComObject(oTG)
            oTG = Nothing
        End If
        If Not oTB Is Nothing Then
            Marshal.ReleaseComObject(oTB)
            oTB = Nothing
        End If

        Exit Sub

fehler:
        MsgBox("Fehler in Modul MakeCnote bei " & notename & "  " & Err.Description, MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
        If Not oTG Is Nothing Then
            Marshal.ReleaseComObject(oTG)
            oTG = Nothing
        End If
        If Not oTB Is Nothing Then
            Marshal.ReleaseComObject(oTB)
            oTB = Nothing
        End If
    End Sub

    '############################################################################################################
    'Die Übergabedaten werden als Anwendungsdaten gespeichert
    '############################################################################################################
    Public Sub SavedatatoCAD(ByRef InApp As Object, ByRef InvDoc As Object, ByRef InvFeat As Object, ByRef objXML As System.Xml.XmlDocument)

        Dim oAsets As AttributeSets = Nothing
        Dim oAset As AttributeSet = Nothing
        Dim oAtt As Attribute = Nothing
        ' On an error the message is shown and cleared, and control still reaches raus so the COM
        ' objects are released.
        On Error GoTo Fehler

        ' The whole XML document is stored as one string attribute, GWJeA in set AttribNameGALBEDOR.
        ' LoaddataCAD searches for these same names, so they must stay identical.
        oAsets = InvFeat.AttributeSets

        ' There are three cases: the set and attribute both exist, so the value is overwritten;
        ' only the set exists, so the attribute is added; neither exists, so both are created.
        If oAsets.NameIsUsed("AttribNameGALBEDOR") = True Then
            If oAsets("AttribNameGALBEDOR").NameIsUsed("GWJeA") Then
                oAtt = oAsets("AttribNameGALBEDOR").Item("GWJeA")
                ' Overwriting means each object holds at most one stored XML document; saving
                ' again replaces the earlier one.
                oAtt.Value = objXML.OuterXml
            Else
                oAset = oAsets.Item("AttribNameGALBEDOR")
                oAtt = oAset.Add("GWJeA", ValueTypeEnum.kStringType, objXML.OuterXml)
            End If
        Else
            oAset = oAsets.Add("AttribNameGALBEDOR", False)
            oAtt = oAset.Add("GWJeA", ValueTypeEnum.kStringType, objXML.OuterXml)
        End If

        ' Skips the error handler on success and goes straight to cleanup.
        GoTo raus

Fehler:
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
            Err.Clear()
        End If

raus:
        If Not oAsets Is Nothing Then
            Marshal.ReleaseComObject(oAsets)
            oAsets = Nothing
        End If
        If Not oAset Is Nothing Then
            Marshal.ReleaseComObject(oAset)
            oAset = Nothing
        End If
        If Not oAtt Is Nothing Then
            Marshal.ReleaseComObject(oAtt)
            oAtt = Nothing
        End If

    End Sub

    '############################################################################################################
    'Die Daten werden aus den Anwendungsdaten gelesen
    '############################################################################################################
    Public Function LoaddataCAD(ByRef calctype As String, Optional ByRef hstype As Short = 0, Optional ByRef FromDrawing As Boolean = False) As String
        ' Possible results: the chosen calculation's XML; "---" when nothing fits or the user
        ' declines; "BREAK" when several fit and the user confirms; "import" for Shaft; "" when
        ' there is no active document or it is not a part.
        Dim oAset As AttributeSet = Nothing
        Dim oAtt As Attribute = Nothing


        Dim oAdoc As Object = Nothing
        Dim oAsetsEnum As AttributeSetsEnumerator = Nothing
        Dim typeAttr As String
        Dim i, u As Short

        Dim berechnungen() As String
        Dim durchgaenge As Short

        On Error GoTo Fehler
        If Not InvApp Is Nothing Then
            InvApp.Visible = True
        End If

        oAdoc = InvApp.ActiveDocument
        LoaddataCAD = ""

        If Not oAdoc Is Nothing Then

            ' For Shaft with more than one selected object, "import" is returned at once and no
            ' attributes are read.
            If calctype = "Shaft" And oAdoc.SelectSet.Count > 1 Then ' Welle und mehr als 1 Einzelteil gewählt-----> Rohdaten-Import
                LoaddataCAD = "import"
                GoTo raus
            End If


            durchgaenge = 1
            ' Starts with berechnungen(1) as an empty slot. The first stored calculation is written into
            ' index 1, so the array is used 1-based.
            ReDim Preserve berechnungen(durchgaenge)

            ' Only part documents are searched; any other document type leaves the result as ""
            ' (or "import" for Shaft).
            If Not oAdoc Is Nothing And oAdoc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then

                ' Attribute sets are purged first, then searched.
                oAdoc.AttributeManager.PurgeAttributeSets()

                oAsetsEnum = oAdoc.AttributeManager.FindAttributeSets("AttribNameGALBEDOR")

                ' Each found set with a GWJeA item adds one string. durchgaenge ends one above the
                ' number found, so a value of 1 means nothing was stored.
                For Each oAset In oAsetsEnum
                    If oAset.NameIsUsed("GWJeA") Then
                        If Not oAset.Item("GWJeA") Is Nothing Then

                            ReDim Preserve berechnungen(durchgaenge)

                            oAtt = oAset.Item("GWJeA")

                            berechnungen(durchgaenge) = oAtt.Value
                            durchgaenge = durchgaenge + 1S

                        End If
                    End If
                Next

                If durchgaenge = 1 Then LoaddataCAD = "---"

                i = 0
                ' i counts stored calculations whose XML contains type="calctype" and, when hstype
                ' is not 0, also typ="hstype". Example: calctype GearPair and hstype 2 need both
                ' type="GearPair" and typ="2" in the same string.
                For u = 1 To UBound(berechnungen)
                    typeAttr = "type=" & Chr(34) & calctype & Chr(34)
                    If InStr(berechnungen(u), typeAttr) > 0 Then
                        If hstype <> 0 Then
                            Dim typAttr As String
                            typAttr = "typ=" & Chr(34) & hstype & Chr(34)
                            If InStr(berechnungen(u), typAttr) > 0 Then
                                i = i + 1S
                            End If
                        Else
                            i = i + 1S
                        End If
                    End If
                Next


                ' Reading AttributeSets("AttribNameGALBEDOR") on a selected object throws when the
                ' set is missing. The error is swallowed, so oAset stays Nothing and the result
                ' becomes "---".
                On Error Resume Next ' fehler, wenn kein Teil gewählt oder Attribut nicht vorhanden

                ' A single selected object takes precedence over the document-wide count; only
                ' that object's own attribute is examined.
                If oAdoc.SelectSet.Count = 1 Then 'Teil ausgesucht
                    oAset = Nothing
                    oAset = InvApp.ActiveDocument.SelectSet.Item(1).AttributeSets("AttribNameGALBEDOR")
                    ' From here on, an error is raised to the caller instead of going to Fehler.
                    On Error GoTo 0
                    If Not oAset Is Nothing Then
                        If Not oAset.Item("GWJeA") Is Nothing Then
                            oAtt = oAset.Item("GWJeA")
                            typeAttr = "type=" & Chr(34) & calctype & Chr(34)

                            If InStr(oAtt.Value, typeAttr) > 0 Then 'store ist korrekt
                                If hstype <> 0 Then
                                    Dim typAttr As String
                                    typAttr = "typ=" & Chr(34) & hstype & Chr(34)
                                    If InStr(oAtt.Value, typAttr) > 0 Then
                                        ' 36 is the Yes/No buttons plus the question icon. Only
                                        ' Yes loads the data.
                                        If MsgBox(lang.GetText("msg_opencalcfrompart"), 36, lang.GetText("msg_loadcalc")) = MsgBoxResult.Yes Then
                                            LoaddataCAD = oAtt.Value
                                        Else
                                            LoaddataCAD = "---"
                                        End If
                                    Else
                                        LoaddataCAD = "---"
                                    End If
                                Else
                                    ' FromDrawing skips the question only when hstype is 0; the
                                    ' hstype branch above always asks.
                                    If FromDrawing Then
                                        LoaddataCAD = oAtt.Value
                                    Else
                                        If MsgBox(lang.GetText("msg_opencalcfrompart"), 36, lang.GetText("msg_loadcalc")) = MsgBoxResult.Yes Then
                                            LoaddataCAD = oAtt.Value
                                        Else
                                            LoaddataCAD = "---"
                                        End If
                                    End If

                                End If
                            Else
                                LoaddataCAD = "---"
                            End If

                        Else
                            LoaddataCAD = "---"
                        End If

                    Else
                        LoaddataCAD = "---"

                    End If

                ElseIf i = 1 Then

                    ' With exactly one match, each entry that does not match sets "---" and the
                    ' loop continues. The matching entry sets the result and ends the loop, so its
                    ' value is what remains.
                    For u = 1 To UBound(berechnungen)

                        typeAttr = "type=" & Chr(34) & calctype & Chr(34)
                        If InStr(berechnungen(u), typeAttr) > 0 Then
                            If hstype <> 0 Then
                                Dim typAttr As String
                                typAttr = "typ=" & Chr(34) & hstype & Chr(34)
                                If InStr(berechnungen(u), typAttr) > 0 Then
                                    If MsgBox(lang.GetText("msg_opencalcfrompart"), 36, lang.GetText("msg_loadcalc")) = MsgBoxResult.Yes Then
                                        LoaddataCAD = berechnungen(u)
                                    Else
                                        LoaddataCAD = "---"
                                    End If
                                    Exit For
                                Else
                                    LoaddataCAD = "---"
                                End If
                            Else
                                If FromDrawing Then
                                    LoaddataCAD = berechnungen(u)
                                Else
                                    If MsgBox(lang.GetText("msg_opencalcfrompart"), 36, lang.GetText("msg_loadcalc")) = MsgBoxResult.Yes Then
                                        LoaddataCAD = berechnungen(u)
                                    Else
                                        LoaddataCAD = "---"
                                    End If

                                End If
                                Exit For

                            End If
                        Else
                            LoaddataCAD = "---"
                        End If
                    Next

                ElseIf i > 1 Then
                    ' With several matches nothing is loaded. The user is told why, for GearPair
                    ' and Shaft only, and "BREAK" is returned so the caller can stop.
                    If MsgBox(lang.GetText("msg_opencalcfrompart"), 36, lang.GetText("msg_loadcalc")) = MsgBoxResult.Yes Then
                        Select Case calctype
                            Case "GearPair"
                                MsgBox(lang.GetText("msg_multigearcalc"), MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
                            Case "Shaft"
                                MsgBox(lang.GetText("msg_multishaftcalc"), MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
                        End Select
                        LoaddataCAD = "BREAK"
                    Else
                        LoaddataCAD = "---"
                    End If
                End If

            End If

        End If

        ' For Shaft, an empty result or a refusal becomes "import", so a shaft calculation always
        ' has something to start from.
        If calctype = "Shaft" And (LoaddataCAD = "---" Or LoaddataCAD = "") Then
            LoaddataCAD = "import"
        End If

        GoTo raus

Fehler:
        ' The error is shown and cleared, then control falls into raus. The result keeps whatever
        ' value it had when the error occurred.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, Allgemeines.msgboxHeadline)
            Err.Clear()
        End If

raus:
        If Not oAdoc Is Nothing Then
            Marshal.ReleaseComObject(oAdoc)
            oAdoc = Nothing
        End If
        If Not oAset Is Nothing Then
            Marshal.ReleaseComObject(oAset)
            oAset = Nothing
        End If
        If Not oAtt Is Nothing Then
            Marshal.ReleaseComObject(oAtt)
            oAtt = Nothing
        End If
        If Not oAsetsEnum Is Nothing Then

            ' Each set from the enumerator is released one by one, with i reused as the index,
            ' before the enumerator reference is dropped.
            For i = 1 To oAsetsEnum.Count

                If Not oAsetsEnum(i) Is Nothing Then
                    Marshal.ReleaseComObject(oAsetsEnum(i))
                End If

            Next
            oAsetsEnum = Nothing
        End If

    End Function

End Module
