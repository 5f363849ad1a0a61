''' <summary>
''' Collects tooth geometry and per-workpiece data from a calculation XML document through SetData.
''' SetData reads the first Verzahnung element, then scans every Werkstueck: the one whose nr equals
''' werkstueckNr supplies hoehe_rohling, the angle values, Kommentar and its Dreieckspunkte and
''' Radiuspunkte lists, while each other one overwrites steuerungszeichen1Replacement and
''' fraesbahnwinkel_alpha_gegen, so the last non-matching one wins. Both replacement fields take the
''' 1-based element position: nr 1, 2, 3 with werkstueckNr 2 gives "2" and "3". CreatePoint3DArray
''' keeps only Punkt children. SetData returns True, storing XML_Data, only if both point lists hold
''' at least three points; otherwise fields may remain partly set.
''' </summary>
Class ClHirth
    Public comment As String
    Public outerDiameter As Double
    Public innenDiameter As Double
    Public outertoothdepth As Double
    Public innertoothdepth As Double
    Public effectivetoothdepth As Double
    Public teethCount As Integer
    Public hoeheRohling As Double
    Public zahnspitzenSpiel As Double
    Public zahnfussradius As Double
    Public fraesbahnwinkel_alpha As Double
    Public fraesbahnwinkel_alpha_gegen As Double
    Public flankenwinkel_beta As Double
    Public flankenwinkel_gamma As Double
    Public angularPitch As Double
    Public dreiecksPunkteArray() As Point3D
    Public radiusPunkteArray() As Point3D
    Public steuerungszeichen0Replacement As String 'Steuerzeichenersetzung zwischen inv_anw und Winkelinformation in ersten Schnitt       j/main/2*180/durchmesser/pi*Winkel*1/
    Public steuerungszeichen1Replacement As String 'Steuerzeichenersetzung zwischen inv_anw und Winkelinformation in allen weiteren Schnitten       j/main/2*180/durchmesser/pi*Winkel*1/

    Public XML_Data As System.Xml.XmlDocument

    Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument, ByRef werkstueckNr As Short) As Boolean

        '----------------------------------------------------------------------------
        'Setzen der Verzahnungsdaten in Klasse 
        '----------------------------------------------------------------------------

        Dim returnValue As Boolean = False
        Dim xmlNodl As System.Xml.XmlNodeList

        xmlNodl = objCalcXML.GetElementsByTagName("Verzahnung")
        If Not xmlNodl(0) Is Nothing Then
            outerDiameter = GetAttrValuedbl(xmlNodl(0), "outerdiameter")
            innenDiameter = GetAttrValuedbl(xmlNodl(0), "innerdiameter")
            outertoothdepth = GetAttrValuedbl(xmlNodl(0), "outertoothdepth")
            innertoothdepth = GetAttrValuedbl(xmlNodl(0), "innertoothdepth")
            effectivetoothdepth = GetAttrValuedbl(xmlNodl(0), "effectivetoothdepth")
            teethCount = GetAttrValuedbl(xmlNodl(0), "teethCount")
            zahnspitzenSpiel = GetAttrValuedbl(xmlNodl(0), "zahnspitzenspiel")
            zahnfussradius = GetAttrValuedbl(xmlNodl(0), "zahnfussradius")
            angularPitch = GetAttrValuedbl(xmlNodl(0), "angluarPitch")

            returnValue = True
        End If

        Dim dreiecksPunkteNodes As Object = Nothing
        Dim radiusPunkteNodes As Object = Nothing


        xmlNodl = objCalcXML.GetElementsByTagName("Werkstueck")
        If Not (xmlNodl(0) Is Nothing) And returnValue Then
            For i As Integer = 0 To xmlNodl.Count - 1
                If xmlNodl.Item(i).Attributes.GetNamedItem("nr").Value = werkstueckNr Then
                    steuerungszeichen0Replacement = i + 1

                    hoeheRohling = GetAttrValuedbl(xmlNodl(i), "hoehe_rohling")
                    fraesbahnwinkel_alpha = GetAttrValuedbl(xmlNodl(i), "Fraesbahnwinkel_alpha")
                    flankenwinkel_beta = GetAttrValuedbl(xmlNodl(i), "Flankenwinkel_beta")
                    flankenwinkel_gamma = GetAttrValuedbl(xmlNodl(i), "Flankenwinkel_gamma")
                    comment = GetAttrValue(xmlNodl(i), "Kommentar")

                    For y As Integer = 0 To xmlNodl(i).ChildNodes.Count - 1
                        If xmlNodl(i).ChildNodes(y).Name = "Koordinaten" Then
                            For z As Integer = 0 To xmlNodl(i).ChildNodes(y).ChildNodes.Count - 1
                                If xmlNodl(i).ChildNodes(y).ChildNodes(z).Name = "Dreieckspunkte" Then
                                    dreiecksPunkteNodes = xmlNodl(i).ChildNodes(y).ChildNodes(z).ChildNodes
                                End If
                                If xmlNodl(i).ChildNodes(y).ChildNodes(z).Name = "Radiuspunkte" Then
                                    radiusPunkteNodes = xmlNodl(i).ChildNodes(y).ChildNodes(z).ChildNodes
                                End If
                            Next
                        End If
                    Next
                Else
                    steuerungszeichen1Replacement = i + 1
                    fraesbahnwinkel_alpha_gegen = GetAttrValuedbl(xmlNodl(i), "Fraesbahnwinkel_alpha")
                End If
            Next
        Else
            returnValue = False
        End If

        dreiecksPunkteArray = CreatePoint3DArray(dreiecksPunkteNodes)
        radiusPunkteArray = CreatePoint3DArray(radiusPunkteNodes)

        If dreiecksPunkteArray Is Nothing OrElse dreiecksPunkteArray.Length < 3 Then returnValue = False
        If radiusPunkteArray Is Nothing OrElse radiusPunkteArray.Length < 3 Then returnValue = False

        If returnValue Then
            XML_Data = objCalcXML
        End If

        Return returnValue

    End Function

    Private Function CreatePoint3DArray(ByRef punkteNodeList As System.Xml.XmlNodeList) As Point3D()

        Dim returnValue() As Point3D = Nothing
        Dim tmpPnt3D As Point3D
        Dim knt As Short = 0

        If punkteNodeList Is Nothing Then Return returnValue

        For i As Integer = 0 To punkteNodeList.Count - 1
            Dim xmlNode As System.Xml.XmlNode = punkteNodeList.Item(i)
            If (xmlNode.Name = "Punkt") Then
                tmpPnt3D = New Point3D(GetAttrValuedbl(xmlNode, "x"),
                                       GetAttrValuedbl(xmlNode, "y"),
                                       GetAttrValuedbl(xmlNode, "z"))

                ReDim Preserve returnValue(knt)
                returnValue(knt) = tmpPnt3D
                knt += 1S
            End If
        Next

        Return returnValue

    End Function

End Class
