' Builds the axial bore of the shaft part in Inventor. MakeBohrung first checks whether any hollow
' segment of the shared shaft object has a nonzero diameter. If one does, it prepares a sketch
' with a grounded construction axis, has MakeSkizzeBohrung draw and dimension the bore profile
' from the hollow segments, and revolves that profile as a full cut. While drawing,
' MakeSkizzeBohrung appends HollowSegment, HollowEnde and Ursprung elements to the caller's XML
' document; these hold reference key strings of the new sketch entities, and the document must
' already have a root element. SaveLinienXMLtoCAD stores such an XML document as a string
' attribute on a feature. The COM references still held in local variables are released explicitly
' at the end of each method.
Option Strict Off
Option Explicit On


Imports System.Math
Imports Inventor
Imports System.Runtime.InteropServices
Imports obtevan.Allgemeines
Imports obtevan.ClShaftSegment


Partial Friend Module INV

    '-----------------------
    Public Sub MakeBohrung(ByRef gobjDocument As PartDocument, ByRef xmlDoc As System.Xml.XmlDocument)

        Dim objInvDoc As Document
        Dim objInvCompDef As ComponentDefinition
        Dim objInvTransGeo As TransientGeometry
        Dim objBaseSketch As PlanarSketch
        Dim objInvSkPts As SketchPoints
        Dim objInvSkLines As SketchLines

        Dim objUrsprung(1) As SketchPoint
        Dim objLinie As SketchLine
        Dim objProfile As Profile
        Dim objRevolve As RevolveFeature

        ' Sketch, features and transient geometry are taken from the application's active
        ' document; only the sketch plane is taken from gobjDocument.
        objInvDoc = InvApp.ActiveDocument
        objInvCompDef = objInvDoc.ComponentDefinition
        objInvTransGeo = InvApp.TransientGeometry

        'Bohrung (Skizze und Feature)
        Dim ex_bohrung As Boolean = False
        ' A bore exists as soon as one hollow segment has D1 or D2 above zero. With no hollow
        ' segments, or only zero diameters, the method creates nothing and releases nothing.
        If shaft.CountHollowSegments() > 0 Then
            For w = 0 To (shaft.CountHollowSegments() - 1)
                If shaft.GetHollowSegment(w).SegD1 > 0.0 Or shaft.GetHollowSegment(w).SegD2 > 0 Then
                    ex_bohrung = True
                End If
            Next w
        End If

        If ex_bohrung Then
            ' Work plane item 3 of the part hosts the bore sketch. The profile is drawn in its 2D
            ' coordinates, with x along the shaft axis and y as the radius.
            objBaseSketch = objInvCompDef.Sketches.Add(gobjDocument.ComponentDefinition.WorkPlanes.Item(3))
            objInvSkPts = objBaseSketch.SketchPoints
            objInvSkLines = objBaseSketch.SketchLines

            ' Two grounded points on y = 0, left of the origin, fix a line on the x axis that
            ' serves as the revolve axis. Lying at negative x keeps it away from the profile,
            ' which is drawn from x = 0 to the right.
            objUrsprung(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(-1, 0), False)
            objUrsprung(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(-0.5, 0), False)
            With objBaseSketch.GeometricConstraints
                .AddGround(objUrsprung(0))
                .AddGround(objUrsprung(1))
            End With

            objLinie = objInvSkLines.AddByTwoPoints(objUrsprung(0), objUrsprung(1))
            ' As a construction line, the axis is not taken into the solid profile that
            ' AddForSolid builds from the closed loops.
            objLinie.Construction = True

            'hier Skizze Abdrehung (XY-Ebene) Bohrung
            Call MakeSkizzeBohrung(objBaseSketch, xmlDoc)
            ' AddForSolid(True) gathers every closed loop drawn by MakeSkizzeBohrung into one
            ' profile. Bored sections separated by solid segments form separate loops and are all
            ' cut in the same revolve.
            objProfile = objBaseSketch.Profiles.AddForSolid(True)

            'Bohrung
            objRevolve = objInvCompDef.Features.RevolveFeatures.AddFull(objProfile, _
                                                                        objLinie, PartFeatureOperationEnum.kCutOperation) 'hier kCutOperation

            ' Each held reference is released once and then set to Nothing, so the runtime
            ' wrappers stop holding the Inventor objects.
            If Not objInvDoc Is Nothing Then
                Call Marshal.ReleaseComObject(objInvDoc)
                objInvDoc = Nothing
            End If
            If Not objInvCompDef Is Nothing Then
                Call Marshal.ReleaseComObject(objInvCompDef)
                objInvCompDef = Nothing
            End If
            If Not objInvTransGeo Is Nothing Then
                Call Marshal.ReleaseComObject(objInvTransGeo)
                objInvTransGeo = Nothing
            End If
            If Not objBaseSketch Is Nothing Then
                Call Marshal.ReleaseComObject(objBaseSketch)
                objBaseSketch = Nothing
            End If
            If Not objInvSkLines Is Nothing Then
                Call Marshal.ReleaseComObject(objInvSkLines)
                objInvSkLines = Nothing
            End If
            If Not objInvSkPts Is Nothing Then
                Call Marshal.ReleaseComObject(objInvSkPts)
                objInvSkPts = Nothing
            End If
            If Not objLinie Is Nothing Then
                Call Marshal.ReleaseComObject(objLinie)
                objLinie = Nothing
            End If
            If Not objProfile Is Nothing Then
                Call Marshal.ReleaseComObject(objProfile)
                objProfile = Nothing
            End If
            If Not objRevolve Is Nothing Then
                Call Marshal.ReleaseComObject(objRevolve)
                objRevolve = Nothing
            End If
            If Not objUrsprung Is Nothing Then
                For i As Integer = 0 To (objUrsprung.Length - 1)
                    If Not objUrsprung(i) Is Nothing Then
                        Call Marshal.ReleaseComObject(objUrsprung(i))
                        objUrsprung(i) = Nothing
                    End If
                Next
            End If

        End If  'von if ex_bohrung
        '-----------

    End Sub

    '-----------------------
    Public Sub MakeSkizzeBohrung(ByRef objBaseSketch As PlanarSketch, ByRef xmlDoc As System.Xml.XmlDocument)

        Dim objInvDoc As Document
        Dim objInvSkPts As SketchPoints
        Dim objInvSkLines As SketchLines
        ' Scratch pair for the two endpoints of each new line, overwritten for every line.
        Dim objPunkte(1) As SketchPoint
        Dim objInvTransGeo As TransientGeometry
        ' Every profile line in drawing order. After each line the array grows by one, so its last
        ' slot is normally empty and HSeg is the index where the next line goes.
        Dim objLinien(0) As SketchLine
        Dim myUrsprung As SketchPoint

        Dim xmlElement As System.Xml.XmlElement
        Dim xmlAttr As System.Xml.XmlAttribute

        ' Lines along the axis (y = 0) that close each bored section; pt_nr is the index the next
        ' one gets.
        Dim objHUrsprung(0) As SketchLine
        Dim pt As Point2d = Nothing
        Dim dimension As TwoPointDistanceDimConstraint = Nothing
        Dim para As Inventor.Parameter = Nothing

        Dim objHASP(0) As SketchLine
        Dim dcons As DimensionConstraint = Nothing
        Dim endlinie As SketchLine = Nothing
        Dim i As Short = 0
        Dim z As Integer
        Dim segBreite As Double
        Dim x_start As Double
        Dim y_start As Double
        Dim y_end As Double
        Dim segHoehe As Double
        Dim hsegs As Boolean = False
        ' nst becomes true at the first segment with D1 and D2 both zero and stays true; it
        ' selects how the profile is closed after the loop. hsegs flags only the current segment.
        Dim nst As Boolean = False
        ' ht_t is the x position where the most recent segment without bore ends, and 0 until such
        ' a segment is met.
        Dim ht_t As Double
        Dim keyContext As Integer
        Dim hbuffer(0) As Byte
        Dim paramPrefix As String
        Dim HSeg As Short
        Dim pt_nr As Short
        Dim k As Short
        Dim segIDs(0) As Integer
        Dim keyString As String = ""

        objInvDoc = InvApp.ActiveDocument

        objInvTransGeo = InvApp.TransientGeometry
        objInvSkPts = objBaseSketch.SketchPoints
        objInvSkLines = objBaseSketch.SketchLines

        ' Grounded origin point; every axial length dimension is measured from it.
        myUrsprung = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(0, 0), False) 'Konstruktionspunkt
        objBaseSketch.GeometricConstraints.AddGround(myUrsprung)

        ' The sketch name, without spaces, prefixes each parameter name created here, as in
        ' prefix_eA_ID<SegID>_l.
        paramPrefix = objBaseSketch.Name
        paramPrefix = paramPrefix.Replace(" ", "")
        x_start = 0   'x-Startpunkt
        y_start = 0    'y-Startpunkt
        z = 0
        nst = False
        ht_t = 0
        hsegs = False
        HSeg = 0
        pt_nr = 0
        k = 0

        'Berechnung zwecks Bemaßung: max. Höhe bestimmen 
        Dim ht As Double = 0
        ' Finds the largest D1 or D2 over all segments. As a radius in cm minus 1, and raised by 2
        ' per segment, this gives the y height of the axial dimension texts. Example: a largest
        ' diameter of 40 gives 40 / 20 - 1 = 1, so the first segment's dimension sits at y = 3 and
        ' the next at y = 5.
        For z = 0 To (shaft.CountHollowSegments - 1)
            If (shaft.GetHollowSegment(z).SegD1 > ht) Then
                ht = shaft.GetHollowSegment(z).SegD1
            End If
            If (shaft.GetHollowSegment(z).SegD2 > ht) Then
                ht = shaft.GetHollowSegment(z).SegD2
            End If
        Next z
        ht = ht / 20 - 1    'Durchmesser angeben, /2 -> Radius   abzüglich Wert HSh.We

        For i = 0 To (shaft.CountHollowSegments - 1)
            ht = ht + 2
            ' Lengths are divided by 10 and diameters by 20, giving centimetres, Inventor's
            ' internal length unit, and radius instead of diameter. SegD1 = 10 becomes a radius of
            ' 0.5.
            segBreite = shaft.GetHollowSegment(i).SegLength / 10 'Längenangabe in cm umwandeln
            segHoehe = shaft.GetHollowSegment(i).SegD1 / 20    'Durchmesser angeben, /2 -> Radius
            ' y_end is the radius at the segment's right end. Equal D1 and D2 give a cylindrical
            ' section, different values a conical one.
            If shaft.GetHollowSegment(i).SegD1 = shaft.GetHollowSegment(i).SegD2 Then
                y_end = segHoehe
            Else
                y_end = shaft.GetHollowSegment(i).SegD2 / 20    'Durchmesser angeben, /2 -> Radius
            End If

            'Eigenschaft HSegment (Check D1, D2) speichern
            xmlElement = xmlDoc.CreateElement("HollowSegment")
            ' Each segment gets one HollowSegment element with its SegID. vID stays empty unless a
            ' step line is drawn at the segment's start.
            xmlAttr = xmlDoc.CreateAttribute("ID")
            xmlAttr.Value = shaft.GetHollowSegment(i).SegID
            xmlElement.SetAttributeNode(xmlAttr)
            xmlAttr = xmlDoc.CreateAttribute("vID")

            ' If the start radius differs from the previous end radius, there is a step. It is
            ' drawn as a vertical line at x_start from y_start to segHoehe, and its key becomes
            ' vID.
            If Not y_start = segHoehe Then
                objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, y_start), False)  'Punkt 1
                objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, segHoehe), False)  'Punkt 2
                objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))
                'vertikale x-Linie: 
                objBaseSketch.GeometricConstraints.AddVertical(objLinien(HSeg), True)
                ' A reference key, converted to a string, lets this line be looked up again in the
                ' document later.
                keyContext = objInvDoc.ReferenceKeyManager.CreateKeyContext()
                objLinien(HSeg).GetReferenceKey(hbuffer, keyContext)
                xmlAttr.Value = objInvDoc.ReferenceKeyManager.KeyToString(hbuffer)
                HSeg = HSeg + 1
                ' Keeps an empty slot ready at index HSeg for the next line.
                ReDim Preserve objLinien(HSeg)
            End If
            xmlElement.SetAttributeNode(xmlAttr)

            'Abdrehung: max. Höhe bestimmen
            'Fall: kein Abdrehung HSegment
            If segHoehe = 0 And y_end = 0 Then
                hsegs = True
                nst = True
            End If

            ' A bored segment gets its inner contour as one line from (x_start, segHoehe) to
            ' (x_start + segBreite, y_end). Its key goes into hID, and the element is appended. On
            ' every path through this If, each segment appends exactly one element.
            If Not hsegs Then
                'Linie für Abdrehung
                objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, segHoehe), False)  'Punkt 1
                objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d((x_start + segBreite), y_end), False)  'Punkt 2
                objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))

                'Abdrehung speichern
                xmlAttr = xmlDoc.CreateAttribute("hID")
                keyContext = objInvDoc.ReferenceKeyManager.CreateKeyContext()
                objLinien(HSeg).GetReferenceKey(hbuffer, keyContext)
                xmlAttr.Value = objInvDoc.ReferenceKeyManager.KeyToString(hbuffer)
                xmlElement.SetAttributeNode(xmlAttr)
                xmlDoc.DocumentElement.AppendChild(xmlElement)

                ' objHASP and segIDs are parallel arrays holding the profile line and SegID of each
                ' segment with bore; k is their length.
                ReDim Preserve objHASP(k)
                ReDim Preserve segIDs(k)
                objHASP(k) = objLinien(HSeg)
                segIDs(k) = shaft.GetHollowSegment(i).SegID
                k = k + 1
                '-------

                'hier Bemaßung x-Achse
                If (ht_t = x_start And Not ht_t = 0 And y_start = 0) Then
                    ht = ht - 1
                    pt = objInvTransGeo.CreatePoint2d((objLinien(HSeg).StartSketchPoint.Geometry.X) / 2, ht)
                    dimension = objBaseSketch.DimensionConstraints.AddTwoPointDistance(myUrsprung, objLinien(HSeg).StartSketchPoint, _
                                DimensionOrientationEnum.kHorizontalDim, pt, False)
                    para = dimension.Parameter
                    para.Name = paramPrefix + "_eA_ID" + CStr(shaft.GetHollowSegment(i - 1).SegID) + "_l"
                    ht = ht + 1
                End If

                ' The axial position of the segment's end is measured horizontally from the
                ' origin. The text is placed at half that x, at height ht.
                pt = objInvTransGeo.CreatePoint2d((objLinien(HSeg).EndSketchPoint.Geometry.X) / 2, ht)
                dimension = objBaseSketch.DimensionConstraints.AddTwoPointDistance(myUrsprung, objLinien(HSeg).EndSketchPoint, _
                            DimensionOrientationEnum.kHorizontalDim, pt, False)
                para = dimension.Parameter
                para.Name = paramPrefix + "_eA_ID" + CStr(shaft.GetHollowSegment(i).SegID) + "_l"


                HSeg = HSeg + 1
                ReDim Preserve objLinien(HSeg)
            Else
                ' A segment without bore that follows a bored section (x_start is neither 0 nor
                ' the end of an earlier gap) closes that section. It draws a line on the axis from
                ' x_start back to ht_t, where the section began, and stores it in objHUrsprung;
                ' hID stays empty.
                If Not x_start = 0 And Not x_start = ht_t Then
                    xmlAttr = xmlDoc.CreateAttribute("hID")
                    xmlElement.SetAttributeNode(xmlAttr)
                    xmlDoc.DocumentElement.AppendChild(xmlElement)

                    objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, segHoehe), False)  'Punkt 4
                    objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(ht_t, y_end), False)  'Punkt 3
                    objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))
                    ReDim Preserve objHUrsprung(pt_nr)
                    objHUrsprung(objHUrsprung.Length - 1) = objLinien(HSeg)
                    HSeg = HSeg + 1
                    pt_nr = pt_nr + 1
                    ReDim Preserve objLinien(HSeg)
                Else
                    ' A segment without bore at the very start, or right after another one, has
                    ' nothing to close and only records its element.
                    xmlAttr = xmlDoc.CreateAttribute("hID")
                    xmlElement.SetAttributeNode(xmlAttr)
                    xmlDoc.DocumentElement.AppendChild(xmlElement)
                End If

            End If
            x_start = (x_start + segBreite)
            y_start = y_end    'y-Startwert von t1 für die nächste Linie = y-Endwert

            'Bedingung Abdrehung (y-Startwert = 0 und y-Endwert = 0) wahr
            If (segHoehe = 0 And y_end = 0) Then
                ht_t = x_start
            End If
            hsegs = False
        Next i
        '-----------

        If y_start > 0 Then
            objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, y_start), False)  'Punkt 2
            objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, 0), False)  'Punkt 1
            objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))
            objBaseSketch.GeometricConstraints.AddVertical(objLinien(HSeg), True)

            keyContext = objInvDoc.ReferenceKeyManager.CreateKeyContext()
            objLinien(HSeg).GetReferenceKey(hbuffer, keyContext)
            keyString = objInvDoc.ReferenceKeyManager.KeyToString(hbuffer)

            HSeg = HSeg + 1
            ReDim Preserve objLinien(HSeg)
        End If

        ' The last section is closed along the axis. Without any bore-less segment, one line runs
        ' from the end back to x = 0; otherwise it runs back to ht_t, the start of the last bored
        ' section.
        If Not nst Then
            objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, 0), False)  'Punkt 2 (((x-Startwert + Segmentbreite), y-Startwert)
            objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(0, 0), False)  'Punkt 1 (x-Startwert, y-Startwert)
            objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))
            objBaseSketch.GeometricConstraints.AddHorizontal(objLinien(HSeg), True)

            ReDim Preserve objHUrsprung(pt_nr)
            objHUrsprung(objHUrsprung.Length - 1) = objLinien(HSeg)
        Else
            'Abdrehung
            If Not x_start = ht_t Then
                objPunkte(0) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(x_start, 0), False)  'Punkt 2 (((x-Startwert + Segmentbreite), y-Startwert)
                objPunkte(1) = objInvSkPts.Add(objInvTransGeo.CreatePoint2d(ht_t, 0), False)  'Punkt 1 (x-Startwert, y-Startwert)
                objLinien(HSeg) = objInvSkLines.AddByTwoPoints(objPunkte(0), objPunkte(1))
                objBaseSketch.GeometricConstraints.AddHorizontal(objLinien(HSeg), True)
                ReDim Preserve objHUrsprung(pt_nr)
                objHUrsprung(objHUrsprung.Length - 1) = objLinien(HSeg)
            Else
                ' If the last segment had no bore, nothing is left to close. Stepping back makes
                ' HSeg index the last drawn line rather than the empty spare slot.
                HSeg = HSeg - 1
            End If
        End If

        'SketchObjekt auf gleicher x-Achse ausrichten
        Dim Segp1 As Integer = 0
        For z = 0 To HSeg - 1
            If objLinien(z).EndSketchPoint.Geometry.X = objLinien(z + 1).StartSketchPoint.Geometry.X And   'Endpunkt der Linien liegen aufeinander -> merge
               objLinien(z).EndSketchPoint.Geometry.Y = objLinien(z + 1).StartSketchPoint.Geometry.Y Then
                objLinien(z).EndSketchPoint.Merge(objLinien(z + 1).StartSketchPoint)
            Else
                If objLinien(z).EndSketchPoint.Geometry.X = objLinien(Segp1).StartSketchPoint.Geometry.X And   'Endpunkt der Linien liegen aufeinander -> merge
                    objLinien(z).EndSketchPoint.Geometry.Y = objLinien(Segp1).StartSketchPoint.Geometry.Y Then
                    objLinien(z).EndSketchPoint.Merge(objLinien(Segp1).StartSketchPoint)
                    Segp1 = z + 1
                End If

            End If
        Next z
        'letzte Linie
        If objLinien(HSeg).EndSketchPoint.Geometry.X = objLinien(Segp1).StartSketchPoint.Geometry.X And   'Endpunkt der Linien liegen aufeinander -> merge
            objLinien(HSeg).EndSketchPoint.Geometry.Y = objLinien(Segp1).StartSketchPoint.Geometry.Y Then
            ' The final line closes the last open loop onto its first line.
            objLinien(HSeg).EndSketchPoint.Merge(objLinien(Segp1).StartSketchPoint)
        End If


        '--------------------
        'Bemaßung y-Achse = Segmentdurchmesser  
        Dim d As Integer = 0
        ' Dimensions each bore line's start and end radius as an offset from the axis line of its
        ' own loop. That line is the first objHUrsprung entry whose start x lies at or right of
        ' the point, since each axis line starts at its loop's right end. In the example above,
        ' the bore starting at x = 5 skips the line starting at x = 2 and uses the one starting at
        ' x = 6.
        For d = 0 To k - 1
            ' A start radius of 0 needs no dimension. Otherwise the parameter gets the suffix _d1.
            If Not objHASP(d).StartSketchPoint.Geometry.Y = 0 Then
                'Startpunkt 
                For dc = 0 To (objHUrsprung.Length - 1)
                    If Not objHASP(d).StartSketchPoint.Geometry.X > objHUrsprung(dc).StartSketchPoint.Geometry.X Then
                        endlinie = objHUrsprung(dc)
                        Exit For
                    End If
                Next

                pt = objInvTransGeo.CreatePoint2d(objHASP(d).StartSketchPoint.Geometry.X, -1)
                dcons = objBaseSketch.DimensionConstraints.AddOffset(endlinie, _
                                                         objHASP(d).StartSketchPoint, pt, False, False)
                para = dcons.Parameter
                para.Name = paramPrefix & "_eA_ID" & CStr(segIDs(d)) & "_d1"
            End If

            'Endpunkt 
            If (d < k - 1) Then 'Endpunkt des vorletzten hSegments
                ' The end radius of any bore but the last is skipped in two cases: when it is 0,
                ' or when it coincides with the next bore's start, which gets its own _d1
                ' dimension.
                If Not ((objHASP(d).EndSketchPoint.Geometry.Y = objHASP(d + 1).StartSketchPoint.Geometry.Y And _
                   objHASP(d).EndSketchPoint.Geometry.X = objHASP(d + 1).StartSketchPoint.Geometry.X) Or _
                   objHASP(d).EndSketchPoint.Geometry.Y = 0) Then
                    For dc = 0 To (objHUrsprung.Length - 1)
                        If Not objHASP(d).EndSketchPoint.Geometry.X > objHUrsprung(dc).StartSketchPoint.Geometry.X Then
                            endlinie = objHUrsprung(dc)
                            Exit For
                        End If
                    Next
                    ' This text sits at y = -2, below the _d1 texts at y = -1.
                    pt = objInvTransGeo.CreatePoint2d(objHASP(d).EndSketchPoint.Geometry.X - 1, -2)
                    dcons = objBaseSketch.DimensionConstraints.AddOffset(endlinie, _
                                                                 objHASP(d).EndSketchPoint, pt, False, False)
                    para = dcons.Parameter
                    para.Name = paramPrefix & "_eA_ID" & CStr(segIDs(d)) & "_d2"
                End If

            Else
                ' The last bore's end radius is dimensioned whenever it is not 0.
                If Not objHASP(d).EndSketchPoint.Geometry.Y = 0 Then
                    For dc = 0 To (objHUrsprung.Length - 1)
                        If Not objHASP(d).EndSketchPoint.Geometry.X > objHUrsprung(dc).StartSketchPoint.Geometry.X Then
                            endlinie = objHUrsprung(dc)
                            Exit For
                        End If
                    Next

                    pt = objInvTransGeo.CreatePoint2d(objHASP(d).EndSketchPoint.Geometry.X, -1)
                    dcons = objBaseSketch.DimensionConstraints.AddOffset(endlinie, _
                                                                objHASP(d).EndSketchPoint, pt, False, False)

                    para = dcons.Parameter
                    para.Name = paramPrefix & "_eA_ID" & CStr(segIDs(d)) & "_d2"
                End If
            End If
        Next d
        '-----------

        For dc = 0 To (objHUrsprung.Length - 1)
            ' Adds one HollowEnde element per axis line, with the line's index as ID. The vertical
            ' closing line's key, if one was drawn, goes only into the last element.
            xmlElement = xmlDoc.CreateElement("HollowEnde")
            xmlAttr = xmlDoc.CreateAttribute("ID")
            xmlAttr.Value = CStr(dc)
            xmlElement.SetAttributeNode(xmlAttr)
            xmlAttr = xmlDoc.CreateAttribute("vID")
            If dc = (objHUrsprung.Length - 1) And Not keyString.Equals("") Then
                xmlAttr.Value = keyString
            End If
            xmlElement.SetAttributeNode(xmlAttr)


            xmlAttr = xmlDoc.CreateAttribute("hID")
            keyContext = objInvDoc.ReferenceKeyManager.CreateKeyContext()
            objHUrsprung(dc).GetReferenceKey(hbuffer, keyContext)
            xmlAttr.Value = objInvDoc.ReferenceKeyManager.KeyToString(hbuffer)
            xmlElement.SetAttributeNode(xmlAttr)
            xmlDoc.DocumentElement.AppendChild(xmlElement)
        Next dc


        'collinear 
        For ln = 1 To (objHUrsprung.Length - 1)
            ' Makes every axis line collinear with the first, then grounds the first, so all loops
            ' rest on the same fixed axis.
            objBaseSketch.GeometricConstraints.AddCollinear(objHUrsprung(0), objHUrsprung(ln), True, True)
        Next
        objBaseSketch.GeometricConstraints.AddGround(objHUrsprung(0))

        'Coincident
        If objLinien(0).StartSketchPoint.Geometry.X = 0 Then
            ' Ties the first line's start to the origin when the profile begins at x = 0.
            objBaseSketch.GeometricConstraints.AddCoincident(myUrsprung, objLinien(0).StartSketchPoint)
        End If

        ' The Ursprung element records the origin point's key.
        xmlElement = xmlDoc.CreateElement("Ursprung")
        xmlAttr = xmlDoc.CreateAttribute("ID")
        keyContext = objInvDoc.ReferenceKeyManager.CreateKeyContext()
        myUrsprung.GetReferenceKey(hbuffer, keyContext)
        xmlAttr.Value = objInvDoc.ReferenceKeyManager.KeyToString(hbuffer)
        xmlElement.SetAttributeNode(xmlAttr)
        xmlDoc.DocumentElement.AppendChild(xmlElement)


        ' Only the objects still referenced here are released. The points, dimensions and
        ' parameters overwritten inside the loops are not.
        If Not objInvDoc Is Nothing Then
            Call Marshal.ReleaseComObject(objInvDoc)
            objInvDoc = Nothing
        End If
        If Not objInvSkPts Is Nothing Then
            Call Marshal.ReleaseComObject(objInvSkPts)
            objInvSkPts = Nothing
        End If
        If Not objInvSkLines Is Nothing Then
            Call Marshal.ReleaseComObject(objInvSkLines)
            objInvSkLines = Nothing
        End If
        If Not objInvTransGeo Is Nothing Then
            Call Marshal.ReleaseComObject(objInvTransGeo)
            objInvTransGeo = Nothing
        End If
        If Not myUrsprung Is Nothing Then
            Call Marshal.ReleaseComObject(myUrsprung)
            myUrsprung = Nothing
        End If
        If Not pt Is Nothing Then
            Call Marshal.ReleaseComObject(pt)
            pt = Nothing
        End If
        If Not dimension Is Nothing Then
            Call Marshal.ReleaseComObject(dimension)
            dimension = Nothing
        End If
        If Not para Is Nothing Then
            Call Marshal.ReleaseComObject(para)
            para = Nothing
        End If
        If Not dcons Is Nothing Then
            Call Marshal.ReleaseComObject(dcons)
            dcons = Nothing
        End If
        If Not endlinie Is Nothing Then
            Call Marshal.ReleaseComObject(endlinie)
            endlinie = Nothing
        End If
        If Not objPunkte Is Nothing Then
            For i = 0 To (objPunkte.Length - 1)
                If Not objPunkte(i) Is Nothing Then
                    Call Marshal.ReleaseComObject(objPunkte(i))
                    objPunkte(i) = Nothing
                End If
            Next
        End If
        If Not objLinien Is Nothing Then
            For i = 0 To (objLinien.Length - 1)
                If Not objLinien(i) Is Nothing Then
                    Call Marshal.ReleaseComObject(objLinien(i))
                    objLinien(i) = Nothing
                End If
            Next
        End If
        If Not objHASP Is Nothing Then
            For i = 0 To (objHASP.Length - 1)
                If Not objHASP(i) Is Nothing Then
                    Call Marshal.ReleaseComObject(objHASP(i))
                    objHASP(i) = Nothing
                End If
            Next
        End If
        If Not objHUrsprung Is Nothing Then
            For i = 0 To (objHUrsprung.Length - 1)
                If Not objHUrsprung(i) Is Nothing Then
                    Call Marshal.ReleaseComObject(objHUrsprung(i))
                    objHUrsprung(i) = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole XML document as one string attribute on the given feature. An existing
    ''' attribute is overwritten; a missing attribute or attribute set is created first. InvFeat is
    ''' typed Object, so its members are resolved at run time.
    ''' </summary>
    Sub SaveLinienXMLtoCAD(ByRef InApp As Object, ByRef InvDoc As Object, ByRef InvFeat As Object, _
                       ByRef objXML As System.Xml.XmlDocument)
        Dim AttrSets As AttributeSets = Nothing
        Dim AttrSet As AttributeSet = Nothing
        Dim Attribute As Attribute = Nothing

        ' An error in the body jumps to Fehler. There it is shown in a message box and cleared,
        ' and execution falls through to the release code, so the caller is not interrupted.
        On Error GoTo Fehler

        'set attributseet variable to all attributsets of feature
        AttrSets = InvFeat.AttributeSets

        'check if AttrSets has AttributeSet "AttribNameGALBEDOR"
        If AttrSets.NameIsUsed("AttribNameGALBEDOR") Then
            'set AttributeSets variable to attributeSet "AttribNameGALBEDOR"
            If AttrSets.Item("AttribNameGALBEDOR").NameIsUsed("GALBEDOR_LinienXML") Then
                'set attribute variable to GALBEDOR_LinienXML
                Attribute = AttrSets.Item("AttribNameGALBEDOR").Item("GALBEDOR_LinienXML")
                'write Drehteileliste as string to feature attributes
                Attribute.Value = objXML.OuterXml
            Else
                'set attribute variable to new attribute "GALBEDOR_LinienXML"
                AttrSet = AttrSets.Item("AttribNameGALBEDOR")
                Attribute = AttrSet.Add("GALBEDOR_LinienXML", ValueTypeEnum.kStringType, objXML.OuterXml)
            End If
        Else
            'create new attribute set "AttribNameGALBEDOR"
            AttrSet = AttrSets.Add("AttribNameGALBEDOR")
            'set new attribute "GALBEDOR_LinienXML"
            Attribute = AttrSet.Add("GALBEDOR_LinienXML", ValueTypeEnum.kStringType, objXML.OuterXml)
        End If
        ' On success the error report is skipped.
        GoTo gutgemacht
Fehler:
        ' Err.Number is nonzero only if an error was raised.
        If Err.Number Then
            MsgBox(Err.Description, , msgboxHeadline)
            Err.Clear()
        End If
gutgemacht:
        If Not AttrSets Is Nothing Then
            Call Marshal.ReleaseComObject(AttrSets)
            AttrSets = Nothing
        End If
        If Not AttrSet Is Nothing Then
            Call Marshal.ReleaseComObject(AttrSet)
            AttrSet = Nothing
        End If
        If Not Attribute Is Nothing Then
            Call Marshal.ReleaseComObject(Attribute)
            Attribute = Nothing
        End If
    End Sub

End Module
