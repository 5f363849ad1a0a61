''' <summary>
''' Holds the values of one profile read from a calculation XML document. SetData walks the geometry
''' elements looking for one whose typ attribute equals index, copies its attributes into the public
''' fields and returns whether a match was found; XML_Data keeps the document only then. Depending
''' on Typ, it also reads b or d5 from the first geo element.
''' </summary>
Friend Class ClProfil
    Public Typ As Short
    Public z As Short
    Public d1 As Double
    Public d2 As Double
    Public ltr As Double
    Public D1_Nabe As Double
    Public D2_Nabe As Double
    Public d5 As Double
    Public b As Double
    Public ownInput As Boolean

    Public XML_Data As System.Xml.XmlDocument

    Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument, ByRef index As Short) As Boolean

        Dim found As Boolean = False
        Dim liste1 As System.Xml.XmlNodeList
        Dim knoten1 As System.Xml.XmlNode

        liste1 = objCalcXML.GetElementsByTagName("geometry")
        ' Without any geometry element the fields keep their previous values, and the Typ checks
        ' below use that old Typ.
        If liste1(0) IsNot Nothing Then

            ' Every geometry node overwrites the fields until one of typ index is read; without
            ' such a node the last node's values are kept.
            For i = 0 To liste1.Count - 1
                knoten1 = liste1(i)
                Typ = CShort(XML.GetAttrValue(knoten1, "typ"))
                z = CShort(XML.GetAttrValuedbl(knoten1, "g_z"))
                d1 = XML.GetAttrValuedbl(knoten1, "g_d1")
                d2 = XML.GetAttrValuedbl(knoten1, "g_d2")
                ltr = XML.GetAttrValuedbl(knoten1, "ltr")
                D1_Nabe = XML.GetAttrValuedbl(knoten1, "D1")
                D2_Nabe = XML.GetAttrValuedbl(knoten1, "D2")
                ownInput = CBool(XML.GetAttrValue(knoten1, "ownInput"))
                If Typ = index Then Exit For
            Next

            If Typ = index Then
                found = True
                XML_Data = objCalcXML
            End If
        End If

        ' These reads run even when no match was found, using the Typ of the last node read, and
        ' they do not change the return value.
        If Typ = 2 Then
            liste1 = objCalcXML.GetElementsByTagName("geo")
            If liste1(0) IsNot Nothing Then
                b = XML.GetAttrValuedbl(liste1(0), "gd2b")
            End If
        End If

        If Typ = 1 And ownInput = False Then
            liste1 = objCalcXML.GetElementsByTagName("geo")
            If liste1(0) IsNot Nothing Then
                d5 = XML.GetAttrValuedbl(liste1(0), "gd1d5")
            End If
        End If

        Return (found)

    End Function

End Class
