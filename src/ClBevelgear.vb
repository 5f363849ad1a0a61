' Loads the results of a bevel gear pair calculation from an XML document into public fields,
' taking the ritzel side when gearnr is 0 and the other gear otherwise. SetData first reads
' per-gear dimensions from every BevelGear element into paired _ritzel and _rad fields. It then
' reads the single-valued fields from the gear whose nr attribute matches gearnr, followed by
' pair, backlash and userInfo data. Last, it loads five separate profile XML files named by the
' matching ToothShape and converts their point lists into Point3D arrays through
' CreatePoint3DArray, which thins out near-duplicate points. Callers must check the Boolean
' result, because a failure part way through leaves the fields read before it already overwritten.
Imports System.Xml

Class ClBevelgear

   ''' <summary>
   ''' Sizes every per-profile array. SetData's profile loops use the literal range 0 To 4, which
   ''' covers the same five entries.
   ''' </summary>
   Public Const ANZAHLPROFILE As Integer = 5
   Public Const SPIRALMODULNAME As String = "SpiralBevelGearApplet"

   ''' <summary>
   ''' bk, d_aik and delta_aik are written only when the selected gear's AdendumReduction element
   ''' has a bk attribute. Otherwise they keep whatever values they held before.
   ''' </summary>
   Public bk As Double
   Public dB As Double
   Public dR As Double
   Public delta_aik As Double
   Public d_aik As Double
   Public innerTipCone As Double
   Public outerTipCone As Double
   Public innerRootCone As Double
   Public outerRootCone As Double
   ''' <summary>
   ''' Set to True only when the selected gear's AdendumReduction element carries bk, and to False
   ''' when that element exists without it. If the element is absent, the flag keeps its previous
   ''' value.
   ''' </summary>
   Public kopfkürzung As Boolean
   Public LA As Double
   Public lB As Double
   Public lR As Double
   Public LW As Double
   Public tB As Double
   Public tBB As Double
   Public tE As Double
   Public tH As Double
   Public toothTraceName As String
   ''' <summary>
   ''' The _ritzel fields come from the first BevelGear element in document order. The _rad fields
   ''' come from any later one, and the last such element wins; gearnr plays no part in this split.
   ''' </summary>
   Public teethCount_ritzel As Integer
   Public teethCount_rad As Integer
   Public shaftAngle As Double
   Public hypoidOffset As Double
   Public meanNormalModule As Double
   Public outerTransverseModule As Double
   ''' <summary>
   ''' True exactly when SetData was called with gearnr 0.
   ''' </summary>
   Public isRitzel As Boolean
   Public pitchDiameter_outer_ritzel As Double
   Public pitchDiameter_outer_rad As Double
   Public pitchDiameter_mean_ritzel As Double
   Public pitchDiameter_mean_rad As Double
   Public faceWidth As Double
   Public helixAngle As Double
   Public helixAngleDirection_ritzel As Boolean
   Public helixAngleDirection_rad As Boolean
   Public thicknessModificationCoefficient As Double
   Public profileShift As Double
   Public pressureAngle As Double
   Public accuracy_grade As Integer
   Public backlash_j_et_min As Double
   Public backlash_j_et_max As Double
   Public numberOfBladeGroups_ritzel As Integer
   Public numberOfBladeGroups_rad As Integer
   Public cutterRadius As Double

   ' Punktelisten für die Verzahnungsseiten
   Public kopfabrundungLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   ''' <summary>
   ''' Like the kopfabrundung array above, this and the following arrays hold one point array per
   ''' profile. Index s matches the s-th child of the selected ToothShape.
   ''' </summary>
   Public protuberanzgeradeLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public hauptschneideLeftPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public kopfabrundungRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public protuberanzgeradeRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public hauptschneideRightPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public tipPatchPunkteArray(ANZAHLPROFILE - 1)() As Point3D
   Public patchPunkteArray(ANZAHLPROFILE - 1)() As Point3D

   ''' <summary>
   ''' Assigned only at the end of a successful SetData, so a failed or cut-short call leaves the
   ''' previous document here.
   ''' </summary>
   Public XML_Data As XmlDocument                        ' An dieser Stelle evtl. die XML-Datei für gleiche Daten bereitstellen

   ''' <summary>
   ''' Read from the first userInfo element. If that element or its modulName attribute is missing,
   ''' the read throws and SetData returns False.
   ''' </summary>
   Public modulName As String                            'Typ zur Ermittlung der Methode im Excelsheet

   Public kopfrundungsradius_rho_ao_ritzel As Double
   Public kopfhoehe_h_aP_ritzel As Double

   Public fusshoehe_h_fP_ritzel As Double

   Public kopfrundungsradius_rho_ao_rad As Double
   Public kopfhoehe_h_aP_rad As Double
   Public fusshoehe_h_fP_rad As Double

   ''' <summary>
   ''' Clamped to zero when the B attribute is negative, e.g. -5 becomes 0.
   ''' </summary>
   Public bohrungsdurchmesser As Double

   Public faceAngle_ritzel As Double
   Public faceAngle_rad As Double
   Public rootAngle_ritzel As Double
   Public rootAngle_rad As Double
   Public pitchAngle_ritzel As Double
   Public pitchAngle_rad As Double
   Public wholeDepth_mean_ritzel As Double
   Public wholeDepth_mean_rad As Double
   Public wholeDepth_outer_ritzel As Double
   Public wholeDepth_outer_rad As Double
   Public wholeDepth_inner_ritzel As Double
   Public wholeDepth_inner_rad As Double
   Public addendum_mean_ritzel As Double
   Public addendum_mean_rad As Double
   Public addendum_outer_ritzel As Double
   Public addendum_outer_rad As Double
   Public addendum_inner_ritzel As Double
   Public addendum_inner_rad As Double
   Public dedendum_mean_ritzel As Double
   Public dedendum_mean_rad As Double
   Public dedendum_outer_ritzel As Double
   Public dedendum_outer_rad As Double
   Public dedendum_inner_ritzel As Double
   Public dedendum_inner_rad As Double
   Public circularToothThickness_outer_ritzel As Double
   Public circularToothThickness_outer_rad As Double
   Public circularToothThickness_mean_ritzel As Double
   Public circularToothThickness_mean_rad As Double
   Public adendumReduction_s_vam_ritzel As Double
   Public adendumReduction_s_vam_rad As Double
   Public coneDistance_outer_ritzel As Double
   Public coneDistance_outer_rad As Double
   Public coneDistance_mean_ritzel As Double
   Public coneDistance_mean_rad As Double
   Public coneDistance_inner_ritzel As Double
   Public coneDistance_inner_rad As Double
   Public accuracy_F_rT As Double

   ''' <summary>
   ''' Index 0 holds the comment of the first BevelGear and index 1 the comment of the last later
   ''' one.
   ''' </summary>
   Public comments(1) As String
   ' Die Platzhalter für die Steuerzeichen-Nummer, die im Code gewählt wurde
   Public steuerungszeichen0Replacement As String
   Public steuerungszeichen1Replacement As String

   ''' <summary>
   ''' Fills the fields in a fixed order: per-gear dimensions, selected-gear data, pair and
   ''' backlash, modulName, then profiles. It returns True only when every stage completes; any
   ''' exception is caught and yields False.
   ''' </summary>
   Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument, ByRef gearnr As Short) As Boolean
      Dim data As XmlNodeList
      Dim subData As XmlNodeList
      Dim subSubData As XmlNodeList
      Dim leftSideKopfabrundung(ANZAHLPROFILE - 1) As XmlNodeList
      Dim leftSideProtuberanzgerade(ANZAHLPROFILE - 1) As XmlNodeList
      Dim leftSideHauptschneide(ANZAHLPROFILE - 1) As XmlNodeList
      Dim rightSideKopfabrundung(ANZAHLPROFILE - 1) As XmlNodeList
      Dim rightSideProtuberanzgerade(ANZAHLPROFILE - 1) As XmlNodeList
      Dim rightSideHauptschneide(ANZAHLPROFILE - 1) As XmlNodeList
      Dim tipPatch(ANZAHLPROFILE - 1) As XmlNodeList
      Dim patch(ANZAHLPROFILE - 1) As XmlNodeList
      Dim xmlProfileData As XmlDocument
      Dim toothShapes As XmlNode = Nothing
      Try
         data = objCalcXML.GetElementsByTagName("BevelGear")
         ' The two placeholder numbers are swapped between the gears. Gear 0 gets 1 and 2, any
         ' other gear gets 2 and 1.
         If gearnr = 0 Then
            isRitzel = True
            steuerungszeichen0Replacement = 1
            steuerungszeichen1Replacement = 2
         Else
            isRitzel = False
            steuerungszeichen0Replacement = 2
            steuerungszeichen1Replacement = 1
         End If
         ' Every BevelGear is visited here, not just the selected one, so both gears' dimensions
         ' are available whichever gear is being built.
         For i As Integer = 0 To data.Count - 1
            If i = 0 Then
               teethCount_ritzel = XML.GetAttrValuedbl(data(i), "teethCount")
               helixAngleDirection_ritzel = XML.GetAttrValue(data(i), "helixAngleDirection")
               comments(0) = XML.GetAttrValue(data(i), "comment")
            Else
               teethCount_rad = XML.GetAttrValuedbl(data(i), "teethCount")
               helixAngleDirection_rad = XML.GetAttrValue(data(i), "helixAngleDirection")
               comments(1) = XML.GetAttrValue(data(i), "comment")
            End If

            subData = data(i).ChildNodes
            For s As Integer = 0 To subData.Count - 1
               ' Result supplies the per-gear dimension children plus the pitch, face and root
               ' angles read from its own attributes afterwards.
               If subData.Item(s).Name = "Result" Then
                  subSubData = subData(s).ChildNodes
                  For ss As Integer = 0 To subSubData.Count - 1
                     If subSubData(ss).Name = "PitchDiameter" Then
                        If i = 0 Then
                           pitchDiameter_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           pitchDiameter_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        Else
                           pitchDiameter_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           pitchDiameter_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        End If
                     End If
                     If subSubData(ss).Name = "WholeDepth" Then
                        If i = 0 Then
                           wholeDepth_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           wholeDepth_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           wholeDepth_inner_ritzel = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        Else
                           wholeDepth_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           wholeDepth_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           wholeDepth_inner_rad = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        End If
                     End If
                     If subSubData(ss).Name = "Addendum" Then
                        If i = 0 Then
                           addendum_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           addendum_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           addendum_inner_ritzel = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        Else
                           addendum_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           addendum_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           addendum_inner_rad = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        End If
                     End If
                     If subSubData(ss).Name = "Dedendum" Then
                        If i = 0 Then
                           dedendum_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           dedendum_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           dedendum_inner_ritzel = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        Else
                           dedendum_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           dedendum_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                           dedendum_inner_rad = XML.GetAttrValuedbl(subSubData(ss), "inner")
                        End If
                     End If
                     If subSubData(ss).Name = "CircularToothThickness" Then
                        If i = 0 Then
                           circularToothThickness_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           circularToothThickness_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        Else
                           circularToothThickness_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           circularToothThickness_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        End If
                     End If
                     If subSubData(ss).Name = "ConeDistance" Then
                        If i = 0 Then
                           coneDistance_inner_ritzel = XML.GetAttrValuedbl(subSubData(ss), "inner")
                           coneDistance_mean_ritzel = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           coneDistance_outer_ritzel = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        Else
                           coneDistance_inner_rad = XML.GetAttrValuedbl(subSubData(ss), "inner")
                           coneDistance_mean_rad = XML.GetAttrValuedbl(subSubData(ss), "mean")
                           coneDistance_outer_rad = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        End If
                     End If
                  Next
                  ' These angles are attributes of Result itself, not of its children, so they are
                  ' read once per Result after the child loop.
                  If i = 0 Then
                     pitchAngle_ritzel = XML.GetAttrValuedbl(subData(s), "pitchAngle")
                     faceAngle_ritzel = XML.GetAttrValuedbl(subData(s), "faceAngle")
                     rootAngle_ritzel = XML.GetAttrValuedbl(subData(s), "rootAngle")
                  Else
                     pitchAngle_rad = XML.GetAttrValuedbl(subData(s), "pitchAngle")
                     faceAngle_rad = XML.GetAttrValuedbl(subData(s), "faceAngle")
                     rootAngle_rad = XML.GetAttrValuedbl(subData(s), "rootAngle")
                  End If
               End If

               If subData.Item(s).Name = "MachineData" Then
                  subSubData = (subData(s).ChildNodes)
                  For ss As Integer = 0 To subSubData.Count - 1
                     If subSubData(ss).Name = "MillingHead" Then
                        If i = 0 Then
                           numberOfBladeGroups_ritzel = XML.GetAttrValuedbl(subSubData(ss), "numberOfBladeGroups")
                        Else
                           numberOfBladeGroups_rad = XML.GetAttrValuedbl(subSubData(ss), "numberOfBladeGroups")
                        End If
                     End If
                  Next
               End If

               If subData.Item(s).Name = "ReferenceProfile" Then
                  If i = 0 Then
                     kopfrundungsradius_rho_ao_ritzel = XML.GetAttrValuedbl(subData(s), "kopfrundungsradius_rho_ao")
                     kopfhoehe_h_aP_ritzel = XML.GetAttrValuedbl(subData(s), "kopfhoehe_h_aP")
                     fusshoehe_h_fP_ritzel = XML.GetAttrValuedbl(subData(s), "fusshoehe_h_fP")
                  Else
                     kopfrundungsradius_rho_ao_rad = XML.GetAttrValuedbl(subData(s), "kopfrundungsradius_rho_ao")
                     kopfhoehe_h_aP_rad = XML.GetAttrValuedbl(subData(s), "kopfhoehe_h_aP")
                     fusshoehe_h_fP_rad = XML.GetAttrValuedbl(subData(s), "fusshoehe_h_fP")
                  End If
               End If

               If subData.Item(s).Name = "MouldingBody" Then
                  subSubData = subData(s).ChildNodes
                  For ss As Integer = 0 To subSubData.Count - 1
                     If subSubData(ss).Name = "AdendumReduction" Then
                        If i = 0 Then
                           adendumReduction_s_vam_ritzel = XML.GetAttrValuedbl(subSubData(ss), "s_vam")
                        Else
                           adendumReduction_s_vam_rad = XML.GetAttrValuedbl(subSubData(ss), "s_vam")
                        End If
                     End If
                  Next
               End If
            Next

            ' Every BevelGear needs an nr attribute; without one, GetNamedItem yields Nothing and
            ' the Value access throws. The selected gear then fills the fields that have no
            ' _ritzel/_rad pair.
            If data(i).Attributes.GetNamedItem("nr").Value = gearnr Then

               toothTraceName = XML.GetAttrValue(data(i), "toothTraceName")
               meanNormalModule = XML.GetAttrValuedbl(data(i), "meanNormalModule")
               pressureAngle = XML.GetAttrValuedbl(data(i), "pressureAngle")
               helixAngle = XML.GetAttrValuedbl(data(i), "helixAngle")
               faceWidth = XML.GetAttrValuedbl(data(i), "faceWidth")
               thicknessModificationCoefficient = XML.GetAttrValuedbl(data(i), "thicknessModificationCoefficient")
               profileShift = XML.GetAttrValuedbl(data(i), "profileShift")

               ' subData is reassigned here, and the nested loops below scan the same children
               ' again for the selected gear's values.
               subData = data(i).ChildNodes
               For s As Integer = 0 To subData.Count - 1

                  If subData.Item(s).Name = "MouldingBody" Then
                     LA = XML.GetAttrValuedbl(subData(s), "LA")
                     LW = XML.GetAttrValuedbl(subData(s), "LW")
                     tB = XML.GetAttrValuedbl(subData(s), "tB")
                     tBB = XML.GetAttrValuedbl(subData(s), "tBB")

                     subSubData = subData(s).ChildNodes
                     For ss As Integer = 0 To subSubData.Count - 1

                        If subSubData(ss).Name = "GearBody" Then
                           dB = XML.GetAttrValuedbl(subSubData(ss), "dB")
                           dR = XML.GetAttrValuedbl(subSubData(ss), "dR")
                           lB = XML.GetAttrValuedbl(subSubData(ss), "lB")
                           lR = XML.GetAttrValuedbl(subSubData(ss), "lR")
                           tE = XML.GetAttrValuedbl(subSubData(ss), "tE")
                           tH = XML.GetAttrValuedbl(subSubData(ss), "tH")
                           bohrungsdurchmesser = XML.GetAttrValuedbl(subSubData(ss), "B")

                           ' A negative bore diameter is treated as no bore.
                           If bohrungsdurchmesser < 0 Then
                              bohrungsdurchmesser = 0
                           End If
                        End If

                        If subSubData(ss).Name = "AdendumReduction" Then
                           ' The cast assumes the node is an element. HasAttribute decides whether
                           ' the kopfkürzung group is present.
                           If CType(subSubData(ss), XmlElement).HasAttribute("bk") Then
                              kopfkürzung = True
                              bk = XML.GetAttrValuedbl(subSubData(ss), "bk")
                              d_aik = XML.GetAttrValuedbl(subSubData(ss), "d_aik")
                              delta_aik = XML.GetAttrValuedbl(subSubData(ss), "delta_aik")
                           Else
                              kopfkürzung = False
                           End If
                        End If

                     Next
                  End If

                  If subData.Item(s).Name = "Result" Then
                     outerTransverseModule = XML.GetAttrValuedbl(subData(s), "outerTransverseModule")
                     subSubData = subData(s).ChildNodes
                     For ss As Integer = 0 To subSubData.Count - 1
                        If subSubData(ss).Name = "TipCone" Then
                           innerTipCone = XML.GetAttrValuedbl(subSubData(ss), "inner")
                           outerTipCone = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        End If
                        If subSubData(ss).Name = "RootCone" Then
                           innerRootCone = XML.GetAttrValuedbl(subSubData(ss), "inner")
                           outerRootCone = XML.GetAttrValuedbl(subSubData(ss), "outer")
                        End If
                     Next
                  End If

                  If subData.Item(s).Name = "Accuracy" Then
                     ' grade is read as a Double and stored in an Integer field.
                     accuracy_grade = XML.GetAttrValuedbl(subData(s), "grade")
                     accuracy_F_rT = XML.GetAttrValuedbl(subData(s), "F_rT")

                  End If

                  If subData.Item(s).Name = "MachineData" Then
                     subSubData = (subData(s).ChildNodes)
                     For ss As Integer = 0 To subSubData.Count - 1

                        If subSubData(ss).Name = "MillingHead" Then
                           cutterRadius = XML.GetAttrValuedbl(subSubData(ss), "cutterRadius")
                        End If
                     Next
                  End If

               Next

            End If
         Next

         data = objCalcXML.GetElementsByTagName("BevelGearPair")
         ' GetElementsByTagName returns an empty list when nothing matches, and its indexer then
         ' gives Nothing. This check makes BevelGearPair optional, and the fields keep their old
         ' values.
         If data(0) IsNot Nothing Then
            shaftAngle = XML.GetAttrValuedbl(data(0), "shaftAngle")
            hypoidOffset = XML.GetAttrValuedbl(data(0), "hypoidOffset")
         End If

         data = objCalcXML.GetElementsByTagName("Backlash_j_et")
         If data(0) IsNot Nothing Then
            backlash_j_et_min = XML.GetAttrValuedbl(data(0), "min")
            backlash_j_et_max = XML.GetAttrValuedbl(data(0), "max")
         End If

         data = objCalcXML.GetElementsByTagName("userInfo")
         ' Unlike the optional lookups above, this one is not guarded, so a missing userInfo
         ' element ends SetData with False.
         modulName = data(0).Attributes.GetNamedItem("modulName").Value

         data = objCalcXML.GetElementsByTagName("ToothShape")
         If data(0) IsNot Nothing Then
            For i As Integer = 0 To data.Count - 1
               ' Picks the ToothShape whose parent's nr matches gearnr and that has children; if
               ' several match, the last one wins. A parent without nr throws.
               If data(i).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr And data(i).HasChildNodes Then
                  toothShapes = data(i)
               End If
            Next
         Else
            ' With no ToothShape at all, control jumps past End Try to the final Return False. The
            ' scalar fields are already set by then, but the point arrays are not.
            Exit Try
         End If

         'Profilgenauigkeit
         If toothShapes IsNot Nothing Then
            subData = toothShapes.ChildNodes
            ' Exactly five children are read. If the ToothShape has fewer, subData(s) is Nothing
            ' and InnerText throws, so SetData returns False.
            If subData(0) IsNot Nothing Then
               For s As Integer = 0 To 4
                  xmlProfileData = New XmlDocument
                  ' With no resolver set, external resources referenced inside the profile file
                  ' are not fetched.
                  xmlProfileData.XmlResolver = Nothing
                  ' The text of each ToothShape child is used as the location of a separate
                  ' profile XML file, not as XML content.
                  xmlProfileData.Load(subData(s).InnerText)
                  data = xmlProfileData.GetElementsByTagName("CADDATA")
                  If data(0) IsNot Nothing Then
                     For d As Integer = 0 To data.Count - 1
                        subSubData = data(d).ChildNodes
                        ' Each CADDATA element's parent must carry a side attribute of left or
                        ' right. Other values are ignored, and a missing attribute throws.
                        If data(d).ParentNode.Attributes.GetNamedItem("side").Value = "left" Then
                           For ss = 0 To subSubData.Count - 1
                              Select Case subSubData(ss).Name
                                 Case "Kopfabrundung"
                                    leftSideKopfabrundung(s) = subSubData(ss).ChildNodes()
                                 Case "Protuberanzgerade"
                                    leftSideProtuberanzgerade(s) = subSubData(ss).ChildNodes
                                 Case "Hauptschneide"
                                    leftSideHauptschneide(s) = subSubData(ss).ChildNodes
                              End Select
                           Next
                        ElseIf data(d).ParentNode.Attributes.GetNamedItem("side").Value = "right" Then
                           For ss = 0 To subSubData.Count - 1
                              Select Case subSubData(ss).Name
                                 Case "Kopfabrundung"
                                    rightSideKopfabrundung(s) = subSubData(ss).ChildNodes()
                                 Case "Protuberanzgerade"
                                    rightSideProtuberanzgerade(s) = subSubData(ss).ChildNodes()
                                 Case "Hauptschneide"
                                    rightSideHauptschneide(s) = subSubData(ss).ChildNodes()
                              End Select
                           Next
                        End If
                     Next
                  End If
                  ' Only the first Patch and the first TipPatch element of each profile file are
                  ' used.
                  data = xmlProfileData.GetElementsByTagName("Patch")
                  If data(0) IsNot Nothing Then
                     patch(s) = data(0).ChildNodes()
                  End If
                  data = xmlProfileData.GetElementsByTagName("TipPatch")
                  If data(0) IsNot Nothing Then
                     tipPatch(s) = data(0).ChildNodes()
                  End If
               Next
            End If
         Else
            Exit Try
         End If

         ' Every one of the eight node lists must have been found for all five profiles. A list
         ' that is still Nothing makes CreatePoint3DArray throw on Count, and SetData returns
         ' False.
         For s As Integer = 0 To 4
            kopfabrundungLeftPunkteArray(s) = CreatePoint3DArray(leftSideKopfabrundung(s))
            protuberanzgeradeLeftPunkteArray(s) = CreatePoint3DArray(leftSideProtuberanzgerade(s))
            hauptschneideLeftPunkteArray(s) = CreatePoint3DArray(leftSideHauptschneide(s))
            kopfabrundungRightPunkteArray(s) = CreatePoint3DArray(rightSideKopfabrundung(s))
            protuberanzgeradeRightPunkteArray(s) = CreatePoint3DArray(rightSideProtuberanzgerade(s))
            hauptschneideRightPunkteArray(s) = CreatePoint3DArray(rightSideHauptschneide(s))
            patchPunkteArray(s) = CreatePoint3DArray(patch(s))
            tipPatchPunkteArray(s) = CreatePoint3DArray(tipPatch(s))
         Next

         ' Kept only after all profile data converted, so XML_Data always belongs to the last
         ' successful load.
         XML_Data = objCalcXML

         Return True

      Catch ex As Exception
         ' Any failure, including missing elements or attributes and unreadable profile files,
         ' surfaces only as False; the exception is discarded.
         Return False
      End Try

      ' Reached only through Exit Try, when no ToothShape element exists or none matches gearnr.
      Return False

   End Function
   ''' <summary>
   ''' Builds a Point3D array from the point children of a node list, dropping points that lie
   ''' within Allgemeines.accuracy of the last kept point. Returns Nothing when the list contains no
   ''' point nodes.
   ''' </summary>
   Private Function CreatePoint3DArray(ByRef punkteNodeList As XmlNodeList) As Point3D()

      Dim punkteTemp() As Point3D = Nothing
      Dim subData As XmlNode
      Dim pointTemp As Point3D
      ' The last point actually kept. Distances are measured against it, not against the point
      ' read just before.
      Dim vorherigerPunkt As Point3D = Nothing
      ' The last point read, whether it was kept or not. The end of the result is forced to this
      ' point.
      Dim aktuellerPunkt As Point3D = Nothing
      ' anzahlPunkte is a Short, so keeping more than 32767 points overflows, and the caller returns
      ' False.
      Dim anzahlPunkte As Short = 0
      ' Not reset between iterations, so a non-point node leaves the previous point's verdict in
      ' place.
      Dim gleicherPunkt As Boolean

      For s As Integer = 0 To punkteNodeList.Count - 1
         subData = punkteNodeList.Item(s)

         ' Nodes with other names, such as comments or whitespace, are skipped.
         If subData.Name = "point" Then
            pointTemp = New Point3D(XML.GetAttrValuedbl(subData, "x"), XML.GetAttrValuedbl(subData, "y"),
                                    XML.GetAttrValuedbl(subData, "z"))
            If vorherigerPunkt IsNot Nothing Then
               ' The first point has no predecessor, so gleicherPunkt keeps its default False and
               ' that point is always kept.
               If pointTemp.Distance(vorherigerPunkt) < Allgemeines.accuracy Then
                  gleicherPunkt = True
               Else
                  gleicherPunkt = False
               End If
            End If

            ' The last list entry is treated specially so that the curve's end point is never
            ' lost.
            If s = punkteNodeList.Count - 1 Then 'Letzter Eintrag
               If Not gleicherPunkt Then
                  vorherigerPunkt = pointTemp
                  ReDim Preserve punkteTemp(anzahlPunkte) 'estlegung der ArrayGr/i2/e um 'anzahlPunkte' zu bekommen
                  punkteTemp(anzahlPunkte) = pointTemp
                  anzahlPunkte += 1
               Else
                  ' A final point that nearly coincides with the last kept one replaces it, so the
                  ' array ends exactly on the final input point.
                  punkteTemp(anzahlPunkte - 1) = pointTemp
               End If
            Else
               ' Interior points close to the last kept point are dropped. Example: with points at
               ' 0, 0.0001 and 1 and a larger tolerance, the middle one is skipped.
               If gleicherPunkt = False Then
                  vorherigerPunkt = pointTemp
                  'Festlegung der ArrayGr/i2/e um 'anzahlPunkte' zu bekommen
                  ReDim Preserve punkteTemp(anzahlPunkte)
                  punkteTemp(anzahlPunkte) = pointTemp
                  'Index erh/i4/en
                  anzahlPunkte += 1
               End If
            End If
            ' Updated for every point node, kept or dropped.
            aktuellerPunkt = pointTemp
         End If
      Next

      ' Nothing here means no point nodes, and that Nothing is returned unchanged.
      If Not punkteTemp Is Nothing Then
         ' Guarantees at least two entries. Example: three points all within tolerance leave one
         ' entry, the third point, which is then copied into a new second slot, so both entries
         ' refer to the same point.
         If punkteTemp.Length < 2 Then
            ReDim Preserve punkteTemp(1)
            punkteTemp(anzahlPunkte) = aktuellerPunkt
         Else
            ' Reference comparison. When the last point read was dropped, for instance because
            ' non-point nodes followed it, it overwrites the last kept entry.
            If punkteTemp(anzahlPunkte - 1) Is aktuellerPunkt Then
            Else
               punkteTemp(anzahlPunkte - 1) = aktuellerPunkt
            End If
         End If
      End If
      Return punkteTemp
   End Function
End Class
