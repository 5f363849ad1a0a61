' Rebuilds Inventor part geometry from the shared gear and shaft data. SwgearChange brings an
' existing toothed part up to date: it redraws the tooth profile through Profilerzeugen and
' rewrites parameters found by name, where each name is a sketch or feature name without spaces
' plus a suffix such as "_eA_dk". It also adds or removes the bore circle and refreshes the
' sketches that carry the same ID attribute as the tooth feature. MakeSkizzeWelle draws a shaft's
' stepped outline, names its dimensions after segment IDs, and records the reference key of each
' line in an XML document. Millimetre inputs become Inventor centimetres by dividing by 10, or by
' 20 when a diameter becomes a radius.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Math
Imports System.Windows.Forms


Partial Module INV
    ''' <summary>
    ''' Shows the localized insert-point prompt through a Selection object and returns the result of
    ''' its Click call.
    ''' </summary>
    Private Function Userklick() As Boolean

        Dim sel As New Selection()
        Return sel.Click(lang.GetText("select_insert_point"))
    End Function

    ''' <summary>
    ''' Reflects (xCoord, yCoord) across a line through the origin at angle winkel in radians, using
    ''' the reflection matrix built from the cosine and sine of twice the angle. For winkel = π/4
    ''' the point (1, 0) maps to (0, 1). The ByRef arguments are only read.
    ''' </summary>
    Private Function SpiegelPunkt(ByRef xCoord As Double, ByRef yCoord As Double, ByRef winkel As Double) As Double()
        Dim result(1) As Double
        result(0) = Math.Cos(2 * winkel) * xCoord + Math.Sin(2 * winkel) * yCoord
        result(1) = Math.Sin(2 * winkel) * xCoord + (-1) * Math.Cos(2 * winkel) * yCoord
        Return result
    End Function

    ''' <summary>
    ''' Updates a tooth feature and the rest of the part to the current gear. The steps run in this
    ''' order: suppress the feature, redraw the profile, set the extent, rewrite named parameters,
    ''' rework the bore, refresh the sketch, then unsuppress it.
    ''' </summary>
    Sub SwgearChange(ByRef InvApp As Inventor.Application, ByRef gobjDocument As Inventor.PartDocument, ByRef zahnFeature As Object)
        Dim objBaseProfile As Profile
        Dim intI As Integer
        Dim intMax As Integer
        Dim objBaseSketch As PlanarSketch
        Dim objTG As TransientGeometry
        Dim objSkLKHAused(8) As SketchLine
        Dim objSkSPLKHAused(5) As SketchSpline
        Dim objSkArcUsed(4) As SketchArc
        Dim objFeatureDimensions As FeatureDimensions = Nothing
        Dim objFeatureDimension As FeatureDimension = Nothing
        Dim objParameter As Parameter = Nothing
        Dim objPartCompDef As PartComponentDefinition
        Dim objPlanarSketches As PlanarSketches
        Dim objDimensionConstraint As DimensionConstraint = Nothing
        Dim objPartFeatures As PartFeatures
        Dim objPlanarSketch As PlanarSketch = Nothing
        Dim objExtrudeFeature As ExtrudeFeature = Nothing
        Dim objSkCircleKreis As SketchCircle = Nothing
        Dim objCenterPoint2d As Point2d = Nothing
        Dim objDiameterDimConstraint As DiameterDimConstraint = Nothing
        Dim objProfileKreisCollection As ObjectCollection = Nothing
        Dim stammNr As String
        Dim oAttribSets As AttributeSets
        Dim oAttribSet As AttributeSet = Nothing
        Dim oAttrib As Inventor.Attribute = Nothing
        Dim txt As String = ""
        Dim bohrungDurchmesser As Double
        Dim RD As Boolean
        Dim Innen_RD As Boolean
        Dim zahnAnz_Tg As Integer
        ' Warns about width modifications with a modal dialog unless bMessageGE is set; the dialog
        ' is disposed right after it closes.
        If Not bMessageGE And gear.hasWidthModifications Then
            Dim dlg_msg_ge As New FrmMessageGE()
            dlg_msg_ge.StartPosition = FormStartPosition.CenterParent
            dlg_msg_ge.SetText(lang.GetText("msg_modifikation"), lang.GetText("msg_GearEngineerGP"))
            dlg_msg_ge.ShowDialog()
            dlg_msg_ge.Dispose()
        End If

        ' Must stay paired with ResetProjectObjectsAsConstructionGeometry near the end, which is
        ' reached only if nothing in between throws.
        DeactivateProjectObjectsAsConstructionGeometry()
        ' Number of pattern occurrences: toothCount + 1, kept between 2 and |z|. With z = -20,
        ' toothCount 0 gives 1, raised to 2; toothCount 30 gives 31, lowered to 20.
        If useToothCount Then
            zahnAnz_Tg = toothCount + 1
            If zahnAnz_Tg < 2 Then zahnAnz_Tg = 2 Else If zahnAnz_Tg > Abs(gear.z) Then zahnAnz_Tg = Abs(gear.z)
        Else
            zahnAnz_Tg = Abs(gear.z)
        End If

        ' Keeps the tooth feature's GWJeA_ID value in txt, which later picks the sketches to
        ' refresh; it stays empty when the attribute set or the attribute is absent.
        oAttribSets = zahnFeature.AttributeSets

        If oAttribSets.NameIsUsed("AttribNameGALBEDOR") Then
            If oAttribSets.Item("AttribNameGALBEDOR").NameIsUsed("GWJeA_ID") Then
                oAttrib = oAttribSets.Item("AttribNameGALBEDOR").Item("GWJeA_ID")

                txt = oAttrib.Value
            End If
        End If
        ' The feature stays suppressed while its profile sketch is emptied and redrawn, and is
        ' unsuppressed only after the sketch has been recomputed.
        zahnFeature.Suppressed = True
        RD = False

        Innen_RD = False
        objBaseProfile = zahnFeature.Profile
        objBaseSketch = objBaseProfile.Parent
        ' Deletes every spline, line and arc of the profile sketch; circles and points survive.
        ' Profilerzeugen then draws the new profile and fills the three arrays, which are released
        ' at the end.
        For Each objSkSpline As SketchSpline In objBaseSketch.SketchSplines
            objSkSpline.Delete()
        Next
        For Each objSkLine As SketchLine In objBaseSketch.SketchLines
            objSkLine.Delete()
        Next

        For Each objSkArc As SketchArc In objBaseSketch.SketchArcs
            objSkArc.Delete()
        Next

        objTG = InvApp.TransientGeometry

        Call Profilerzeugen(objTG, objBaseSketch, objSkLKHAused, objSkSPLKHAused, objSkArcUsed)

        ' Spur gear: the first feature dimension takes the face width in cm. Helical gear: the
        ' feature gets a revolution count and a height instead.
        If gear.beta = 0 Then
            objFeatureDimensions = zahnFeature.FeatureDimensions
            objFeatureDimension = objFeatureDimensions.Item(1)
            objParameter = objFeatureDimension.Parameter
            objParameter.Value = gear.b / 10
        Else

            ' steigung is p_x times the tooth count in cm, and umdrehungen is the number of revolutions
            ' over the face width. With b 20, p_x 10 and z 20 this gives 20 cm and 0.1. p_x and z
            ' must be non-zero.
            Dim steigung As Double = gear.p_x / 10 * Abs(gear.z)

            Dim umdrehungen As Double = gear.b / 10 / steigung
            zahnFeature.SetRevolutionAndHeightExtent(umdrehungen, gear.b / 10)
            zahnFeature.ClockwiseRotation = gear.schraegungsrichtung
        End If

        objPartCompDef = gobjDocument.ComponentDefinition
        objPlanarSketches = objPartCompDef.Sketches

        Dim paramPrefix As String

        ' Scans every dimension constraint of every sketch for exact parameter names.
        ' objPlanarSketch is set only by an "_eA_dk" match, and the bore steps below depend on it,
        ' so the part needs that parameter.
        For Each objSketch As PlanarSketch In objPlanarSketches
            intMax = objSketch.DimensionConstraints.Count
            For intI = 1 To intMax
                objDimensionConstraint = objSketch.DimensionConstraints.Item(intI)
                objParameter = objDimensionConstraint.Parameter
                paramPrefix = objSketch.Name
                paramPrefix = paramPrefix.Replace(" ", "")
                If objParameter.Name = paramPrefix + "_eA_dk" Then
                    ' A_da_userDefined is scaled by 1/1000 before it is added. With d_a 52 and
                    ' A_da_userDefined 200 the tip diameter is 52.2 mm, stored as 5.22.
                    objParameter.Value = Abs(gear.d_a + gear.A_da_userDefined / 1000) / 10
                    objPlanarSketch = objSketch
                ElseIf objParameter.Name = paramPrefix + "_eA_di" Then
                    Innen_RD = True
                    If gear.Innendurchmesser > 0 Then
                        objParameter.Value = gear.Innendurchmesser / 10
                    Else
                        RD = True
                        bohrungDurchmesser = objParameter.Value

                    End If
                End If
            Next
        Next

        objPartCompDef = gobjDocument.ComponentDefinition
        objPartFeatures = objPartCompDef.Features
        ' objExtrudeFeature is set by late binding from the feature that owns "_eA_lw"; both bore
        ' branches assign its profile, so that feature must exist when either runs.
        For Each objPartFeature As PartFeature In objPartFeatures
            intMax = objPartFeature.FeatureDimensions.Count
            For intI = 1 To intMax
                objFeatureDimension = objPartFeature.FeatureDimensions.Item(intI)
                objParameter = objFeatureDimension.Parameter
                paramPrefix = objPartFeature.Name
                paramPrefix = paramPrefix.Replace(" ", "")
                If objParameter.Name = paramPrefix + "_eA_lw" Then
                    objParameter.Value = gear.b / 10
                    objExtrudeFeature = objPartFeature
                End If
                ' The occurrence count computed above goes into "_eA_Anz".
                If objParameter.Name = paramPrefix + "_eA_Anz" Then
                    objParameter.Value = zahnAnz_Tg
                End If
                ' Pattern angle in radians. It is a full turn when every tooth is used or
                ' toothCount is ignored; otherwise it spans zahnAnz_Tg - 1 pitches. z = 20 with 5
                ' occurrences gives 2π/20·4 = 0.4π, that is 72°.
                If objParameter.Name = paramPrefix + "_eA_Angle" Then
                    If Abs(gear.z) = zahnAnz_Tg Or Not useToothCount Then
                        objParameter.Value = 2 * Pi()
                    Else
                        objParameter.Value = (2 * Pi()) / Abs(gear.z) * (zahnAnz_Tg - 1)
                    End If
                End If
                If objParameter.Name = paramPrefix + "_eA_surface_b" Then
                    objParameter.Value = gear.b / 10
                End If

            Next
        Next

        ' Removes the bore. The circle whose radius equals half the stored diameter, compared
        ' exactly, is deleted; every other circle goes into a new solid profile for the extrusion.
        If RD Then
            objProfileKreisCollection = InvApp.TransientObjects.CreateObjectCollection()
            For Each kreis As SketchCircle In objPlanarSketch.SketchCircles
                If kreis.Radius = bohrungDurchmesser / 2 Then
                    kreis.Delete()
                Else
                    objProfileKreisCollection.Add(kreis)
                End If
            Next
            objBaseProfile = objPlanarSketch.Profiles.AddForSolid(False, objProfileKreisCollection)
            objExtrudeFeature.Profile = objBaseProfile
        End If

        ' Adds a bore where none exists. It creates a grounded circle at the origin with radius
        ' Innendurchmesser/20 cm and a diameter dimension whose text sits at (d/20, d/20). It then
        ' gives the extrusion a profile built from that circle.
        If Not Innen_RD And gear.Innendurchmesser > 0 Then
            objSkCircleKreis = objPlanarSketch.SketchCircles.AddByCenterRadius(objTG.CreatePoint2d(0, 0), Math.Abs(gear.Innendurchmesser) / 20)
            objCenterPoint2d = objTG.CreatePoint2d(gear.Innendurchmesser / 20, gear.Innendurchmesser / 20)
            objDiameterDimConstraint = objPlanarSketch.DimensionConstraints.AddDiameter(objSkCircleKreis, objCenterPoint2d, False)
            objParameter = objDiameterDimConstraint.Parameter
            paramPrefix = objPlanarSketch.Name
            paramPrefix = paramPrefix.Replace(" ", "")
            ' Naming the new parameter "_eA_di" lets the next run find it, which takes the resize
            ' branch above instead of adding a second circle.
            objParameter.Name = paramPrefix + "_eA_di"
            objPlanarSketch.GeometricConstraints.AddGround(objSkCircleKreis.CenterSketchPoint)

            objProfileKreisCollection = InvApp.TransientObjects.CreateObjectCollection()
            objProfileKreisCollection.Add(objSkCircleKreis)
            objBaseProfile = objPlanarSketch.Profiles.AddForSolid(True, objProfileKreisCollection)
            objExtrudeFeature.Profile = objBaseProfile
        End If

        ' Opening and closing the redrawn profile sketch for edit while the feature is still
        ' suppressed makes the sketch recompute first.
        objBaseSketch.Edit()
        objBaseSketch.ExitEdit()

        zahnFeature.Suppressed = False

        objPlanarSketches = objPartCompDef.Sketches
        ' Refreshes each sketch whose GWJeA_ID equals the tooth feature's. When txt is empty,
        ' every sketch without that attribute also matches, because stammNr stays empty for them.
        For Each objSketch As PlanarSketch In objPlanarSketches
            stammNr = ""
            oAttribSets = objSketch.AttributeSets
            If oAttribSets.NameIsUsed("AttribNameGALBEDOR") Then
                If oAttribSets.Item("AttribNameGALBEDOR").NameIsUsed("GWJeA_ID") Then
                    stammNr = oAttribSets.Item("AttribNameGALBEDOR").Item("GWJeA_ID").Value
                End If
            End If
            If txt.Equals(stammNr) Then

                For intI = 1 To objSketch.DimensionConstraints.Count
                    objDimensionConstraint = objSketch.DimensionConstraints.Item(intI)
                    objParameter = objDimensionConstraint.Parameter
                    paramPrefix = objSketch.Name
                    paramPrefix = paramPrefix.Replace(" ", "")
                    ' Root, reference and tip diameters as absolute values in cm; names are
                    ' compared exactly, so the order of the tests does not matter.
                    If objParameter.Name = paramPrefix & "_eA_surface_d_f" Then
                        objParameter.Value = Abs(gear.d_f) / 10
                    ElseIf objParameter.Name = paramPrefix & "_eA_surface_d" Then
                        objParameter.Value = Abs(gear.d) / 10
                    ElseIf objParameter.Name = paramPrefix & "_eA_surface_d_a" Then
                        objParameter.Value = Abs(gear.d_a) / 10

                    End If

                Next
                ' Editing and exiting recomputes the sketch with the new values before
                ' AddIdAttribute tags it with the gear id.
                objSketch.Edit()
                objSketch.ExitEdit()
                AddIdAttribute(objSketch, gear.id)
            End If
        Next

        ResetProjectObjectsAsConstructionGeometry()

        ' Releases each runtime-callable wrapper still held, so references do not pile up across
        ' repeated calls; every release is skipped when the variable is Nothing.
        If Not (objBaseProfile Is Nothing) Then
            Marshal.ReleaseComObject(objBaseProfile)
            objBaseProfile = Nothing
        End If
        If Not (objBaseSketch Is Nothing) Then
            Marshal.ReleaseComObject(objBaseSketch)
            objBaseSketch = Nothing
        End If
        If Not (objTG Is Nothing) Then
            Marshal.ReleaseComObject(objTG)
            objTG = Nothing
        End If


        If Not (objParameter Is Nothing) Then
            Marshal.ReleaseComObject(objParameter)
            objParameter = Nothing
        End If
        If Not (objFeatureDimensions Is Nothing) Then
            Marshal.ReleaseComObject(objFeatureDimensions)
            objFeatureDimensions = Nothing
        End If
        If Not (objFeatureDimension Is Nothing) Then
            Marshal.ReleaseComObject(objFeatureDimension)
            objFeatureDimension = Nothing
        End If
        If Not (objPlanarSketches Is Nothing) Then
            Marshal.ReleaseComObject(objPlanarSketches)
            objPlanarSketches = Nothing
        End If
        If Not (objDimensionConstraint Is Nothing) Then
            Marshal.ReleaseComObject(objDimensionConstraint)
            objDimensionConstraint = Nothing
        End If

        If Not (objCenterPoint2d Is Nothing) Then
            Marshal.ReleaseComObject(objCenterPoint2d)
            objCenterPoint2d = Nothing
        End If
        If Not (objPartCompDef Is Nothing) Then
            Marshal.ReleaseComObject(objPartCompDef)
            objPartCompDef = Nothing
        End If
        If Not (objPartFeatures Is Nothing) Then
            Marshal.ReleaseComObject(objPartFeatures)
            objPartFeatures = Nothing
        End If
        If Not (objPlanarSketch Is Nothing) Then
            Marshal.ReleaseComObject(objPlanarSketch)
            objPlanarSketch = Nothing
        End If
        If Not (objExtrudeFeature Is Nothing) Then
            Marshal.ReleaseComObject(objExtrudeFeature)
            objExtrudeFeature = Nothing
        End If

        If Not (objSkCircleKreis Is Nothing) Then
            Marshal.ReleaseComObject(objSkCircleKreis)
            objSkCircleKreis = Nothing
        End If

        If Not (objDiameterDimConstraint Is Nothing) Then
            Marshal.ReleaseComObject(objDiameterDimConstraint)
            objDiameterDimConstraint = Nothing
        End If
        If Not (oAttribSets Is Nothing) Then
            Marshal.ReleaseComObject(oAttribSets)
            oAttribSets = Nothing
        End If

        If Not (oAttribSet Is Nothing) Then
            Marshal.ReleaseComObject(oAttribSet)
            oAttribSet = Nothing
        End If

        If Not (oAttrib Is Nothing) Then
            Marshal.ReleaseComObject(oAttrib)
            oAttrib = Nothing
        End If

        ' The collection holds the sketch circles gathered for the bore profile; each item's
        ' wrapper is released before the collection reference is dropped.
        If Not (objProfileKreisCollection Is Nothing) Then
            intMax = objProfileKreisCollection.Count
            For intI = 1 To intMax
                If Not (objProfileKreisCollection.Item(intI) Is Nothing) Then
                    Marshal.ReleaseComObject(objProfileKreisCollection.Item(intI))
                End If
            Next
            objProfileKreisCollection = Nothing
        End If

        ' These arrays were filled by Profilerzeugen; empty slots are skipped.
        If Not (objSkSPLKHAused Is Nothing) Then
            intMax = objSkSPLKHAused.Length - 1
            For intI = 0 To intMax
                If Not (objSkSPLKHAused(intI) Is Nothing) Then
                    Marshal.ReleaseComObject(objSkSPLKHAused(intI))
                End If
            Next
            objSkSPLKHAused = Nothing
        End If

        If Not (objSkLKHAused Is Nothing) Then
            intMax = objSkLKHAused.Length - 1
            For intI = 0 To intMax
                If Not (objSkLKHAused(intI) Is Nothing) Then
                    Marshal.ReleaseComObject(objSkLKHAused(intI))
                End If
            Next
            objSkLKHAused = Nothing
        End If

        If Not (objSkArcUsed Is Nothing) Then
            intMax = objSkArcUsed.Length - 1
            For intI = 0 To intMax
                If Not (objSkArcUsed(intI) Is Nothing) Then
                    Marshal.ReleaseComObject(objSkArcUsed(intI))
                End If
            Next
            objSkArcUsed = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Draws a closed half-section of the shaft, running from the origin along the segment contour,
    ''' down to the axis and back, and returns the axis line and a solid profile. For each segment
    ''' it appends a "Segment" element with the keys of its vertical step line (vID) and its contour
    ''' line (hID). It also adds cumulative length dimensions and offset dimensions from the axis,
    ''' all named by SegID. xmlDoc must already have a document element.
    ''' </summary>
    Public Sub MakeSkizzeWelle(ByRef objBaseSketch As PlanarSketch, ByRef objBaseProfile As Profile, ByRef objSkL As SketchLine, ByRef xmlDoc As XmlDocument)
        Dim xmlElement As XmlElement
        Dim xmlAttribute As XmlAttribute
        Dim objTG As TransientGeometry
        Dim objSkPts As SketchPoints
        Dim objSkLPts As SketchLines
        Dim objSkPt(1) As SketchPoint
        Dim objSkLKreis() As SketchLine
        Dim objSkLines(0) As SketchLine
        Dim objAusgangsPunkt As SketchPoint
        Dim objCentr2DPt As Point2d = Nothing
        Dim objLengthConstraint As TwoPointDistanceDimConstraint = Nothing
        Dim objParameter As Parameter = Nothing
        Dim objDimConstraint As DimensionConstraint = Nothing
        Dim i As Short
        Dim precD As Double
        Dim j As Integer
        Dim oDoc As Document
        Dim z As Short
        Dim paramPrefix As String
        Dim hoe As Double
        Dim segHoehe, segBreite, d1, d2, eX As Double
        Dim segIDs(0) As Integer
        Dim contextID As Integer
        Dim keyBuffer(0) As Byte

        objTG = InvApp.TransientGeometry
        objSkPts = objBaseSketch.SketchPoints
        objSkLPts = objBaseSketch.SketchLines
        ReDim Preserve objSkLKreis(0)
        oDoc = InvApp.ActiveDocument

        eX = 0
        precD = 0
        j = 0
        z = 0
        d1 = 0.0
        d2 = 0.0

        ' Finds the largest diameter over both ends of all segments.
        For segNr As Integer = 0 To shaft.CountSegments() - 1
            If shaft.GetSegment(segNr).SegD1 > d2 Then
                d2 = shaft.GetSegment(segNr).SegD1
            End If
            If shaft.GetSegment(segNr).SegD2 > d2 Then
                d2 = shaft.GetSegment(segNr).SegD2
            End If
        Next

        ' Largest radius in cm plus 1: the height of the first length-dimension text, above the
        ' outline. Diameters 40 and 60 give 60/20 + 1 = 4.
        d2 = d2 / 20 + 1

        ' This origin point starts the outline and ends the axis line; grounding it fixes the
        ' whole sketch.
        objAusgangsPunkt = objSkPts.Add(objTG.CreatePoint2d(0, 0))

        paramPrefix = objBaseSketch.Name
        paramPrefix = paramPrefix.Replace(" ", "")

        For i = 0 To shaft.CountSegments() - 1
            xmlElement = xmlDoc.CreateElement("Segment")
            xmlAttribute = xmlDoc.CreateAttribute("ID")
            xmlAttribute.Value = shaft.GetSegment(i).SegID
            xmlElement.SetAttributeNode(xmlAttribute)
            ' Width in cm, start radius segHoehe from SegD1, and end radius hoe from SegD2. A
            ' differing SegD2 makes the contour line sloped.
            segBreite = shaft.GetSegment(i).SegLength / 10
            segHoehe = shaft.GetSegment(i).SegD1 / 20
            If shaft.GetSegment(i).SegD1 = shaft.GetSegment(i).SegD2 Then
                hoe = segHoehe
            Else
                hoe = shaft.GetSegment(i).SegD2 / 20
            End If
            xmlAttribute = xmlDoc.CreateAttribute("vID")
            ' The previous segment's end point is the default start of this segment.
            objSkPt(0) = objSkPt(1)
            ' A vertical step line is drawn only when the start radius differs from the previous
            ' end radius. The first segment starts from the origin because precD is still 0.
            If Not precD = segHoehe Then
                objSkPt(0) = objSkPts.Add(objTG.CreatePoint2d(eX, segHoehe))
                If i = 0 Then
                    objSkLKreis(j) = objSkLPts.AddByTwoPoints(objAusgangsPunkt, objSkPt(0))
                Else
                    objSkLKreis(j) = objSkLPts.AddByTwoPoints(objSkPt(1), objSkPt(0))
                End If
                objBaseSketch.GeometricConstraints.AddVertical(objSkLKreis(j))
                contextID = oDoc.ReferenceKeyManager.CreateKeyContext()
                objSkLKreis(j).GetReferenceKey(keyBuffer, contextID)
                xmlAttribute.Value = oDoc.ReferenceKeyManager.KeyToString(keyBuffer)
                j = j + 1
                ReDim Preserve objSkLKreis(j)
            End If
            ' When there is no step, vID is attached with no value set.
            xmlElement.SetAttributeNode(xmlAttribute)
            objSkPt(1) = objSkPts.Add(objTG.CreatePoint2d(eX + segBreite, hoe))
            ' A first segment with SegD1 = 0 has no step point, and objSkPt(0) is still empty, so
            ' its contour line starts at the origin.
            If (i = 0 And segHoehe = 0) Then
                objSkLKreis(j) = objSkLPts.AddByTwoPoints(objAusgangsPunkt, objSkPt(1))
            Else
                objSkLKreis(j) = objSkLPts.AddByTwoPoints(objSkPt(0), objSkPt(1))
            End If
            xmlAttribute = xmlDoc.CreateAttribute("hID")
            contextID = oDoc.ReferenceKeyManager.CreateKeyContext()
            objSkLKreis(j).GetReferenceKey(keyBuffer, contextID)
            xmlAttribute.Value = oDoc.ReferenceKeyManager.KeyToString(keyBuffer)
            xmlElement.SetAttributeNode(xmlAttribute)

            xmlDoc.DocumentElement.AppendChild(xmlElement)
            ' objSkLines and segIDs are parallel arrays. Index z holds a segment's contour line and
            ' its SegID for the radius dimensions below.
            ReDim Preserve objSkLines(z)
            ReDim Preserve segIDs(z)
            objSkLines(z) = objSkLKreis(j)
            segIDs(z) = shaft.GetSegment(i).SegID
            z = z + 1
            ' Each length-dimension text is placed at the segment's start x and 2 cm higher than
            ' the one before, so the texts do not overlap.
            objCentr2DPt = objTG.CreatePoint2d(d1, d2)
            ' The dimension runs from the origin to the end of this segment, so each "_l"
            ' parameter is cumulative. Lengths 30 and 50 give 3 and 8 cm.
            objLengthConstraint = objBaseSketch.DimensionConstraints.AddTwoPointDistance(objSkLKreis(0).StartSketchPoint, objSkLKreis(j).EndSketchPoint, DimensionOrientationEnum.kHorizontalDim, objCentr2DPt, False)
            objParameter = objLengthConstraint.Parameter
            objParameter.Name = paramPrefix & "_eA_ID" & shaft.GetSegment(i).SegID & "_l"
            d1 = d1 + segBreite
            d2 = d2 + 2
            j = j + 1
            ' The array is always kept one slot longer than the lines drawn, so the next line, and
            ' the closing line after the loop, have a free slot.
            ReDim Preserve objSkLKreis(j)
            eX = eX + segBreite
            precD = hoe
        Next

        ' Closes the contour with a vertical line from the last end point down to the axis at x =
        ' eX.
        objSkPt(0) = objSkPts.Add(objTG.CreatePoint2d(eX, 0))
        objSkLKreis(j) = objSkLPts.AddByTwoPoints(objSkPt(1), objSkPt(0))

        xmlElement = xmlDoc.CreateElement("ende")
        xmlAttribute = xmlDoc.CreateAttribute("vID")
        contextID = oDoc.ReferenceKeyManager.CreateKeyContext()
        objSkLKreis(j).GetReferenceKey(keyBuffer, contextID)
        xmlAttribute.Value = oDoc.ReferenceKeyManager.KeyToString(keyBuffer)
        xmlElement.SetAttributeNode(xmlAttribute)

        objBaseSketch.GeometricConstraints.AddVertical(objSkLKreis(j))

        ' The axis line runs back to the origin and is returned through objSkL; every radial
        ' dimension below is measured from it.
        objSkL = objSkLPts.AddByTwoPoints(objSkPt(0), objAusgangsPunkt)
        xmlAttribute = xmlDoc.CreateAttribute("hID")
        contextID = oDoc.ReferenceKeyManager.CreateKeyContext()
        objSkL.GetReferenceKey(keyBuffer, contextID)
        xmlAttribute.Value = oDoc.ReferenceKeyManager.KeyToString(keyBuffer)
        xmlElement.SetAttributeNode(xmlAttribute)

        xmlDoc.DocumentElement.AppendChild(xmlElement)
        ' Each segment's start point gets a "_d1" offset from the axis, with the text 1 cm below
        ' the axis.
        For lineNr As Integer = 0 To z - 1
            objCentr2DPt = objTG.CreatePoint2d(objSkLines(lineNr).StartSketchPoint.Geometry.X, -1)
            objDimConstraint = objBaseSketch.DimensionConstraints.AddOffset(objSkL, objSkLines(lineNr).StartSketchPoint, objCentr2DPt, False, False)
            objParameter = objDimConstraint.Parameter
            objParameter.Name = paramPrefix & "_eA_ID" & segIDs(lineNr) & "_d1"

            ' A "_d2" is added only where a step follows. Without a step, the next segment's "_d1"
            ' already fixes this shared point, and a second dimension would over-constrain it.
            If lineNr < z - 1 Then
                If Not (objSkLines(lineNr).EndSketchPoint.Geometry.Y = objSkLines(lineNr + 1).StartSketchPoint.Geometry.Y) Then
                    objCentr2DPt = objTG.CreatePoint2d(objSkLines(lineNr).EndSketchPoint.Geometry.X - 1, -2)
                    objDimConstraint = objBaseSketch.DimensionConstraints.AddOffset(objSkL, objSkLines(lineNr).EndSketchPoint, objCentr2DPt, False, False)
                    objParameter = objDimConstraint.Parameter
                    objParameter.Name = paramPrefix & "_eA_ID" & segIDs(lineNr) & "_d2"
                End If
            Else
                ' The last segment always gets "_d2", since no later segment dimensions its end
                ' point.
                objCentr2DPt = objTG.CreatePoint2d(objSkLines(lineNr).EndSketchPoint.Geometry.X, -1)
                objDimConstraint = objBaseSketch.DimensionConstraints.AddOffset(objSkL, objSkLines(lineNr).EndSketchPoint, objCentr2DPt, False, False)
                objParameter = objDimConstraint.Parameter
                objParameter.Name = paramPrefix & "_eA_ID" & segIDs(lineNr) & "_d2"
            End If
        Next

        ' The horizontal axis and the grounded origin fix the outline's position, so only the
        ' named dimensions set its shape.
        objBaseSketch.GeometricConstraints.AddHorizontal(objSkL)

        objBaseSketch.GeometricConstraints.AddGround(objSkLKreis(0).StartSketchPoint)
        objBaseProfile = objBaseSketch.Profiles.AddForSolid()

        '---------------Komponenten freigeben-----------------------------
        If Not oDoc Is Nothing Then
            Marshal.ReleaseComObject(oDoc)
            oDoc = Nothing
        End If
        If Not (objTG Is Nothing) Then
            Marshal.ReleaseComObject(objTG)
            objTG = Nothing
        End If

        If Not (objSkLPts Is Nothing) Then
            Marshal.ReleaseComObject(objSkLPts)
            objSkLPts = Nothing
        End If

        If Not (objCentr2DPt Is Nothing) Then
            Marshal.ReleaseComObject(objCentr2DPt)
            objCentr2DPt = Nothing
        End If

        If Not (objLengthConstraint Is Nothing) Then
            Marshal.ReleaseComObject(objLengthConstraint)
            objLengthConstraint = Nothing

        End If
        If Not (objParameter Is Nothing) Then
            Marshal.ReleaseComObject(objParameter)
            objParameter = Nothing

        End If
        If Not (objDimConstraint Is Nothing) Then
            Marshal.ReleaseComObject(objDimConstraint)
            objDimConstraint = Nothing

        End If

        ' objSkLines holds the same sketch lines as objSkLKreis; both arrays are walked and their
        ' wrappers released.
        If Not (objSkLKreis Is Nothing) Then
            For i = 0 To objSkLKreis.Length - 1
                If Not (objSkLKreis(i) Is Nothing) Then
                    Marshal.ReleaseComObject(objSkLKreis(i))
                    objSkLKreis(i) = Nothing
                End If
            Next
        End If

        If Not (objSkLines Is Nothing) Then
            For i = 0 To objSkLines.Length - 1
                If Not (objSkLines(i) Is Nothing) Then
                    Marshal.ReleaseComObject(objSkLines(i))
                    objSkLines(i) = Nothing
                End If
            Next
        End If
    End Sub

End Module
