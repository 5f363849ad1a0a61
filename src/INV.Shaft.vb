' Builds a shaft as an Inventor part from the module's shaft calculation, changes such a shaft in
' place, and reads a drawn shaft back into calculation XML. Swshaft first looks for one selected
' revolve feature that carries stored shaft XML and hands its segment ids to SwShaftChange for a
' value-only update. Otherwise it sketches a new profile with MakeSkizzeWelle and MakeBohrung,
' revolves it, and stores the calculation and sketch XML with the feature. SwShaftChange writes
' sketch dimensions and ImportShaft reads them, both found by their "_eA_ID" names through
' ShaftParameters, so the two directions must keep the same units: lengths are cumulative end
' positions in cm, and diameters are radii in cm. The global shaft object supplies the segments
' for a change and the calculation XML that is stored.
Option Strict Off
Option Explicit On

Imports Inventor

Imports System.Double
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Reflection.Assembly

Partial Module INV

    ''' <summary>
    ''' Without a running Inventor this only shows a message. The active part is reused only when it
    ''' has no features and not exactly one item is selected. Every other path, except a successful
    ''' in-place change, opens a new part from the default part template.
    ''' </summary>
    Public Sub Swshaft()

        Dim oPartDoc As Inventor.PartDocument = Nothing
        Dim oSelSet As Inventor.SelectSet = Nothing
        Dim oPartCompDef As Inventor.PartComponentDefinition = Nothing
        Dim oTG As Inventor.TransientGeometry = Nothing
        Dim oSketch As Inventor.PlanarSketch = Nothing
        Dim xmlskizze As System.Xml.XmlDocument = Nothing
        Dim rectangleProfile As Inventor.Profile = Nothing
        Dim oAxisLine As Inventor.SketchLine = Nothing
        Dim oRevolveFeature As Inventor.RevolveFeature = Nothing
        Dim oSketchPoints As Inventor.SketchPoints = Nothing
        Dim oSketchLines As Inventor.SketchLines = Nothing
        Dim oSketchPoints1() As Inventor.SketchPoint = Nothing
        Dim oSketchLines1(0) As Inventor.SketchLine
        Dim oView As Object = Nothing
        Dim oCamera As Object = Nothing
        Dim attset As Inventor.AttributeSet = Nothing
        Dim att As Inventor.Attribute = Nothing
        Dim xmldoc As System.Xml.XmlDocument = Nothing
        Dim ElementList As System.Xml.XmlNodeList = Nothing
        ' Holds four parallel arrays (ids, lengths, start and end diameters) of the stored
        ' segments; hohlDaten holds the same for the hollow segments.
        Dim daten(3) As Object
        Dim choice As Integer
        Dim oRevolveFeature1 As Inventor.RevolveFeature = Nothing
        Dim hohlDaten(3) As Object
        Dim xmldata As String = ""
        Dim i1 As Integer
        ' These arrays start with one element so ReDim Preserve can grow them index by index; with
        ' no matching XML elements they keep a single zero entry.
        Dim segmentid(0) As Integer
        Dim length(0) As Double
        Dim diameter_1(0) As Double
        Dim diameter_2(0) As Double
        Dim hollowsegmentid(0) As Integer
        Dim hollowlength(0) As Double
        Dim hollowdiameter_1(0) As Double
        Dim hollowdiameter_2(0) As Double
        On Error GoTo ErrorHandler

        If InvApp IsNot Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.GetText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        'Neues Teil erstellen
        If InvApp.ActiveDocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
            oPartDoc = InvApp.ActiveDocument
            oSelSet = oPartDoc.SelectSet
            If oSelSet.Count = 1 Then
                If TypeOf oSelSet.Item(1) Is Inventor.RevolveFeature Then
                    oRevolveFeature1 = oSelSet.Item(1)
                    ' Errors from Item are ignored here, so a feature without this attribute set
                    ' leaves attset Nothing and leads to a new part below.
                    On Error Resume Next
                    attset = Nothing
                    attset = oRevolveFeature1.AttributeSets.Item("AttribNameGALBEDOR")
                    On Error GoTo ErrorHandler

                    If Not attset Is Nothing Then
                        If Not attset.Item("GWJeA") Is Nothing Then
                            att = attset.Item("GWJeA")
                            xmldoc = New System.Xml.XmlDocument
                            xmldoc.LoadXml(CStr(att.Value))

                            ElementList = xmldoc.GetElementsByTagName("Calculation")
                            If Not ElementList.Item(0) Is Nothing Then
                                ' When there is no Calculation element, xmldata stays "" and the
                                ' new-part branch is taken.
                                xmldata = ElementList.Item(0).Attributes.GetNamedItem("type").Value

                            End If

                            If xmldata = "Shaft" Then
                                ' Answering No does not touch the selected feature; the shaft is
                                ' built anew in a new part.
                                choice = MsgBox(lang.GetText("txt_bauteil_anpassen"), MsgBoxStyle.YesNo, msgboxHeadline)
                                If choice = vbYes Then
                                    ElementList = xmldoc.GetElementsByTagName("Segment")
                                    If Not ElementList.Item(0) Is Nothing Then
                                        For i1 = 0 To ElementList.Count - 1
                                            ReDim Preserve segmentid(i1)
                                            ReDim Preserve length(i1)
                                            ReDim Preserve diameter_1(i1)
                                            ReDim Preserve diameter_2(i1)
                                            ' The id is read as a double first, so an id written
                                            ' as "3.0" still gives 3.
                                            segmentid(i1) = CInt(CDbl(XML.GetAttrValue(ElementList.Item(i1), "id")))
                                            length(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "length")
                                            diameter_1(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "diameter_1")
                                            diameter_2(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "diameter_2")
                                        Next
                                    End If
                                    daten(0) = segmentid
                                    daten(1) = length
                                    daten(2) = diameter_1
                                    daten(3) = diameter_2
                                    ElementList = xmldoc.GetElementsByTagName("HollowSegment")
                                    If Not ElementList.Item(0) Is Nothing Then
                                        For i1 = 0 To ElementList.Count - 1
                                            ReDim Preserve hollowsegmentid(i1)
                                            ReDim Preserve hollowlength(i1)
                                            ReDim Preserve hollowdiameter_1(i1)
                                            ReDim Preserve hollowdiameter_2(i1)
                                            hollowsegmentid(i1) = CInt(CDbl(XML.GetAttrValue(ElementList.Item(i1), "id")))
                                            hollowlength(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "length")
                                            hollowdiameter_1(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "diameter_1")
                                            hollowdiameter_2(i1) = XML.GetAttrValuedbl(ElementList.Item(i1), "diameter_2")
                                        Next
                                        hohlDaten(0) = hollowsegmentid
                                        hohlDaten(1) = hollowlength
                                        hohlDaten(2) = hollowdiameter_1
                                        hohlDaten(3) = hollowdiameter_2
                                    Else
                                        ' Nothing, rather than one-element arrays, tells
                                        ' SameSegmentIds that the stored shaft had no hollow
                                        ' segments, so the change goes ahead only when the current
                                        ' shaft has none either.
                                        hohlDaten = Nothing
                                    End If
                                    ' A False result, when the ids differ from the current shaft,
                                    ' falls through to the next statement, which builds the shaft
                                    ' in a new part.
                                    If SwShaftChange(InvApp, oRevolveFeature1, daten, hohlDaten) Then
                                        ' Only the calculation XML is written again here; the
                                        ' sketch XML is not saved on this path, since no lines
                                        ' were redrawn.
                                        Call SavedatatoCAD(InvApp, oPartDoc, oRevolveFeature1, shaft.XML_Data)
                                        'und aktuelle Ansicht
                                        oView = InvApp.ActiveView
                                        oCamera = oView.Camera
                                        oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
                                        oCamera.Apply()
                                        InvApp.ActiveView.Fit(True)
                                        InvApp.ActiveView.Update()
                                        ' Skips the build and the error handler.
                                        GoTo Cleanup
                                    End If
                                    oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                                Else
                                    oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                                End If
                            Else
                                oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                            End If
                        Else
                            oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                        End If
                    Else
                        oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                    End If
                Else
                    oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                End If
            Else
                ' With no single selection, the active part is used only if it has no features, so
                ' the shaft is never drawn into an existing model.
                oPartCompDef = oPartDoc.ComponentDefinition
                If Not oPartCompDef Is Nothing Then
                    If oPartCompDef.Features.Count <> 0 Then
                        oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                    End If
                Else
                    oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
                End If
            End If
        Else
            oPartDoc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject), True)
        End If

        ' Turned off before sketching and turned back on by
        ' ResetProjectObjectsAsConstructionGeometry, either at the end or in the error handler, so
        ' the two calls must stay paired.
        DeactivateProjectObjectsAsConstructionGeometry()
        'Transientgeometrie abrufen
        oTG = InvApp.TransientGeometry
        oPartCompDef = oPartDoc.ComponentDefinition
        ' On versions with a major number above 11, any open sketch edit is left before the new
        ' sketch is added, and again after MakeBohrung.
        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If
        End If

        'Welle zeichnen
        oSketch = oPartCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
        ' xmlskizze is passed through MakeSkizzeWelle and MakeBohrung and then stored by
        ' SaveLinienXMLtoCAD, so both drawing calls must run before that save.
        xmlskizze = New System.Xml.XmlDocument
        xmlskizze.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?><Segmente/>")
        ' rectangleProfile and oAxisLine are still Nothing here, and the revolve on the next line
        ' uses them, so MakeSkizzeWelle has to supply both.
        Call MakeSkizzeWelle(oSketch, rectangleProfile, oAxisLine, xmlskizze)
        ' AddFull turns the profile a full revolution about the axis line; the join operation
        ' makes it part of the body.
        oRevolveFeature = oPartCompDef.Features.RevolveFeatures.AddFull(rectangleProfile, oAxisLine, Inventor.PartFeatureOperationEnum.kJoinOperation)

        'Bohrungen zeichnen
        Call MakeBohrung(oPartDoc, xmlskizze)

        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If
        End If

        Call SavedatatoCAD(InvApp, oPartDoc, oRevolveFeature, shaft.XML_Data)
        Call SaveLinienXMLtoCAD(InvApp, oPartDoc, oRevolveFeature, xmlskizze)

        'Ansicht
        oView = InvApp.ActiveView
        oCamera = oView.Camera
        oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
        oCamera.Apply()
        InvApp.ActiveView.Fit(True)
        InvApp.ActiveView.Update()
        ' Runs only on the success path of a build; after a failure, the error handler makes this
        ' call instead.
        Call ResetProjectObjectsAsConstructionGeometry()
        GoTo Cleanup
ErrorHandler:
        ' The handler does not end the routine; it falls through to Cleanup after showing the
        ' message. oTG is set just after the setting was turned off, so only a failed build
        ' restores it, not a failed in-place change.
        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
            If Not oTG Is Nothing Then Call ResetProjectObjectsAsConstructionGeometry()
            Err.Clear()
        End If
Cleanup:
        ' Reached after a build, a change or an error. ReleaseComObject drops only this .NET
        ' reference; the document stays open in Inventor.
        If Not oPartDoc Is Nothing Then
            Marshal.ReleaseComObject(oPartDoc)
            oPartDoc = Nothing
        End If
        If Not oPartCompDef Is Nothing Then
            Marshal.ReleaseComObject(oPartCompDef)
            oPartCompDef = Nothing
        End If
        If Not oTG Is Nothing Then
            Marshal.ReleaseComObject(oTG)
            oTG = Nothing
        End If
        If Not oSketch Is Nothing Then
            Marshal.ReleaseComObject(oSketch)
            oSketch = Nothing
        End If
        If Not oSketchPoints Is Nothing Then
            Marshal.ReleaseComObject(oSketchPoints)
            oSketchPoints = Nothing
        End If
        If Not oSketchLines Is Nothing Then
            Marshal.ReleaseComObject(oSketchLines)
            oSketchLines = Nothing
        End If
        If Not oAxisLine Is Nothing Then
            Marshal.ReleaseComObject(oAxisLine)
            oAxisLine = Nothing
        End If
        If Not rectangleProfile Is Nothing Then
            Marshal.ReleaseComObject(rectangleProfile)
            rectangleProfile = Nothing
        End If
        If Not oRevolveFeature Is Nothing Then
            Marshal.ReleaseComObject(oRevolveFeature)
            oRevolveFeature = Nothing
        End If

        If Not oView Is Nothing Then
            Marshal.ReleaseComObject(oView)
            oView = Nothing
        End If
        If Not oCamera Is Nothing Then
            Marshal.ReleaseComObject(oCamera)
            oCamera = Nothing
        End If
        If Not oSketchPoints1 Is Nothing Then
            For i1 = 0 To oSketchPoints1.Length - 1
                If Not oSketchPoints1(i1) Is Nothing Then
                    Marshal.ReleaseComObject(oSketchPoints1(i1))
                    oSketchPoints1(i1) = Nothing
                End If
            Next
            oSketchPoints1 = Nothing
        End If
        If Not oSketchLines1 Is Nothing Then
            For i1 = 0 To oSketchLines1.Length - 1
                If Not oSketchLines1(i1) Is Nothing Then
                    Marshal.ReleaseComObject(oSketchLines1(i1))
                    oSketchLines1(i1) = Nothing
                End If
            Next
            oSketchLines1 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Changes a shaft that Swshaft built to the segments of shaft, through the dimensions that
    ''' MakeSkizzeWelle and MakeSkizzeBohrung named on its sketches. Only the values change, so the
    ''' segment and hollow segment ids in daten(0) and hohlDaten(0) (stored with the shaft) must be
    ''' those of shaft, in the same order; otherwise nothing is changed and False is returned.
    ''' </summary>
    Public Function SwShaftChange(ByRef app As Inventor.Application, ByRef feature As Inventor.RevolveFeature, ByRef daten As Object(), ByRef hohlDaten As Object()) As Boolean
        Dim segments As New List(Of ClShaftSegment)
        Dim hollowSegments As New List(Of ClShaftSegment)
        Dim i As Short
        ' The profile's parent is the sketch the shaft outline was drawn in, which is how the
        ' segment sketch is told apart from the bore sketches below.
        Dim shaftSketch As PlanarSketch = feature.Profile.Parent

        For i = 0 To shaft.CountSegments() - 1
            segments.Add(shaft.GetSegment(i))
        Next
        For i = 0 To shaft.CountHollowSegments() - 1
            hollowSegments.Add(shaft.GetHollowSegment(i))
        Next
        ' Both lists must match the stored ids in count and order. For example, stored {1,2,3}
        ' against current {1,2,3} continues, while {1,2} or {1,3,2} returns False before any
        ' dimension changes.
        If Not SameSegmentIds(daten, segments) Or Not SameSegmentIds(hohlDaten, hollowSegments) Then Return False

        ' The shaft sketch holds the segment dimensions, every other sketch of the part those of
        ' the bores.
        For Each sketch As PlanarSketch In CType(app.ActiveDocument, PartDocument).ComponentDefinition.Sketches
            If sketch Is shaftSketch Then
                SetShaftParameters(sketch, segments)
            Else
                SetShaftParameters(sketch, hollowSegments)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' daten is Nothing for a shaft without hollow segments.
    ''' </summary>
    Private Function SameSegmentIds(ByRef daten As Object(), ByRef segments As List(Of ClShaftSegment)) As Boolean
        Dim i As Integer
        ' With no stored hollow segments, the ids match only when the current shaft has no hollow
        ' segments either.
        If daten Is Nothing Then Return segments.Count = 0
        ' daten(0) is the id array, and its length must equal the segment count.
        If UBound(daten(0)) + 1 <> segments.Count Then Return False
        For i = 0 To segments.Count - 1
            ' Compared late-bound under Option Strict Off, element by element in stored order.
            If daten(0)(i) <> segments(i).SegID Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The length dimension of a segment runs from the origin to its end, the _d1 and _d2
    ''' dimensions are radii; all in cm.
    ''' </summary>
    Private Sub SetShaftParameters(ByRef sketch As PlanarSketch, ByRef segments As List(Of ClShaftSegment))
        Dim params As Dictionary(Of String, Parameter) = ShaftParameters(sketch)
        ' ende accumulates the mm lengths as cm end positions. For segments of 50 and 30 mm with
        ' diameter 40, the _l values become 5 and 8, and each _d1 becomes 2.
        Dim ende As Double = 0
        For Each segment As ClShaftSegment In segments
            ende = ende + segment.SegLength / 10
            ' Names missing from this sketch are skipped, so a sketch only receives values for the
            ' ids whose dimensions it holds.
            If params.ContainsKey("_eA_ID" & segment.SegID & "_l") Then params("_eA_ID" & segment.SegID & "_l").Value = ende
            If params.ContainsKey("_eA_ID" & segment.SegID & "_d1") Then params("_eA_ID" & segment.SegID & "_d1").Value = segment.SegD1 / 20
            If params.ContainsKey("_eA_ID" & segment.SegID & "_d2") Then params("_eA_ID" & segment.SegID & "_d2").Value = segment.SegD2 / 20
        Next
    End Sub

    ''' <summary>
    ''' The named shaft dimensions of a sketch, keyed by the name without the sketch name, e.g.
    ''' "_eA_ID3_l".
    ''' </summary>
    Private Function ShaftParameters(ByRef sketch As PlanarSketch) As Dictionary(Of String, Parameter)
        Dim params As New Dictionary(Of String, Parameter)
        Dim param As Parameter
        Dim i As Integer
        ' DimensionConstraints is 1-based.
        For i = 1 To sketch.DimensionConstraints.Count
            param = sketch.DimensionConstraints.Item(i).Parameter
            ' The key is the name from "_eA_ID" onward, e.g. "Sk_eA_ID3_d1" gives "_eA_ID3_d1". If
            ' two dimensions in one sketch give the same key, the later one wins.
            If InStr(param.Name, "_eA_ID") > 0 Then params(Mid(param.Name, InStr(param.Name, "_eA_ID"))) = param
        Next
        Return params
    End Function

    ''' <summary>
    ''' Raw data import for the shaft module: the shaft drawn in the active part is read back from
    ''' the named dimensions of its sketches with their current values. The selected revolve
    ''' features are used, else all of the part; the first gives the segments, the others (the
    ''' bores) the hollow segments. Returns the calculation XML, or "" when there is no such shaft.
    ''' </summary>
    Public Function ImportShaft() As String
        Dim doc As PartDocument
        Dim features As New List(Of RevolveFeature)
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim i As Integer

        ' Anything other than a part document counts as no shaft.
        If InvApp.ActiveDocumentType <> DocumentTypeEnum.kPartDocumentObject Then Return ""
        doc = InvApp.ActiveDocument
        ' The order of the selection decides which feature supplies the Segment elements.
        For i = 1 To doc.SelectSet.Count
            If TypeOf doc.SelectSet.Item(i) Is RevolveFeature Then features.Add(doc.SelectSet.Item(i))
        Next
        ' Without a selected revolve feature, every revolve feature of the part is used, in
        ' feature order.
        If features.Count = 0 Then
            For Each feature As PartFeature In doc.ComponentDefinition.Features
                If TypeOf feature Is RevolveFeature Then features.Add(feature)
            Next
        End If

        xmlDoc.LoadXml("<Calculation type=""Shaft""><Shaft/></Calculation>")
        For i = 0 To features.Count - 1
            ' The feature's profile parent is its sketch; only index 0 becomes the shaft itself.
            AddShaftSegments(xmlDoc, features(i).Profile.Parent, If(i = 0, "Segment", "HollowSegment"))
        Next
        ' With no Segment element, because there was no revolve feature or the first sketch has no
        ' _l dimensions, "" is returned.
        If xmlDoc.GetElementsByTagName("Segment").Count = 0 Then Return ""
        Return xmlDoc.OuterXml
    End Function

    ''' <summary>
    ''' Adds one element per segment of the sketch, ordered along the axis, in the mm and
    ''' diameters of the calculation. A segment without _d1 dimension is a stretch without bore
    ''' (diameter 0); one without _d2 ends where the next segment starts, or on the axis.
    ''' </summary>
    Private Sub AddShaftSegments(ByRef xmlDoc As System.Xml.XmlDocument, ByRef sketch As PlanarSketch, ByVal tag As String)
        ' params holds only this sketch's dimensions, so segments of different sketches never mix.
        Dim params As Dictionary(Of String, Parameter) = ShaftParameters(sketch)
        Dim enden As New SortedList(Of Double, String)
        Dim segment As System.Xml.XmlElement
        Dim start As Double = 0
        Dim d1 As Double
        Dim d2 As Double
        Dim i As Integer

        For Each key As String In params.Keys
            ' Maps end position to id: "_eA_ID12_l" (length 10) gives Substring(6, 2) = "12". The
            ' SortedList orders segments along the axis, and two segments with the same end value
            ' overwrite each other, so only one is kept.
            If key.EndsWith("_l") Then enden(params(key).Value) = key.Substring(6, key.Length - 8)
        Next
        For i = 0 To enden.Count - 1
            ' Reset for each segment, so a segment without a _d1 dimension writes 0 for both
            ' diameters.
            d1 = 0
            d2 = 0
            If params.ContainsKey("_eA_ID" & enden.Values(i) & "_d1") Then
                d1 = params("_eA_ID" & enden.Values(i) & "_d1").Value * 20
                If params.ContainsKey("_eA_ID" & enden.Values(i) & "_d2") Then
                    d2 = params("_eA_ID" & enden.Values(i) & "_d2").Value * 20
                ElseIf i < enden.Count - 1 AndAlso params.ContainsKey("_eA_ID" & enden.Values(i + 1) & "_d1") Then
                    d2 = params("_eA_ID" & enden.Values(i + 1) & "_d1").Value * 20
                End If
            End If
            segment = xmlDoc.CreateElement(tag)
            segment.SetAttribute("id", enden.Values(i))
            ' Length is the difference of end positions in mm: ends 5 and 8 cm give 50 and 30. Str
            ' always writes a point as decimal separator and a leading space for non-negative
            ' numbers, hence Trim.
            segment.SetAttribute("length", Str((enden.Keys(i) - start) * 10).Trim)
            segment.SetAttribute("diameter_1", Str(d1).Trim)
            segment.SetAttribute("diameter_2", Str(d2).Trim)
            ' FirstChild of the Calculation root is the Shaft element, so every segment is
            ' appended inside it.
            xmlDoc.DocumentElement.FirstChild.AppendChild(segment)
            ' The next segment starts where this one ends, so the lengths add up to the last end
            ' position.
            start = enden.Keys(i)
        Next
    End Sub
End Module
