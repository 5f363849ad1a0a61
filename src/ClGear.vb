' Loads one gear's geometry, tool, test-measure, tolerance, material and pair data from a
' calculation XmlDocument into public fields, then builds mirrored tooth-outline point lists from
' its CAD point elements. SetData is the entry point: it picks each element by comparing its
' parent's nr attribute with gearnr, derives tangent lengths from diameters and collects the curve
' node lists. Only when a Hauptschneide curve exists does it call the Create routines. Those
' routines push points one at a time into append-only properties whose setters copy each point
' into a private array, using a counter that lives per instance. The routines must run in a fixed
' order, because each later one reads the first or last point of an earlier list, and MovePoints
' later shifts those stored points in place.
Imports System.Math
Imports System.Xml


''' <summary>
''' Holds every value one gear needs as public fields, plus the point lists of its tooth outline.
''' Fields are written by SetData. A field whose XML element or attribute is absent is not reset, so
''' it keeps its initial value or the value from an earlier call. The point lists live in private
''' arrays that can only be reached through the append-style properties at the end of the class.
''' </summary>
Friend Class ClGear
    ''' <summary>
    ''' Numeric codes for toleranznormID. SetData stores DIN5480_ID when a Zahnwelle's Pruefmasse
    ''' element has no toleranznormID attribute; any other code is taken from that attribute,
    ''' converted from Double.
    ''' </summary>
    Public Const DIN5480_ID As Integer = 0
    Public Const ISO4156_ID As Integer = 1
    Public Const ANSI_B92_2M_ID As Integer = 2
    ''' <summary>
    ''' Filled from the schraegungsrichtung attribute by implicit String-to-Boolean conversion, so
    ''' the attribute must hold text such as True, False or a number; other text makes the
    ''' assignment throw.
    ''' </summary>
    Public schraegungsrichtung As Boolean 'False = Linksschraege
    Public nr As Short
    ''' <summary>
    ''' Short, yet assigned from Double attribute values: a fractional count is rounded to the
    ''' nearest integer with ties to even (12.5 becomes 12), and a value outside the Short range
    ''' throws an overflow. For the rack side of a GearRack it holds zaehnezahlZahnstange instead of
    ''' z.
    ''' </summary>
    Public z As Short
    Public b, x, m, alpha_n, beta, Innendurchmesser, fase, Kopfkantenbruch As Double
    ''' <summary>
    ''' True whenever Kopfkantenbruch is non-zero, but forced back to False when a TipArea element
    ''' gives a tip radius above zero. After SetData, KK and hasKopfkantenrundung are therefore
    ''' never both True, and MovePoints relies on this when it moves either the chamfer points or
    ''' the rounding points.
    ''' </summary>
    Public KK As Boolean
    Public d, d_f, d_a, p_x As Double
    Public p_name As String
    Public h_ap, h_fp, rho_ao, alpha_nk, h_ko, alpha_p, p_rpo, s_pr, bearbeitungszugabe_q As Double
    Public zd_name As String
    Public A_sne, A_sni As Double
    Public sn_q_nom, sn_q_min, sn_q_max, s_vq_nom, s_vq_min, s_vq_max As Double
    Public d_amin, d_amax As Double
    Public h_aq, h_vq As Double
    Public quality As String
    Public toleranceStandard As String = ""
    Public z_GegenRad As Double
    Public z_GegenRad2 As Double
    Public kopfhoehenaenderung As Double
    ''' <summary>
    ''' LNf and LNf_pinion are tangent lengths from the base circle d_b to the circles d_Nf and
    ''' d_Nf_pinion, sqrt((d/2)^2 - (d_b/2)^2), and are 0 when that circle is not larger than d_b.
    ''' Example: d_Nf = 50 and d_b = 40 give sqrt(625 - 400) = 15. Only the gear-train types write
    ''' LNf_pinion.
    ''' </summary>
    Public d_Fa, d_Na, d_Ff, d_Ffmin, d_Ffmax, d_Nf, d_Nf_pinion, zahnhoehe_h, diagrammlaenge, d_b, LNf, LNf_pinion As Double  'Durchmesser und Profilanlaenge (L_NF) oberhalb Pruefdurchmesser
    ''' <summary>
    ''' LFf uses the same tangent-length formula with d_Ffmax; for example, d_Ffmax = 48 and d_b =
    ''' 40 give sqrt(576 - 400) ≈ 13.27. k, dm and dm1 come from the Messkoerper child of
    ''' Pruefmasse, and dm and dm1 both read D_M.
    ''' </summary>
    Public LFf, k, dm, dm1 As Double  'Durchmesser und Profilanlaenge (L_Ff) unterhalb Pruefdurchmesser
    Public WK_min, WK, WK_max, WK_min_mB, WK_mB, WK_max_mB As Double  'Zweizahnmass
    Public MdR, MdR_min, MdR_max, MdR_mB, MdR_min_mB, MdR_max_mB As Double    'Pruefmaß über Kugel oder Rolle
    Public Mdk, Mdk_min, Mdk_max, Mdk_mB, Mdk_min_mB, Mdk_max_mB As Double    'Pruefmaß über Kugel oder Rolle
    Public material_name As String
    Public Hardness As Double
    Public Hardness_Unit As String
    Public DINTreatmentType As String
    Public EHT_H As Double
    ''' <summary>
    ''' Me.a and a2 hold the a attribute of the primary and secondary pair elements that SetData
    ''' picks for this gear; a2 is zeroed when the gear has no second pair. Inside SetData a local
    ''' Short named a shadows this field, which is why those assignments are written as Me.a.
    ''' </summary>
    Public a, a2, a_GearRack As Double 'Testzahnweite des Rades
    Public A_ae, A_ai, A_ae2, A_ai2 As Double
    Public type As String    'Gear, Gearpair, GearRack
    Public m_t As Double
    Public d_w As Double 'Wälzkreis
    Public c As Double 'Zahnspitzenspiel
    ''' <summary>
    ''' The j and A_a values without a suffix belong to the primary pair, and those ending in 2
    ''' belong to the secondary pair. Both sets are read from a Pruefmasse child of the pair
    ''' element, and the secondary set is zeroed wherever a2 is.
    ''' </summary>
    Public j_ti, j_te, j_ti2, j_te2 As Double    'oberes/unteres Maßübermaß
    Public rho_F, F_beta, rauhtiefeFlanke, rauhtiefeFuss As Double
    Public A_da_userDefined As Double
    Public kopfkreisRadius As Double
    Public werkzeugKommentar As String
    Public j_ni, j_ne, j_ni2, j_ne2 As Double   'Nennmass des oberen/unteren Übermaßes
    ''' <summary>
    ''' Converted from a Double attribute of the matching Werkzeug element. The value 2 switches
    ''' SetData, CreateFlankSpline and MovePoints to a separate path: no root outline is built, the
    ''' flank meets the ends of the Kopfabrundung curve instead, and MovePoints shifts those two end
    ''' points rather than FUarray.
    ''' </summary>
    Public tool_index As Integer
    ''' <summary>
    ''' Set only on the tool_index 2 path, and only when ZusatzPunkteKopfabrundung has points. It is
    ''' False when the last Kopfabrundung point lies within 0.001 of the first Hauptschneide point.
    ''' It decides whether the first flank node is stored and whether the involute end is appended
    ''' to the flank. On other paths it keeps its previous value, which is False on a new instance.
    ''' </summary>
    Public hasZPKA As Boolean
    Public d_fmin, d_fmax As Double  'Durchmesser und Profilanlaenge (L_Ff) unterhalb Pruefdurchmesser
    ''' <summary>
    ''' Stays at its initial --- unless the gear's material element carries an sMaterialType
    ''' attribute.
    ''' </summary>
    Public material_type As String = "---"  'For DIN 5480
    Public d_Bezug As Double
    Public pName As String
    Public f_p_einzel, F_p_gesamt, F_r, F_alpha, F_f, f_H_beta, F_i_ss, kleinF_i_ss As Double
    Public hasWidthModifications As Boolean
    Public radialesEinkugelMass_nom, radialesEinkugelMass_min, radialesEinkugelMass_max As Double
    Public radialesEinkugelMass_nom_mB, radialesEinkugelMass_min_mB, radialesEinkugelMass_max_mB As Double
    Public tangentialesZweiRollenmassIMO_nom, tangentialesZweiRollenmassIMO_min, tangentialesZweiRollenmassIMO_max As Double
    Public tangentialesZweiRollenmassIMO_nom_mB, tangentialesZweiRollenmassIMO_min_mB, tangentialesZweiRollenmassIMO_max_mB As Double
    Public zustellmassIMO_min, zustellmassIMO_max As Double
    Public zustellmassIMO_min_mB, zustellmassIMO_max_mB As Double
    Public kopfhoehenAenderungsfaktor As Double
    Public d_v As Double
    Public kopfradius As Double
    Public hasEHT As Boolean
    ''' <summary>
    ''' Written only for the Zahnwelle type; see DIN5480_ID for the fallback used when the attribute
    ''' is absent.
    ''' </summary>
    Public toleranznormID As Integer
    Public pName2 As String
    Public messungsart As String
    'GearRack
    Public hoeheZahnstange As Double
    ''' <summary>
    ''' Filled from the RzOrHz attribute string by implicit Boolean conversion, under the same rule
    ''' as schraegungsrichtung.
    ''' </summary>
    Public radiusOrHoehe As Boolean
    Public laengeZahnstange As Double
    Public stirnteilung As Double
    Public d_a_Zahnstange, d_Ff_Zahnstange, d_Ffmax_Zahnstange, d_Nf_Zahnstange As Double
    Public d_Zahnstange, d_f_Zahnstange, d_b_Zahnstange, d_w_Zahnstange As Double
    Public LNf_Zahnstange, LFf_Zahnstange As Double
    Public hasKopfkantenrundung As Boolean
    Public KopfkantenrundungRadius As Double
    Public hasKopfkantenerzeuger As Boolean
    ''' <summary>
    ''' Holds one entry per Geometrie element whose parent is not MasterGear, in document order,
    ''' covering every gear of the calculation and not only this one. This gear's own comment is at
    ''' index steuerungszeichen0Replacement minus 1.
    ''' </summary>
    Public comments() As String
    ''' <summary>
    ''' Backing stores of the point-list properties below. They grow only through the property
    ''' setters, one point per assignment, and nothing in this class shrinks them.
    ''' </summary>
    Private intKKE1array() As ClGearPoint
    Private intKKE2array() As ClGearPoint
    Private intFL1array() As ClGearPoint
    Private intFL2array() As ClGearPoint
    Private intFUarray() As ClGearPoint
    Private intKK1array() As ClGearPoint
    Private intKK2array() As ClGearPoint
    Private intKR1array() As ClGearPoint
    Private intKR2array() As ClGearPoint
    ''' <summary>
    ''' Point counts kept by the KKE, FL and FU setters; each equals the upper bound of its array
    ''' plus one. The KK and KR lists have no count field, so their length must be taken from the
    ''' array itself.
    ''' </summary>
    Public KKE1length, KKE2length, FL1length, FL2length, FUlength As Short
    Public KPoint As New ClGearPoint
    ''' <summary>
    ''' Set to the whole calculation document only when a Hauptschneide curve is found for this
    ''' gear; otherwise it keeps its earlier value.
    ''' </summary>
    Public XML_Data As XmlDocument
    ''' <summary>
    ''' Holds the de-duplicated root points kept by CreateFeetSpline. Each call rebuilds it from
    ''' index 0, because its first ReDim Preserve cuts the array back to one element before it grows
    ''' again.
    ''' </summary>
    Private feetpoints() As ClGearPoint
    ''' <summary>
    ''' Created only on the tool_index 2 path, from the first and last Kopfabrundung node; on other
    ''' paths they keep their earlier value, Nothing on a new instance. CreateFlankSpline compares
    ''' the flank against EndeKonstruierteEvolvente, and MovePoints shifts both points.
    ''' </summary>
    Public StartKonstruierteEvolvente, EndeKonstruierteEvolvente As ClGearPoint
    Public id As String
    ''' <summary>
    ''' These hold 1-based position strings filled by SetData. The 0 string is this gear's position
    ''' among the non-MasterGear Geometrie elements, and 1 and 2 are the positions of its first and
    ''' second neighbour gear in the same count. The 3 and 4 strings are the 1-based positions of
    ''' its primary and secondary pair among all GearPair elements. Nothing marks an absent
    ''' neighbour or pair.
    ''' </summary>
    Public steuerungszeichen0Replacement, steuerungszeichen1Replacement, steuerungszeichen2Replacement, steuerungszeichen3Replacement, steuerungszeichen4Replacement As String
    Public gearID As Short

    ''' <summary>
    ''' Reads everything for gear number gearnr from objCalcXML, matching each element through the
    ''' nr attribute of its parent. It returns True only when the CADDATA or CAD data holds a
    ''' Hauptschneide curve, which is the only case in which the point lists are built. Both
    ''' parameters are ByRef but stay unchanged. A second call on the same instance adds to the
    ''' point lists, because the property setters keep counting across calls.
    ''' </summary>
    Public Function SetData(ByRef objCalcXML As XmlDocument, ByRef gearnr As Short) As Boolean
        ' Serves as the loop index and point index for the whole method; being Short, it shadows
        ' the field a, and a curve list longer than 32767 points would overflow it.
        Dim a As Short
        'variable zur überprüfung ob verzahnung frei odereinschränkung
        Dim hasFreeTeeth As Boolean
        gearID = gearnr
        hasFreeTeeth = False
        ' The type attribute of the first Calculation element selects every later branch; the
        ' names compared are GearPair, Zahnwelle, GearRack, PlanetaryGearTrain, GearTrain3 and
        ' GearTrain4. Without a Calculation element, type keeps its previous value.
        Dim GearNodes As XmlNodeList = objCalcXML.GetElementsByTagName("Calculation")
        If Not GearNodes(0) Is Nothing Then
            type = GearNodes(0).Attributes.GetNamedItem("type").Value
        End If
        GearNodes = objCalcXML.GetElementsByTagName("Geometrie")

        'Ausschlieslich bei Zahnwelle, Radpaar und Zahnstange (Eingang 1) 
        steuerungszeichen0Replacement = Nothing

        steuerungszeichen1Replacement = Nothing

        'Ausschlieslich bei Planetengetriebesatz muss eine Unterscheidung getroffen werden ob es das Hohlrad oder das Sonnenrad ist
        steuerungszeichen2Replacement = Nothing

        steuerungszeichen3Replacement = Nothing

        'Ausschlieslich bei Planetengetriebesatz muss eine Unterscheidung getroffen werden ob es die Planeten sind
        steuerungszeichen4Replacement = Nothing

        ' n counts only the non-MasterGear Geometrie elements visited so far, so n + 1 is the
        ' position stored in the position strings and n is the index into comments. Example:
        ' elements for nr 0, a MasterGear and nr 1 get positions 1 and 2.
        If Not GearNodes(0) Is Nothing Then
            Dim n As Integer = 0
            For a = 0 To GearNodes.Count - 1
                If GearNodes(a).ParentNode.Name.Equals("MasterGear") = False Then
                    ReDim Preserve comments(n)
                    comments(n) = XML.GetAttrValue(GearNodes(a), "Kommentar")
                    ' The parent's nr attribute is read with CDbl and compared to gearnr; a parent
                    ' without an nr attribute makes .Value fail with a NullReferenceException. The
                    ' matching element fills the gear's own geometry, and every other element is
                    ' treated as a possible neighbour.
                    If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then

                        'Erfassen des steuerungszeichen der Verzahnung
                        'Ausschlieslich bei Zahnwelle, Radpaar und Zahnstange (Eingang 1)
                        steuerungszeichen0Replacement = CStr(n + 1)


                        ' Only the rack side of a GearRack (gearnr 1) reads the rack block, with
                        ' its own diameters and pitch and a tooth count from zaehnezahlZahnstange;
                        ' every other gear takes z instead.
                        If type = "GearRack" And gearnr = 1 Then
                            hoeheZahnstange = XML.GetAttrValuedbl(GearNodes(a), "hoeheZahnstange")
                            radiusOrHoehe = XML.GetAttrValue(GearNodes(a), "RzOrHz")

                            laengeZahnstange = XML.GetAttrValuedbl(GearNodes(a), "laengeZahnstange")
                            z = XML.GetAttrValuedbl(GearNodes(a), "zaehnezahlZahnstange")
                            d_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_Zahnstange")
                            d_a_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_a_Zahnstange")
                            d_f_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "zahnstangen_d_f")
                            d_b_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_b_Zahnstange")
                            d_w_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_w_Zahnstange")
                            stirnteilung = XML.GetAttrValuedbl(GearNodes(a), "p_t")
                            d_Ff_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_Ff_Zahnstange")
                            d_Ffmax_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_Ffmax_Zahnstange")
                            d_Nf_Zahnstange = XML.GetAttrValuedbl(GearNodes(a), "d_Nf_Zahnstange")
                        Else
                            z = XML.GetAttrValuedbl(GearNodes(a), "z")
                        End If
                        b = XML.GetAttrValuedbl(GearNodes(a), "b")
                        beta = XML.GetAttrValuedbl(GearNodes(a), "beta")
                        schraegungsrichtung = XML.GetAttrValue(GearNodes(a), "schraegungsrichtung")
                        p_x = XML.GetAttrValuedbl(GearNodes(a), "p_x")
                        m_t = XML.GetAttrValuedbl(GearNodes(a), "m_t")
                        ' A Zahnwelle ignores any Fase attribute and always gets fase 0.
                        If type = "Zahnwelle" Then
                            fase = 0
                        Else
                            fase = XML.GetAttrValuedbl(GearNodes(a), "Fase")
                        End If
                        d = XML.GetAttrValuedbl(GearNodes(a), "d")
                        d_v = XML.GetAttrValuedbl(GearNodes(a), "d_v")
                        d_f = XML.GetAttrValuedbl(GearNodes(a), "d_f")
                        d_fmin = XML.GetAttrValuedbl(GearNodes(a), "d_fMin")
                        d_fmax = XML.GetAttrValuedbl(GearNodes(a), "d_fMax")
                        d_a = XML.GetAttrValuedbl(GearNodes(a), "d_a")
                        d_amin = XML.GetAttrValuedbl(GearNodes(a), "d_aMin")
                        d_amax = XML.GetAttrValuedbl(GearNodes(a), "d_aMax")
                        x = XML.GetAttrValuedbl(GearNodes(a), "x")
                        Kopfkantenbruch = XML.GetAttrValuedbl(GearNodes(a), "Kopfkantenbruch")
                        KK = False
                        ' Any non-zero Kopfkantenbruch, positive or negative, turns KK on; the
                        ' TipArea check further down may turn it off again.
                        If Not Kopfkantenbruch = 0 Then
                            KK = True
                        End If
                        Innendurchmesser = XML.GetAttrValuedbl(GearNodes(a), "Innendurchmesser")
                        m = XML.GetAttrValuedbl(GearNodes(a), "m")
                        alpha_n = XML.GetAttrValuedbl(GearNodes(a), "alpha_n")
                        kopfhoehenaenderung = XML.GetAttrValuedbl(GearNodes(a), "kopfhoehenaenderung")
                        d_Fa = XML.GetAttrValuedbl(GearNodes(a), "d_Fa")
                        d_Na = XML.GetAttrValuedbl(GearNodes(a), "d_Na")
                        d_Ff = XML.GetAttrValuedbl(GearNodes(a), "d_Ff")
                        d_Ffmin = XML.GetAttrValuedbl(GearNodes(a), "d_Ffmin")
                        d_Ffmax = XML.GetAttrValuedbl(GearNodes(a), "d_Ffmax")
                        d_Nf = XML.GetAttrValuedbl(GearNodes(a), "d_Nf")
                        ' d_Nf_pinion is read only for GearTrain3 and GearTrain4, and becomes 0 if
                        ' that read throws. For every other type it keeps its previous value. The
                        ' tangent-length block after the loop uses it only for the gear-train
                        ' types.
                        Try
                            If type = "GearTrain3" Or type = "GearTrain4" Then
                                d_Nf_pinion = XML.GetAttrValuedbl(GearNodes(a), "d_Nf_pinion")
                            End If
                        Catch exc As Exception
                            d_Nf_pinion = 0
                        End Try

                        d_b = XML.GetAttrValuedbl(GearNodes(a), "d_b")
                        d_w = XML.GetAttrValuedbl(GearNodes(a), "d_w")
                        c = XML.GetAttrValuedbl(GearNodes(a), "c")
                        A_da_userDefined = XML.GetAttrValuedbl(GearNodes(a), "A_da_userDefined")
                    Else
                        'Bestimmen der Steuerzeichen für ersten Eingang bei Radpaar und Zahnwelle (Eingang 2)
                        If type = "GearPair" Or type = "Zahnwelle" Or (type = "GearRack" And gearnr = 1) Then
                            'Zähnezahl des äußeren (linken) Gegenrades eintragen
                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(a), "z")
                            ' For GearPair, Zahnwelle and the rack side of a GearRack, every
                            ' non-matching element overwrites z_GegenRad and the first neighbour
                            ' position. With more than two elements, the last one in document
                            ' order therefore wins.
                            z_GegenRad2 = 0
                            steuerungszeichen1Replacement = CStr(n + 1)

                            'Bestimmen der Steuerzeichen für zweiten Eingang bei der Zahnstange
                        ElseIf (type = "GearRack" And gearnr = 0) Then
                            ' On the pinion side of a rack (gearnr 0), the mating tooth count is
                            ' the rack's zaehnezahlZahnstange attribute.
                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(a), "zaehnezahlZahnstange")
                            z_GegenRad2 = 0
                            steuerungszeichen1Replacement = CStr(n + 1)
                            'Bestimmen der Steuerzeichen für den erster Eingang beim Planetengetriebesatz
                        ElseIf type = "PlanetaryGearTrain" Then
                            ' In a planetary set the neighbours are fixed by nr: gear 0 pairs with
                            ' nr 1 only, gear 1 with nr 0 and nr 2, and any other gear with nr 1
                            ' only. Each branch rescans all Geometrie elements with its own
                            ' counter so that positions match n. The rescan repeats, with the same
                            ' result, for every non-matching element of the outer loop.
                            If gearnr = 0 Then
                                'Zähnezahl des linken Gegenrades eintragen
                                Dim x As Integer = 0
                                ' The block-level x shadows the field x, which stays untouched.
                                ' Example: elements for nr 0, 1 and 2 in that order give gear 0
                                ' its z_GegenRad from nr 1 and steuerungszeichen1Replacement = 2.
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 1 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                            'Bestimmen des linken Gegenrades, Zähnezahl des vorderen Gegenrades eintragen
                                        ElseIf CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 2 Then
                                            z_GegenRad2 = 0
                                            steuerungszeichen2Replacement = Nothing
                                            'Bestimmen des vorderen Gegenrades
                                        End If
                                        x = x + 1
                                    End If
                                Next
                                'Erfassen der Stuerzeichen für den Planetengetriebesatz (Zähntemasse der Planeten)
                            ElseIf gearnr = 1 Then
                                'Zähnezahl des vorderen Gegenrades eintragen
                                Dim x As Integer = 0
                                ' Gear 1 has two neighbours: nr 0 fills z_GegenRad and the first
                                ' position, and nr 2 fills z_GegenRad2 and the second position.
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 0 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                            'Bestimmen des linken Gegenrades, Zähnezahl des vorderen Gegenrades eintragen
                                        ElseIf CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 2 Then
                                            z_GegenRad2 = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen2Replacement = CStr(x + 1)
                                            'Bestimmen des vorderen Gegenrades
                                        End If
                                        x = x + 1
                                    End If
                                Next
                            Else
                                ' Gears other than 0 and 1 take nr 1 as their only neighbour;
                                ' meeting nr 0 clears the second neighbour.
                                Dim x As Integer = 0
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 0 Then
                                            z_GegenRad2 = 0
                                            steuerungszeichen2Replacement = Nothing
                                        ElseIf CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 1 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                        End If
                                        x = x + 1
                                    End If
                                Next
                            End If
                        ElseIf type = "GearTrain3" Or type = "GearTrain4" Then
                            ' In a gear train, gear 0 has no first neighbour: z_GegenRad is 0 and
                            ' the first position is Nothing. Gear nr 1 is stored as its second
                            ' neighbour, through z_GegenRad2 and steuerungszeichen2Replacement.
                            If gearnr = 0 Then
                                z_GegenRad = 0
                                steuerungszeichen1Replacement = Nothing

                                Dim x As Integer = 0

                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 1 Then
                                            z_GegenRad2 = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen2Replacement = CStr(x + 1)
                                        End If

                                        x = x + 1
                                    End If
                                Next
                            ElseIf gearnr = 1 Then
                                ' A middle gear takes the gear with nr one lower as its first
                                ' neighbour and the gear with nr one higher as its second.
                                Dim x As Integer = 0
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 0 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                        ElseIf CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 2 Then
                                            z_GegenRad2 = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen2Replacement = CStr(x + 1)
                                        End If
                                        x = x + 1
                                    End If
                                Next

                            ElseIf gearnr = 2 Then
                                Dim x As Integer = 0
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 1 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                        ElseIf CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 3 Then
                                            z_GegenRad2 = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen2Replacement = CStr(x + 1)
                                        End If
                                        x = x + 1
                                    End If
                                Next
                                'Falls Getriebezug 3,Bestimmen des rechten Rades und dessen zähnezahl/z2
                                If type = "GearTrain3" Then
                                    ' GearTrain3 has no gear nr 3, so after the scan gear 2's
                                    ' second neighbour is cleared again.
                                    z_GegenRad2 = 0
                                    steuerungszeichen2Replacement = Nothing
                                End If
                            ElseIf gearnr = 3 Then
                                ' Gear 3, the last gear of a GearTrain4, keeps only nr 2 as its
                                ' neighbour.
                                Dim x As Integer = 0
                                For nodeIndex As Integer = 0 To GearNodes.Count - 1
                                    If GearNodes(nodeIndex).ParentNode.Name.Equals("MasterGear") = False Then
                                        If CDbl(GearNodes(nodeIndex).ParentNode.Attributes.GetNamedItem("nr").Value) = 2 Then
                                            z_GegenRad = XML.GetAttrValuedbl(GearNodes(nodeIndex), "z")
                                            steuerungszeichen1Replacement = CStr(x + 1)
                                        End If
                                        x = x + 1
                                    End If
                                Next
                                z_GegenRad2 = 0
                                steuerungszeichen2Replacement = Nothing
                            End If
                        ElseIf type = "GearRack" Then
                            ' Any other GearRack gear number records only the other element's
                            ' position, with no tooth count.
                            steuerungszeichen1Replacement = CStr(n + 1)
                        End If
                    End If

                    ' Tip rounding is reset for this gear's own element and then taken from a
                    ' TipArea child whose mode is exactly Tip Radius (Radius) or Tip Radius
                    ' (Radial Size). A radius above 0 sets hasKopfkantenrundung and clears KK. A
                    ' radius of 0, or a different mode, leaves KK as it was. A TipArea without a
                    ' mode attribute throws.
                    If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                        KopfkantenrundungRadius = 0
                        hasKopfkantenrundung = False
                        Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                        If Not SecondNodes(0) Is Nothing Then
                            For xx = 0 To SecondNodes.Count - 1
                                If SecondNodes(xx).Name = "TipArea" Then
                                    If SecondNodes(xx).Attributes.GetNamedItem("mode").Value = "Tip Radius (Radius)" Or SecondNodes(xx).Attributes.GetNamedItem("mode").Value = "Tip Radius (Radial Size)" Then
                                        KopfkantenrundungRadius = XML.GetAttrValuedbl(SecondNodes(xx), "radius")
                                        If KopfkantenrundungRadius > 0 Then
                                            hasKopfkantenrundung = True
                                            KK = False
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' n advances for every non-MasterGear element, whether or not it matches
                    ' gearnr, so positions stay aligned with comments.
                    n = n + 1
                End If
            Next
        End If
        'Bestimmen der zu nutzenden Eingangsvariablen für die Gewindedaten
        If type = "GearTrain3" Or type = "GearTrain4" Then
            If gearnr = 0 Then
                'Pruefverzahnung 1 ist der Pinion und geht nach links
                If Abs(d_Nf_pinion) > Abs(d_b) Then : LNf_pinion = Sqrt(((d_Nf_pinion / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf_pinion = 0 : End If
                ' Gear 0 of a gear train gets only the pinion length; LNf stays 0.
                LNf = 0
            ElseIf gearnr = 1 Then
                'Pruefverzahnung 2 ist der Pinion und geht nach links
                If Abs(d_Nf_pinion) > Abs(d_b) Then : LNf_pinion = Sqrt(((d_Nf_pinion / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf_pinion = 0 : End If
                If Abs(d_Nf) > Abs(d_b) Then : LNf = Sqrt(((d_Nf / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf = 0 : End If
            ElseIf gearnr = 2 Then
                'Sonderfall: kein Pinion
                If type = "GearTrain3" Then
                    ' In a GearTrain3, gear 2 is the last gear and gets no pinion length.
                    LNf_pinion = 0
                    If Abs(d_Nf) > Abs(d_b) Then : LNf = Sqrt(((d_Nf / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf = 0 : End If
                    'Kein Sonderfall
                Else
                    'Pruefverzahnung 3 ist der Pinion und geht nach links
                    If Abs(d_Nf_pinion) > Abs(d_b) Then : LNf_pinion = Sqrt(((d_Nf_pinion / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf_pinion = 0 : End If
                    If Abs(d_Nf) > Abs(d_b) Then : LNf = Sqrt(((d_Nf / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf = 0 : End If
                End If
            ElseIf gearnr = 3 Then
                'Pruefverzahnung 4 ist der Pinion und geht nach links
                LNf_pinion = 0
                If Abs(d_Nf) > Abs(d_b) Then : LNf = Sqrt(((d_Nf / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf = 0 : End If
            End If
        Else
            'Ohne Pinion
            If Abs(d_Nf) > Abs(d_b) Then : LNf = Sqrt(((d_Nf / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LNf = 0 : End If
        End If


        ' LFf is computed from d_Ffmax once the magnitude of d_Ff exceeds that of d_b, and is 0
        ' otherwise.
        If Abs(d_Ff) > Abs(d_b) Then : LFf = Sqrt(((d_Ffmax / 2) ^ 2) - ((d_b / 2) ^ 2)) : Else : LFf = 0 : End If
        ' The rack tangent lengths are reset for every gear and recomputed only for the rack side,
        ' from the rack's own d_Nf, d_Ffmax and d_b values.
        LNf_Zahnstange = 0
        LFf_Zahnstange = 0
        If type = "GearRack" And gearnr = 1 Then
            If Abs(d_Nf_Zahnstange) > Abs(d_b_Zahnstange) Then LNf_Zahnstange = Sqrt(((d_Nf_Zahnstange / 2) ^ 2) - ((d_b_Zahnstange / 2) ^ 2))
            If Abs(d_Ff_Zahnstange) > Abs(d_b_Zahnstange) Then LFf_Zahnstange = Sqrt(((d_Ffmax_Zahnstange / 2) ^ 2) - ((d_b_Zahnstange / 2) ^ 2))
        End If

        ' Tool data is taken from every Werkzeug element whose parent nr matches; with several
        ' matches, the last one in document order wins.
        GearNodes = objCalcXML.GetElementsByTagName("Werkzeug")

        If Not GearNodes(0) Is Nothing Then
            For a = 0 To GearNodes.Count - 1
                If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                    ' tool_index is an Integer that receives a Double, so a value such as 2.4
                    ' rounds to 2 and selects the tool_index 2 path.
                    tool_index = XML.GetAttrValuedbl(GearNodes(a), "tool_index")
                    p_name = XML.GetAttrValue(GearNodes(a), "name")
                    h_ap = XML.GetAttrValuedbl(GearNodes(a), "h_aP")
                    h_fp = XML.GetAttrValuedbl(GearNodes(a), "h_fP")
                    rho_ao = XML.GetAttrValuedbl(GearNodes(a), "rho_ao")
                    alpha_nk = XML.GetAttrValuedbl(GearNodes(a), "alpha_nk")
                    h_ko = XML.GetAttrValuedbl(GearNodes(a), "h_ko")
                    alpha_p = XML.GetAttrValuedbl(GearNodes(a), "alpha_p")
                    p_rpo = XML.GetAttrValuedbl(GearNodes(a), "p_rpo")
                    bearbeitungszugabe_q = XML.GetAttrValuedbl(GearNodes(a), "bearbeitungszugabe_q")
                    werkzeugKommentar = XML.GetAttrValue(GearNodes(a), "Kommentar")
                End If
            Next
        End If

        ' Only Pruefmasse elements directly under a Gear element are read here; the Pruefmasse
        ' children of pair elements are read in the pair section further down.
        GearNodes = objCalcXML.GetElementsByTagName("Pruefmasse")

        If Not GearNodes(0) Is Nothing Then
            For a = 0 To GearNodes.Count - 1
                If GearNodes(a).ParentNode.Name = "Gear" Then
                    If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                        If type = "Zahnwelle" Then
                            Dim attr As XmlNode
                            attr = GearNodes(a).Attributes.GetNamedItem("toleranznormID")
                            If Not attr Is Nothing Then
                                toleranznormID = XML.GetAttrValuedbl(GearNodes(a), "toleranznormID")
                            Else
                                'setze DIN 5480 als Tolereanznorm ein
                                toleranznormID = DIN5480_ID
                            End If
                            zd_name = XML.GetAttrValue(GearNodes(a), "abmassreihe")


                            ' messungsart is written only when messungsartID exists: 0 gives the
                            ' txtActual text and any other number gives txtEffective, both looked
                            ' up through lang.GetText.
                            attr = GearNodes(a).Attributes.GetNamedItem("messungsartID")
                            If Not attr Is Nothing Then
                                Dim attribute As Double
                                attribute = XML.GetAttrValuedbl(GearNodes(a), "messungsartID")
                                If attribute = 0 Then
                                    messungsart = lang.GetText("txtActual")
                                Else
                                    messungsart = lang.GetText("txtEffective")
                                End If
                            End If
                        Else
                            ' Outside Zahnwelle, the deviation name joins abmassreihe and
                            ' toleranzreihe directly, with no separator.
                            zd_name = XML.GetAttrValue(GearNodes(a), "abmassreihe") & XML.GetAttrValue(GearNodes(a), "toleranzreihe")
                        End If

                        A_sne = XML.GetAttrValuedbl(GearNodes(a), "a_sne")
                        A_sni = XML.GetAttrValuedbl(GearNodes(a), "a_sni")
                        diagrammlaenge = XML.GetAttrValuedbl(GearNodes(a), "diagrammlaenge")
                        Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                        If Not SecondNodes(0) Is Nothing Then
                            ' Each known child name fills its own group of fields. Unknown
                            ' children are ignored, and a repeated child overwrites the values of
                            ' the earlier one.
                            For xx = 0 To SecondNodes.Count - 1
                                If SecondNodes(xx).Name = "s_nq" Then
                                    sn_q_nom = XML.GetAttrValuedbl(SecondNodes(xx), "nom")
                                    sn_q_min = XML.GetAttrValuedbl(SecondNodes(xx), "min")
                                    sn_q_max = XML.GetAttrValuedbl(SecondNodes(xx), "max")
                                End If
                                If SecondNodes(xx).Name = "s_vq" Then
                                    s_vq_nom = XML.GetAttrValuedbl(SecondNodes(xx), "nom")
                                    s_vq_min = XML.GetAttrValuedbl(SecondNodes(xx), "min")
                                    s_vq_max = XML.GetAttrValuedbl(SecondNodes(xx), "max")
                                End If
                                If SecondNodes(xx).Name = "W_k" Then
                                    WK = XML.GetAttrValuedbl(SecondNodes(xx), "nom")
                                    WK_min = XML.GetAttrValuedbl(SecondNodes(xx), "min")
                                    WK_max = XML.GetAttrValuedbl(SecondNodes(xx), "max")
                                    WK_mB = XML.GetAttrValuedbl(SecondNodes(xx), "nom_mB")
                                    WK_min_mB = XML.GetAttrValuedbl(SecondNodes(xx), "min_mB")
                                    WK_max_mB = XML.GetAttrValuedbl(SecondNodes(xx), "max_mB")
                                End If
                                If SecondNodes(xx).Name = "RadialesEinkugelMass" Then
                                    radialesEinkugelMass_nom = XML.GetAttrValuedbl(SecondNodes(xx), "nom")
                                    radialesEinkugelMass_min = XML.GetAttrValuedbl(SecondNodes(xx), "min")
                                    radialesEinkugelMass_max = XML.GetAttrValuedbl(SecondNodes(xx), "max")
                                End If
                                ' The radial one-ball values for this variant sit one level
                                ' deeper, inside a mitBearbeitungsZugabe child.
                                If SecondNodes(xx).Name = "mitBearbeitungsZugabe" Then
                                    Dim ThirdNodes As XmlNodeList
                                    ThirdNodes = SecondNodes(xx).ChildNodes
                                    If Not ThirdNodes(0) Is Nothing Then
                                        For xxx = 0 To ThirdNodes.Count - 1
                                            If ThirdNodes(xxx).Name = "RadialesEinkugelMass" Then
                                                radialesEinkugelMass_nom_mB = XML.GetAttrValuedbl(ThirdNodes(xxx), "nom")
                                                radialesEinkugelMass_min_mB = XML.GetAttrValuedbl(ThirdNodes(xxx), "min")
                                                radialesEinkugelMass_max_mB = XML.GetAttrValuedbl(ThirdNodes(xxx), "max")
                                            End If
                                        Next
                                    End If
                                End If
                                ' These IMO elements use nominal, minimal and maximal as attribute
                                ' names, unlike the nom, min and max used above.
                                If SecondNodes(xx).Name = "TangentialesZweiRollenmassIMO" Then
                                    tangentialesZweiRollenmassIMO_nom = XML.GetAttrValuedbl(SecondNodes(xx), "nominal")
                                    tangentialesZweiRollenmassIMO_min = XML.GetAttrValuedbl(SecondNodes(xx), "minimal")
                                    tangentialesZweiRollenmassIMO_max = XML.GetAttrValuedbl(SecondNodes(xx), "maximal")
                                End If
                                If SecondNodes(xx).Name = "TangentialesZweiRollenmassIMOMitBearbeitungszugabe" Then
                                    tangentialesZweiRollenmassIMO_nom_mB = XML.GetAttrValuedbl(SecondNodes(xx), "nominal")
                                    tangentialesZweiRollenmassIMO_min_mB = XML.GetAttrValuedbl(SecondNodes(xx), "minimal")
                                    tangentialesZweiRollenmassIMO_max_mB = XML.GetAttrValuedbl(SecondNodes(xx), "maximal")
                                End If
                                If SecondNodes(xx).Name = "ZustellmassIMO" Then
                                    zustellmassIMO_min = XML.GetAttrValuedbl(SecondNodes(xx), "minimal")
                                    zustellmassIMO_max = XML.GetAttrValuedbl(SecondNodes(xx), "maximal")
                                End If
                                If SecondNodes(xx).Name = "ZustellmassIMOMitBearbeitungszugabe" Then
                                    zustellmassIMO_min_mB = XML.GetAttrValuedbl(SecondNodes(xx), "minimal")
                                    zustellmassIMO_max_mB = XML.GetAttrValuedbl(SecondNodes(xx), "maximal")
                                End If
                                If SecondNodes(xx).Name = "Zahnkopfhoehe" Then
                                    h_aq = XML.GetAttrValuedbl(SecondNodes(xx), "h_aq")
                                    h_vq = XML.GetAttrValuedbl(SecondNodes(xx), "h_vq")
                                    ' The HasAttribute check keeps zahnhoehe_h unchanged when the
                                    ' attribute is absent, so its previous value survives.
                                    Dim elem As XmlElement = SecondNodes(xx)
                                    If elem.HasAttribute("zahnhoehe_h") Then
                                        zahnhoehe_h = XML.GetAttrValuedbl(SecondNodes(xx), "zahnhoehe_h")
                                    End If
                                End If
                                If SecondNodes(xx).Name = "Messkoerper" Then
                                    k = XML.GetAttrValuedbl(SecondNodes(xx), "k")
                                    dm = XML.GetAttrValuedbl(SecondNodes(xx), "D_M")
                                    dm1 = XML.GetAttrValuedbl(SecondNodes(xx), "D_M")
                                    ' Not binds after the comparison, so this reads as (Not type =
                                    ' GearRack) Or gearnr = 0. Every non-rack gear and the pinion
                                    ' of a rack read the ball and roller measures, while the rack
                                    ' side (gearnr 1) keeps its earlier values.
                                    If Not type = "GearRack" Or gearnr = 0 Then
                                        Mdk = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK")
                                        Mdk_min = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK_min")
                                        Mdk_max = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK_max")
                                        Mdk_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK_mB")
                                        Mdk_min_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK_min_mB")
                                        Mdk_max_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dK_max_mB")
                                        MdR = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR")
                                        MdR_min = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR_min")
                                        MdR_max = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR_max")
                                        MdR_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR_mB")
                                        MdR_min_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR_min_mB")
                                        MdR_max_mB = XML.GetAttrValuedbl(SecondNodes(xx), "M_dR_max_mB")
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        GearNodes = objCalcXML.GetElementsByTagName("Toleranzen")

        If Not GearNodes(0) Is Nothing Then
            For a = 0 To GearNodes.Count - 1
                If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                    ' A Zahnwelle never reads the standard attribute, so its toleranceStandard
                    ' stays at the initial empty string or an earlier value.
                    If type <> "Zahnwelle" Then toleranceStandard = XML.GetAttrValue(GearNodes(a), "standard")
                    quality = XML.GetAttrValue(GearNodes(a), "qualitaet")
                    ' For these two standards, quality combines both grade parts; qualitaet 6 and
                    ' gradePart2 7 give 6 / 7.
                    If toleranceStandard = "ISO_1328" Or toleranceStandard = "ANSI_AGMA_2015" Then
                        quality = quality & " / " & XML.GetAttrValue(GearNodes(a), "gradePart2")
                    End If
                    F_beta = XML.GetAttrValuedbl(GearNodes(a), "F_beta")
                    F_r = XML.GetAttrValuedbl(GearNodes(a), "F_r")
                    f_p_einzel = XML.GetAttrValuedbl(GearNodes(a), "f_p")
                    F_p_gesamt = XML.GetAttrValuedbl(GearNodes(a), "F_p")
                    f_H_beta = XML.GetAttrValuedbl(GearNodes(a), "f_Hbeta")
                    ' Zahnwelle reads only F_alpha, and the other types read F_i_ss, f_i_ss and
                    ' F_f instead, so whichever group is not read keeps its previous values.
                    If type = "Zahnwelle" Then
                        F_alpha = XML.GetAttrValuedbl(GearNodes(a), "F_alpha")
                    Else
                        F_i_ss = XML.GetAttrValuedbl(GearNodes(a), "F_i_ss")
                        kleinF_i_ss = XML.GetAttrValuedbl(GearNodes(a), "f_i_ss")
                        F_f = XML.GetAttrValuedbl(GearNodes(a), "F_f")
                    End If
                End If
            Next
        End If

        ' Only attributes actually present on the gear's material element are read, through the
        ' Select on attribute names; missing ones leave their fields untouched, as material_type
        ' stays at ---.
        GearNodes = objCalcXML.GetElementsByTagName("material")

        If Not GearNodes(0) Is Nothing Then
            For a = 0 To GearNodes.Count - 1
                If GearNodes(a).ParentNode.Name = "Gear" Then
                    If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                        Dim attr As System.Xml.XmlNode
                        attr = GearNodes.Item(a)
                        If attr.Attributes.Count > 0 Then
                            For i = 0 To attr.Attributes.Count - 1
                                Select Case attr.Attributes.Item(i).Name
                                    Case "name"
                                        material_name = XML.GetAttrValue(GearNodes(a), "name")
                                    Case "Hardness"
                                        Hardness = XML.GetAttrValuedbl(GearNodes(a), "Hardness")
                                    Case "HardnessUnit"
                                        Hardness_Unit = XML.GetAttrValue(GearNodes(a), "HardnessUnit")
                                    Case "sDINTreatmentType"
                                        DINTreatmentType = XML.GetAttrValue(GearNodes(a), "sDINTreatmentType")
                                    Case "sMaterialType"
                                        material_type = XML.GetAttrValue(GearNodes(a), "sMaterialType")
                                End Select
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Load-capacity data (rho_F, roughness and case depth) is read for every type except
        ' Zahnwelle, which instead gets these values zeroed and hasEHT set to False.
        If Not type = "Zahnwelle" Then

            hasEHT = False
            GearNodes = objCalcXML.GetElementsByTagName("tragfaehigkeit")

            If Not GearNodes(0) Is Nothing Then
                For a = 0 To GearNodes.Count - 1
                    If GearNodes(a).ParentNode.Name = "Gear" Then
                        If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                            rho_F = XML.GetAttrValuedbl(GearNodes(a), "rho_F")
                            Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                            If Not SecondNodes(0) Is Nothing Then
                                For xx = 0 To SecondNodes.Count - 1
                                    ' A Flank element under CaseDepth supplies EHT_H and sets
                                    ' hasEHT; if there are several Flank elements, the last one
                                    ' wins.
                                    If SecondNodes(xx).Name = "CaseDepth" Then
                                        Dim ThirdNodes As XmlNodeList = SecondNodes(xx).ChildNodes
                                        If Not ThirdNodes(0) Is Nothing Then
                                            For xxx = 0 To ThirdNodes.Count - 1
                                                If ThirdNodes(xxx).Name = "Flank" Then
                                                    EHT_H = XML.GetAttrValuedbl(ThirdNodes(xxx), "Eht_H")
                                                    hasEHT = True
                                                End If
                                            Next
                                        End If
                                    ElseIf SecondNodes(xx).Name = "Roughness" Then
                                        rauhtiefeFlanke = XML.GetAttrValuedbl(SecondNodes(xx), "rauhtiefeFlanke")
                                        rauhtiefeFuss = XML.GetAttrValuedbl(SecondNodes(xx), "rauhtiefeFuss")
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Else
            rho_F = 0
            rauhtiefeFlanke = 0
            rauhtiefeFuss = 0
            EHT_H = 0
            hasEHT = False
        End If

        ' hasWidthModifications follows whether a WidthModification element has child nodes. When
        ' the gear has no WidthModification element, the flag is not written and keeps its
        ' previous value.
        GearNodes = objCalcXML.GetElementsByTagName("Modifications")

        If Not GearNodes(0) Is Nothing Then
            For a = 0 To GearNodes.Count - 1
                If GearNodes(a).ParentNode.Name = "Gear" Then
                    If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr Then
                        Dim secondnodes As XmlNodeList = GearNodes(a).ChildNodes
                        If Not secondnodes(0) Is Nothing Then
                            For childIndex As Integer = 0 To secondnodes.Count - 1
                                If secondnodes(childIndex).Name = "WidthModification" Then
                                    If secondnodes(childIndex).HasChildNodes = True Then
                                        hasWidthModifications = True
                                    Else
                                        hasWidthModifications = False
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' Pair-level elements named GearPair hold the distance and the pair test values; which of
        ' them belong to this gear depends on type and gearnr. The GearPair type uses only the
        ' first element, and the integer 1 is converted implicitly to the string 1 for the pair
        ' position.
        GearNodes = objCalcXML.GetElementsByTagName("GearPair")

        If Me.type = "GearPair" Then
            If Not GearNodes(0) Is Nothing Then
                Me.a = XML.GetAttrValuedbl(GearNodes(0), "a")
                steuerungszeichen3Replacement = 1

                'Erfassen der verzahnungsgruppe, der vorliegenden tastzahnweite
                Dim SecondNodes As XmlNodeList = GearNodes(0).ChildNodes
                If Not SecondNodes(0) Is Nothing Then
                    For xx = 0 To SecondNodes.Count - 1
                        If SecondNodes(xx).Name = "Pruefmasse" Then
                            'Erfassen der vorhandenen Messkreisdaten
                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                        End If
                    Next
                End If
            End If
        ElseIf Me.type = "Zahnwelle" Then

            ' A Zahnwelle has no distance (Me.a = 0) and no A_ae or A_ai. It takes the reference
            ' diameter db and the norm designation; gear 1 uses normbezeichnung2 instead when that
            ' attribute is present and not empty.
            If Not GearNodes(0) Is Nothing Then
                Me.a = 0
                d_Bezug = XML.GetAttrValuedbl(GearNodes(0), "db")
                pName = XML.GetAttrValue(GearNodes(0), "normbezeichnung")
                Dim attr As XmlNode
                attr = GearNodes(0).Attributes.GetNamedItem("normbezeichnung2")
                If Not attr Is Nothing Then
                    pName2 = XML.GetAttrValue(GearNodes(0), "normbezeichnung2")
                Else
                    pName2 = ""
                End If
                If Not pName2.Equals("") And gearnr = 1 Then
                    pName = pName2
                End If

                Dim SecondNodes As XmlNodeList = GearNodes(0).ChildNodes
                If Not SecondNodes(0) Is Nothing Then
                    For xx = 0 To SecondNodes.Count - 1
                        If SecondNodes(xx).Name = "Pruefmasse" Then
                            'Erfassen der vorhandenen Messkreisdaten
                            A_ae = 0
                            A_ai = 0
                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                        End If
                    Next
                End If
            End If
        ElseIf Me.type = "PlanetaryGearTrain" Then
            ' GetElementsByTagName returns a list even when no element matches, so with no pair
            ' elements the loops below simply do not run. Pairs are told apart by their pair
            ' attribute, which each element must carry. The position strings take the element's
            ' 1-based index among all GearPair elements.
            If Not GearNodes Is Nothing Then
                ' Gear 0 of a planetary set uses the Sun - Planet pair as its primary pair and has
                ' no secondary pair, so all second-pair values are zeroed first.
                If gearnr = 0 Then
                    a2 = 0
                    A_ae2 = 0
                    A_ai2 = 0
                    j_ti2 = 0
                    j_te2 = 0
                    j_ni2 = 0
                    j_ne2 = 0
                    steuerungszeichen4Replacement = Nothing

                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                ElseIf gearnr = 1 Then
                    ' Gear 1 belongs to both pairs: Sun - Planet fills the primary values and
                    ' Planet - Annulus fills the secondary ones.
                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf GearNodes(a).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                                a2 = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen4Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                Else
                    'gear gear train 2
                    a2 = 0
                    ' Any other gear uses Planet - Annulus as its primary pair and has no
                    ' secondary pair.
                    A_ae2 = 0
                    A_ai2 = 0
                    j_ti2 = 0
                    j_te2 = 0
                    j_ni2 = 0
                    j_ne2 = 0
                    steuerungszeichen4Replacement = Nothing


                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        ElseIf Me.type = "GearRack" Then
            ' A GearRack uses only the first pair element and also reads a_GearRack alongside a.
            If Not GearNodes(0) Is Nothing Then
                Me.a = XML.GetAttrValuedbl(GearNodes(0), "a")
                a_GearRack = XML.GetAttrValuedbl(GearNodes(0), "a_GearRack")

                steuerungszeichen3Replacement = 1
                Dim SecondNodes As XmlNodeList = GearNodes(0).ChildNodes
                If Not SecondNodes(0) Is Nothing Then
                    For xx = 0 To SecondNodes.Count - 1
                        If SecondNodes(xx).Name = "Pruefmasse" Then
                            'Erfassen der vorhandenen Messkreisdaten
                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                        End If
                    Next
                End If
            End If
        ElseIf Me.type = "GearTrain3" Or Me.type = "GearTrain4" Then
            'Bestimmen der Steuerzeichen für erste Übersetzung
            If Not GearNodes Is Nothing Then
                ' In a gear train, pairs are numbered by the pair attribute, and gear k takes pair
                ' k - 1 as primary and pair k as secondary. Gear 0 has only pair 0, which becomes
                ' its primary, so its secondary values are zeroed.
                If gearnr = 0 Then
                    a2 = 0
                    steuerungszeichen4Replacement = Nothing
                    'gear ae2
                    A_ae2 = 0
                    A_ai2 = 0
                    j_ti2 = 0
                    j_te2 = 0
                    j_ni2 = 0
                    j_ne2 = 0
                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "0" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                ElseIf gearnr = 1 Then
                    'Bestimmen der Steuerzeichen für zweite Übersetzung
                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "0" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf GearNodes(a).Attributes.GetNamedItem("pair").Value = "1" Then
                                a2 = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen4Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                ElseIf gearnr = 2 Then
                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "1" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            ElseIf GearNodes(a).Attributes.GetNamedItem("pair").Value = "2" Then
                                a2 = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen4Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai2 = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne2 = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                    'GearTrain3 holen Sonderfall dritte uebersetzung komplett holen
                    'und einsetzen
                    If type = "GearTrain3" Then
                        ' GearTrain3 has no pair 2, so any secondary values found in the loop are
                        ' cleared again for its last gear.
                        a2 = 0
                        steuerungszeichen4Replacement = Nothing
                        A_ae2 = 0
                        A_ai2 = 0
                        j_ti2 = 0
                        j_te2 = 0
                        j_ni2 = 0
                        j_ne2 = 0
                    End If
                ElseIf gearnr = 3 Then
                    'Sonderfall Getriebezug-3
                    'Bestimmen der Steuerzeichen für vierten Übersetzung bei Getriebezug-4
                    For a = 0 To GearNodes.Count - 1
                        If Not GearNodes(a) Is Nothing Then
                            If GearNodes(a).Attributes.GetNamedItem("pair").Value = "2" Then
                                Me.a = XML.GetAttrValuedbl(GearNodes(a), "a")
                                steuerungszeichen3Replacement = CStr(a + 1)
                                Dim SecondNodes As XmlNodeList = GearNodes(a).ChildNodes
                                If Not SecondNodes(0) Is Nothing Then
                                    For xx = 0 To SecondNodes.Count - 1
                                        If SecondNodes(xx).Name = "Pruefmasse" Then
                                            'Erfassen der vorhandenen Messkreisdaten
                                            A_ae = XML.GetAttrValuedbl(SecondNodes(xx), "A_ae")
                                            A_ai = XML.GetAttrValuedbl(SecondNodes(xx), "A_ai")
                                            j_ti = XML.GetAttrValuedbl(SecondNodes(xx), "j_ti")
                                            j_te = XML.GetAttrValuedbl(SecondNodes(xx), "j_te")
                                            j_ni = XML.GetAttrValuedbl(SecondNodes(xx), "j_ni")
                                            j_ne = XML.GetAttrValuedbl(SecondNodes(xx), "j_ne")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                    ' Gear 3 is the last gear of a GearTrain4 and has no secondary pair, so its
                    ' second-pair values are zeroed after the scan.
                    a2 = 0
                    steuerungszeichen4Replacement = Nothing
                    'gear ae2
                    A_ae2 = 0
                    A_ai2 = 0
                    j_ti2 = 0
                    j_te2 = 0
                    j_ni2 = 0
                    j_ne2 = 0
                End If
            End If
        End If

        GearNodes = objCalcXML.GetElementsByTagName("userInfo")

        If Not GearNodes(0) Is Nothing Then
            ' id comes from the first userInfo element, which must carry an id attribute.
            id = GearNodes(0).Attributes.GetNamedItem("id").Value
        End If
        ' kopfhoehenAenderungsfaktor is kopfhoehenaenderung divided by m, and kopfradius is rho_ao
        ' times m. Example: kopfhoehenaenderung = 0.5 and m = 2 give 0.25; rho_ao = 0.38 and m = 2
        ' give 0.76. These are Double operations, so m = 0 yields Infinity or NaN rather than an
        ' exception.
        kopfhoehenAenderungsfaktor = kopfhoehenaenderung / m
        kopfradius = rho_ao * m
        GearNodes = objCalcXML.GetElementsByTagName("CADDATA")
        ' Curve points come from CADDATA elements, or from CAD elements when no CADDATA element
        ' exists.
        If GearNodes(0) Is Nothing Then GearNodes = objCalcXML.GetElementsByTagName("CAD")


        ' Each variable keeps the child list of one curve element of the gear, and those declared
        ' As Object are used late bound. A curve missing from the data leaves its variable
        ' Nothing, and the matching block below is skipped.
        Dim KKE1SecondNodes As Object = Nothing
        Dim RootReliefNodes As XmlNodeList = Nothing
        Dim HauptschneideNodes As XmlNodeList = Nothing
        Dim TipReliefNodes As XmlNodeList = Nothing
        Dim ProtuberanzgeradeNodes As Object = Nothing
        Dim ZPKA1secondnodes As Object = Nothing
        Dim ZSKA1secondnodes As Object = Nothing
        Dim KopfrundungNodes As XmlNodeList = Nothing
        Dim KopffaseNodes As Object = Nothing
        Dim KopfkantenbruchNodes As XmlNodeList = Nothing
        Dim KopfabrundungNodes As Object = Nothing
        Dim KopfgeradeNodes As Object = Nothing
        Dim ZusatzpunkteKopffase As XmlNodeList = Nothing
        Dim ZusatzpunkteKopfabrundung As XmlNodeList = Nothing
        Dim tmpnode As Object
        Dim newPoint As ClGearPoint
        Dim mirroredPoint As ClGearPoint
        Dim pointPos(1) As Double
        Dim StartPoint(1) As Double
        Dim feetArray() As ClGearPoint = Nothing
        Dim flankArray() As ClGearPoint = Nothing
        Dim kkeArray() As ClGearPoint = Nothing
        Dim kk1Points() As ClGearPoint = Nothing
        Dim kk2Points() As ClGearPoint = Nothing
        Dim krCenter1 As ClGearPoint = Nothing
        Dim krCenter2 As ClGearPoint = Nothing
        Dim kr1Points() As ClGearPoint = Nothing
        Dim kr2Points() As ClGearPoint = Nothing
        hasKopfkantenerzeuger = False

        If Not GearNodes(0) Is Nothing Then
            'Erfassen der Zahnrad CAD-Kurve)
            For a = 0 To GearNodes.Count - 1
                ' Curves are collected from every matching CAD element that has children; if a
                ' curve name appears more than once, the later element's list replaces the earlier
                ' one.
                If CDbl(GearNodes(a).ParentNode.Attributes.GetNamedItem("nr").Value) = gearnr And GearNodes(a).HasChildNodes = True Then

                    For childIndex As Integer = 0 To GearNodes(a).ChildNodes.Count - 1
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopfgerade" Then
                            KopfgeradeNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopfabrundung" Then
                            KopfabrundungNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "ZusatzPunkteKopfabrundung" Then
                            ZusatzpunkteKopfabrundung = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Protuberanzgerade" Then
                            ProtuberanzgeradeNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "RootRelief" Then
                            RootReliefNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Hauptschneide" Then
                            ' Only a Hauptschneide curve marks the gear as having teeth to build;
                            ' without it, SetData returns False and no point list is touched.
                            HauptschneideNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                            hasFreeTeeth = True
                            XML_Data = objCalcXML
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "TipRelief" Then
                            TipReliefNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopfkantenerzeuger" Then
                            KKE1SecondNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopfkantenbruch" Then
                            KopfkantenbruchNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopfrundung" Then
                            KopfrundungNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If

                        If GearNodes(a).ChildNodes(childIndex).Name = "PunktAmKopfkreis" Then
                            ZPKA1secondnodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "Kopffase" Then
                            KopffaseNodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "ZusatzPunkteKopffase" Then
                            ZusatzpunkteKopffase = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If
                        If GearNodes(a).ChildNodes(childIndex).Name = "ZusatzPunkteKopfgerade" Then
                            ZSKA1secondnodes = GearNodes(a).ChildNodes(childIndex).ChildNodes
                        End If

                    Next
                End If
            Next
            ' From here, a is the next free index of the list being built. feetArray starts with
            ' one empty slot, so if no root curve adds points it stays a one-element array holding
            ' Nothing.
            a = 0
            'größe des ersten array
            ReDim Preserve feetArray(a)
            ' With tool_index 2 the root outline is not collected at all; only the two ends of the
            ' Kopfabrundung curve are kept, as StartKonstruierteEvolvente and
            ' EndeKonstruierteEvolvente.
            If tool_index = 2 Then
                'keine berichnungsgrundlage, sondern punkte+ anlage in input datei
                '2 werkzeug/grenzformrad 
                If Not KopfabrundungNodes Is Nothing Then
                    StartKonstruierteEvolvente = New ClGearPoint
                    StartPoint(0) = XML.GetAttrValuedbl(KopfabrundungNodes(0), "x")
                    StartPoint(1) = XML.GetAttrValuedbl(KopfabrundungNodes(0), "y")
                    StartKonstruierteEvolvente.PointK = StartPoint
                    EndeKonstruierteEvolvente = New ClGearPoint
                    StartPoint(0) = XML.GetAttrValuedbl(KopfabrundungNodes(KopfabrundungNodes.Count - 1), "x")
                    StartPoint(1) = XML.GetAttrValuedbl(KopfabrundungNodes(KopfabrundungNodes.Count - 1), "y")
                    EndeKonstruierteEvolvente.PointK = StartPoint
                End If
                'ZPKA anhand der ZusatzpunkteKopfgerade ermitteln falls diese überhaupt vorhanden sind. Und die Gerade größer als null
                If Not ZusatzpunkteKopfabrundung Is Nothing Then
                    If ZusatzpunkteKopfabrundung.Count <> 0 Then
                        newPoint = New ClGearPoint
                        StartPoint(0) = XML.GetAttrValuedbl(HauptschneideNodes(0), "x")
                        StartPoint(1) = XML.GetAttrValuedbl(HauptschneideNodes(0), "y")
                        newPoint.PointK = StartPoint

                        ' Compares the end of Kopfabrundung with the first Hauptschneide point: a
                        ' distance of 0.0005 gives hasZPKA False, while 0.01 gives True.
                        If (EndeKonstruierteEvolvente.Distance(newPoint) < 10 ^ -3) = True Then
                            hasZPKA = False
                        Else
                            hasZPKA = True
                        End If

                    End If
                End If
            Else

                'keine berichnungsgrundlage, sondern punkte+ anlage in input datei
                'andere werkzeuge
                'kopfgerade
                If Not KopfgeradeNodes Is Nothing Then
                    ' The root outline for other tools is assembled in a fixed order: Kopfgerade,
                    ' its extra points, Kopfabrundung, Kopffase, its extra points, then
                    ' Protuberanzgerade.
                    For Each tmpnode In KopfgeradeNodes
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        ' Clone gives each point its own coordinate array, since pointPos is
                        ' reused for every point.
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If

                'Zusatzpunkte der Kopfgerade
                If Not ZSKA1secondnodes Is Nothing Then
                    'setzte array einen zurueck wenn index in array einen groesser als Null ist
                    If ZSKA1secondnodes.Count > 0 And UBound(feetArray) > 0 Then
                        ' When a following curve has points and the list already holds more than
                        ' one, a steps back one, so the new curve's first point overwrites the
                        ' previous curve's last point. Example: 3 Kopfgerade points fill indices 0
                        ' to 2, and 2 extra points then go to 2 and 3, giving 4 entries instead of
                        ' 5. With only one point stored (UBound 0), no step back happens.
                        a -= 1
                    End If

                    For Each tmpnode In ZSKA1secondnodes
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If

                'neue kopfkante erzeuger Kopfabrundung
                If Not KopfabrundungNodes Is Nothing Then
                    ' The same step-back rule joins Kopfabrundung to whatever the list already
                    ' holds.
                    If KopfabrundungNodes.Count > 0 And UBound(feetArray) > 0 Then
                        a -= 1
                    End If

                    For Each tmpnode In KopfabrundungNodes
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If

                'Kopffase
                If Not KopffaseNodes Is Nothing Then
                    ' The same step-back rule applies to Kopffase.
                    If KopffaseNodes.Count > 0 And UBound(feetArray) > 0 Then
                        a -= 1
                    End If

                    For Each tmpnode In KopffaseNodes
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If

                'Hinzufügen der Kopffasenzusatzpunkte
                If Not ZusatzpunkteKopffase Is Nothing Then
                    ' The same step-back rule applies to the Kopffase extra points.
                    If ZusatzpunkteKopffase.Count > 0 And UBound(feetArray) > 0 Then
                        a -= 1
                    End If

                    For Each tmpnode In ZusatzpunkteKopffase
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If

                'neue kopfkante Protuberanzgerade
                If Not ProtuberanzgeradeNodes Is Nothing Then
                    ' The same step-back rule applies to Protuberanzgerade, the last root curve.
                    If ProtuberanzgeradeNodes.Count > 0 And UBound(feetArray) > 0 Then
                        a -= 1
                    End If

                    For Each tmpnode In ProtuberanzgeradeNodes
                        newPoint = New ClGearPoint
                        ReDim Preserve feetArray(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        feetArray(a) = newPoint
                        a += 1
                    Next
                End If
            End If

            'Flanke: RootRelief und Hauptschneide
            If Not HauptschneideNodes Is Nothing Then
                ' With hasZPKA the first flank node is stored. Otherwise a starts at -1, so the
                ' first node of RootRelief, or of Hauptschneide when RootRelief is absent, is read
                ' past and not stored. Example without ZPKA: 3 RootRelief and 5 Hauptschneide
                ' nodes give 2 + 5 = 7 flank points at indices 0 to 6.
                If hasZPKA Then
                    a = 0
                Else
                    a = -1
                End If
                If Not RootReliefNodes Is Nothing Then
                    For Each tmpnode In RootReliefNodes
                        If a > -1 Then
                            newPoint = New ClGearPoint
                            ReDim Preserve flankArray(a)
                            pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                            pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                            newPoint.PointK = pointPos.Clone
                            flankArray(a) = newPoint
                        End If
                        a += 1
                    Next
                End If
                ' Hauptschneide continues at the index where RootRelief stopped, without the
                ' step-back used for the root curves, so the last RootRelief point and the first
                ' Hauptschneide point are both kept.
                For Each tmpnode In HauptschneideNodes
                    If a > -1 Then
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint = New ClGearPoint
                        ReDim Preserve flankArray(a)
                        newPoint.PointK = pointPos.Clone
                        flankArray(a) = newPoint
                    End If
                    a += 1
                Next
            End If

            'TipRelief
            If Not TipReliefNodes Is Nothing Then
                ' TipRelief does step back one, so its first point replaces the last Hauptschneide
                ' point.
                If TipReliefNodes.Count > 0 Then
                    a -= 1
                End If
                For Each tmpnode In TipReliefNodes
                    newPoint = New ClGearPoint
                    ReDim Preserve flankArray(a)
                    pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                    pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                    newPoint.PointK = pointPos.Clone
                    flankArray(a) = newPoint
                    a += 1
                Next
            End If

            'Kopfkantenerzeuger
            If Not KKE1SecondNodes Is Nothing Then
                ' Kopfkantenerzeuger points are copied in their given order, and any point at all
                ' sets hasKopfkantenerzeuger.
                a = 0
                For Each tmpnode In KKE1SecondNodes
                    newPoint = New ClGearPoint
                    ReDim Preserve kkeArray(a)
                    pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                    pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                    newPoint.PointK = pointPos.Clone
                    kkeArray(a) = newPoint
                    a += 1
                Next
                If a > 0 Then hasKopfkantenerzeuger = True
            End If

            'Kopfkantenbruch, Punkte werden gespiegelt
            If Not KopfkantenbruchNodes Is Nothing Then
                ' Each chamfer point is stored twice: as read in kk1Points, and mirrored about the
                ' y axis with x negated in kk2Points. For example, (1.2, 30) yields (1.2, 30) and
                ' (-1.2, 30).
                a = 0
                For Each tmpnode In KopfkantenbruchNodes
                    newPoint = New ClGearPoint
                    mirroredPoint = New ClGearPoint
                    ReDim Preserve kk1Points(a)
                    ReDim Preserve kk2Points(a)
                    pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                    pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                    newPoint.PointK = pointPos.Clone
                    pointPos(0) = pointPos(0) * -1
                    mirroredPoint.PointK = pointPos.Clone
                    kk1Points(a) = newPoint
                    kk2Points(a) = mirroredPoint
                    a += 1
                Next
            End If

            'Kopfrundung: Mittelpunkt und Punkte
            If Not KopfrundungNodes Is Nothing Then
                ' Only the first CenterPoint child becomes the rounding centre, mirrored like the
                ' chamfer points. The second pass collects every child named point, keeping their
                ' order in kr1Points and kr2Points.
                For Each tmpnode In KopfrundungNodes
                    If tmpnode.Name = "CenterPoint" Then
                        newPoint = New ClGearPoint
                        mirroredPoint = New ClGearPoint
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        pointPos(0) = pointPos(0) * -1
                        mirroredPoint.PointK = pointPos.Clone
                        krCenter1 = newPoint
                        krCenter2 = mirroredPoint
                        Exit For
                    End If
                Next
                a = 0
                For Each tmpnode In KopfrundungNodes
                    If tmpnode.Name = "point" Then
                        newPoint = New ClGearPoint
                        mirroredPoint = New ClGearPoint
                        ReDim Preserve kr1Points(a)
                        ReDim Preserve kr2Points(a)
                        pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                        pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                        newPoint.PointK = pointPos.Clone
                        pointPos(0) = pointPos(0) * -1
                        mirroredPoint.PointK = pointPos.Clone
                        kr1Points(a) = newPoint
                        kr2Points(a) = mirroredPoint
                        a += 1
                    End If
                Next
            End If

            'neue kopfkante erzeuger Punkt am Kopf
            If Not ZPKA1secondnodes Is Nothing Then
                For Each tmpnode In ZPKA1secondnodes
                    pointPos(0) = XML.GetAttrValuedbl(tmpnode, "x")
                    pointPos(1) = XML.GetAttrValuedbl(tmpnode, "y")
                Next
            End If
        End If

        ' The build order is required. CreateFlankSpline reads FUarray(0), written by
        ' CreateFeetSpline, and CreateKopfkantenerzeuger reads the first FL1array and last
        ' FL2array points, written by CreateFlankSpline. CreateKK is skipped whenever a tip
        ' rounding has cleared KK, and it needs at least two chamfer points.
        If hasFreeTeeth Then
            If Not tool_index = 2 Then CreateFeetSpline(feetArray)
            CreateFlankSpline(flankArray)
            If KK Then CreateKK(kk1Points, kk2Points)
            If hasKopfkantenerzeuger Then CreateKopfkantenerzeuger(kkeArray)
            If hasKopfkantenrundung Then CreateKopfkantenrundung(krCenter1, krCenter2, kr1Points, kr2Points)
        End If
        Return hasFreeTeeth
    End Function


    ''' <summary>
    ''' Builds both tip-edge generator lists from the flank ends. Input points are walked from last
    ''' to first, and the input's first point is dropped when it lies within Accuracy of
    ''' FL1array(0), unless it is the only point. KKE1array receives the kept points in that
    ''' reversed order and then FL1array(0). KKE2array starts with the last FL2array point, then
    ''' mirrors KKE1array from the back, except that final flank point. Example: inputs P0 to P3,
    ''' with P0 on the flank, give KKE1 = P3, P2, P1, F and KKE2 = F', P1', P2', P3'.
    ''' </summary>
    Private Sub CreateKopfkantenerzeuger(ByRef KKEpoints() As ClGearPoint)
        Dim ptp As Object
        Dim ptArray() As ClGearPoint = Nothing
        Dim pt As ClGearPoint
        Dim a As Object
        Dim aa As Short 'array index
        Dim point(1) As Double
        ' a is an Object used as a late-bound index counting down from the upper bound; the For
        ' Each only sets how many times the body runs, and the element used each time is
        ' KKEpoints(a).
        a = UBound(KKEpoints)
        aa = 0
        Dim found As Boolean
        For Each ptp In KKEpoints
            found = False
            If a = 0 Then
                If Sqrt((FL1array(0).x - KKEpoints(a).x) ^ 2 + (FL1array(0).y - KKEpoints(a).y) ^ 2) < Accuracy Then
                    found = True
                End If
            End If
            If a = UBound(KKEpoints) Then
                found = False
            End If
            If found = False Then

                pt = New ClGearPoint
                ReDim Preserve ptArray(aa)

                point(0) = KKEpoints(a).x
                point(1) = KKEpoints(a).y

                pt.PointK = point.Clone
                ptArray(aa) = pt

                aa += 1
            End If

            a = a - 1
        Next

        a = 0
        For Each ptp In ptArray
            ' Each assignment to KKE1array goes through the property setter, which appends a copy
            ' of the point rather than replacing the list.
            KKE1array = ptp
        Next
        KKE1array = FL1array(0)

        ' KKE2array then mirrors KKE1array from its second-to-last entry down to the first, so the
        ' flank point appended last to KKE1array is not mirrored; the FL2array point added here
        ' takes its place on the other side.
        KKE2array = FL2array(UBound(FL2array))


        'spiegeln der punkte
        For a = UBound(KKE1array) - 1 To 0 Step -1
            pt = New ClGearPoint


            point(0) = KKE1array(a).x * -1
            point(1) = KKE1array(a).y

            pt.PointK = point
            KKE2array = pt
        Next


    End Sub

    ''' <summary>
    ''' Each rounding list gets three points. KR1array receives the centre, then the last and the
    ''' first point of KRp1; KR2array receives the mirrored centre, then the first and the last
    ''' point of KRp2, so the two sides run in opposite directions. Both point lists are built
    ''' together in SetData with equal length, which is why the upper bound of KRp1 serves for both.
    ''' </summary>
    Private Sub CreateKopfkantenrundung(ByRef KRCenterp1 As ClGearPoint, ByRef KRCenterp2 As ClGearPoint, ByRef KRp1() As ClGearPoint, ByRef KRp2() As ClGearPoint)
        Dim count As Integer
        count = UBound(KRp1)
        KR1array = KRCenterp1
        KR1array = KRp1(count)
        KR1array = KRp1(0)

        KR2array = KRCenterp2
        KR2array = KRp2(0)
        KR2array = KRp2(count)

    End Sub


    ''' <summary>
    ''' Uses only the first two chamfer points. KK1array gets point 1 then point 0, and KK2array
    ''' gets the mirrored point 0 then point 1, so the two sides run in opposite directions. With
    ''' fewer than two points the indexing throws, and any further points are ignored.
    ''' </summary>
    Private Sub CreateKK(ByRef KKp1() As ClGearPoint, ByRef KKp2() As ClGearPoint)
        KK1array = KKp1(1)
        KK1array = KKp1(0)

        KK2array = KKp2(0)

        KK2array = KKp2(1)

    End Sub


    ''' <summary>
    ''' Turns the collected root points into the FUarray outline across the tooth space. After
    ''' de-duplication, it appends the kept points in reverse, then their mirrors with x negated
    ''' from index 1 on. The mirror of index 0 is skipped, so the turning point appears only once.
    ''' Example: kept points A, B, C give FUarray = C, B, A, B', C'. C is where CreateFlankSpline
    ''' joins the flank, and C' is its mirror at the other end.
    ''' </summary>
    Private Sub CreateFeetSpline(ByRef feetpoints1() As ClGearPoint)
        Dim a As Short 'mySplineIndex
        Dim lastIndex As Short 'max a
        Dim pcount As Short
        ' lastX is declared without a type and so is an Object, while only lastY is a Double.
        Dim skipPoint As Boolean : Dim lastX : Dim lastY As Double
        Dim tmpPoint As ClGearPoint
        Dim mirroredPos(1) As Double

        lastIndex = UBound(feetpoints1)
        pcount = 0
        skipPoint = False
        For a = 0 To lastIndex
            If pcount > 0 Then
                ' A point within Accuracy of the last kept point is skipped, but the last input
                ' point is always kept even when close. skipPoint is reset after each skip, so only
                ' that one point is lost.
                If Sqrt((feetpoints1(a).x - lastX) ^ 2 + (feetpoints1(a).y - lastY) ^ 2) < Accuracy Then
                    skipPoint = True
                End If
                If a = lastIndex Then
                    skipPoint = False
                End If
            End If
            If skipPoint = False Then
                lastX = feetpoints1(a).x
                lastY = feetpoints1(a).y
                skipPoint = False


                ReDim Preserve feetpoints(pcount)
                feetpoints(pcount) = feetpoints1(a)
                pcount += 1
            Else
                skipPoint = False
            End If


        Next

        'reversen des feetspline
        For a = pcount - 1 To 0 Step -1
            ' Each assignment appends through the FUarray setter, so this loop stores the kept
            ' points in reverse order rather than overwriting a single value.
            FUarray = feetpoints(a)
        Next

        For a = 1 To pcount - 1
            'spiegeln laufen
            mirroredPos(0) = -1 * feetpoints(a).x
            mirroredPos(1) = feetpoints(a).y
            tmpPoint = New ClGearPoint
            tmpPoint.PointK = mirroredPos.Clone
            FUarray = tmpPoint
        Next
    End Sub
    ''' <summary>
    ''' Builds the two flank lists. flankpoints1 is walked from last to first: the first point
    ''' handled is always kept, and later ones are dropped when within Accuracy of the previously
    ''' kept point. The final one, input index 0, is compared with FUarray(0) instead, or with
    ''' EndeKonstruierteEvolvente for tool_index 2. The kept points become FL1array in that reversed
    ''' order, and FL1array is then closed with the root or involute end. FL2array receives the
    ''' mirrored side.
    ''' </summary>
    Private Sub CreateFlankSpline(ByRef flankpoints1() As ClGearPoint)


        Dim ptp As Object
        'Array mit ptp
        Dim ptArray() As ClGearPoint = Nothing
        Dim pt As ClGearPoint
        Dim pointmatrix(1) As Double
        Dim a As Object
        Dim aa As Short 'array index
        Dim count As Double

        'Flanke hervorziehen
        'Zwischenpunkte entferenen
        'immer nur letzten index aufrufen
        Dim skipPoint As Boolean
        Dim lastX, lastY As Double
        ' As in CreateKopfkantenerzeuger, a is a late-bound Object index counting down from the
        ' upper bound while the For Each sets the number of passes.
        a = UBound(flankpoints1)
        aa = 0
        For Each ptp In flankpoints1
            skipPoint = False
            ' At a = 0, the last point handled, the comparison is with the start of the root
            ' outline rather than with the previously kept point, so a flank point lying on that
            ' junction is dropped instead of duplicated.
            If a = 0 Then
                If Not tool_index = 2 Then
                    If Sqrt((FUarray(0).x - flankpoints1(a).x) ^ 2 + (FUarray(0).y - flankpoints1(a).y) ^ 2) < Accuracy Then
                        skipPoint = True
                    End If
                Else
                    'spiegelung evolvente
                    If Math.Sqrt((EndeKonstruierteEvolvente.x - flankpoints1(a).x) ^ 2 + (EndeKonstruierteEvolvente.y - flankpoints1(a).y) ^ 2) < Accuracy Then
                        skipPoint = True
                    End If

                End If


            Else
                If Sqrt((flankpoints1(a).x - lastX) ^ 2 + (flankpoints1(a).y - lastY) ^ 2) < Accuracy Then
                    skipPoint = True
                End If
            End If
            ' The first point handled (the input's last) is always kept; lastX and lastY are first
            ' set by it.
            If a = UBound(flankpoints1) Then
                skipPoint = False
            End If
            If skipPoint = False Then

                lastX = flankpoints1(a).x
                lastY = flankpoints1(a).y
                pt = New ClGearPoint
                ReDim Preserve ptArray(aa)

                pointmatrix(0) = flankpoints1(a).x
                pointmatrix(1) = flankpoints1(a).y

                pt.PointK = pointmatrix.Clone
                ptArray(aa) = pt

                aa += 1
            End If

            a = a - 1
        Next

        'Flankenfeldbildung, wird von kopfkreis bis ende evolvente mit aufnahmen

        For Each ptp In ptArray
            FL1array = ptp
        Next

        'Abfang der tool_index 2, werkzeug = grenzformrad

        If gear.tool_index = 2 Then
            ' For tool_index 2 without ZPKA, the involute end is appended to FL1array and its
            ' mirror starts FL2array; count then stops one short of FL1array's end so that point
            ' is not mirrored twice. With ZPKA, nothing is appended and every FL1array point is
            ' mirrored.
            If hasZPKA = False Then
                pt = New ClGearPoint

                pointmatrix(0) = EndeKonstruierteEvolvente.x
                pointmatrix(1) = EndeKonstruierteEvolvente.y
                ' pt and pointmatrix are reused for the mirrored point; the reuse does not alter
                ' the point already stored, because the setter copies x and y into a new point at
                ' the moment of assignment.
                pt.PointK = pointmatrix
                FL1array = pt

                pointmatrix(0) = EndeKonstruierteEvolvente.x * -1
                pt.PointK = pointmatrix
                FL2array = pt
                count = UBound(FL1array) - 1
            Else
                count = UBound(FL1array)
            End If

        Else
            ' Other tools close FL1array with FUarray(0) and start FL2array with FUarray's last
            ' entry, which CreateFeetSpline made the mirror of FUarray(0). Example: kept Q0 to Q3
            ' give FL1array = Q0, Q1, Q2, Q3, U and FL2array = U', Q3', Q2', Q1', Q0', with count
            ' = 3.
            FL1array = FUarray(0)
            FL2array = FUarray(UBound(FUarray))

            count = UBound(FL1array) - 1
        End If

        ' FL2array is filled from index count down to 0, so it runs in the opposite direction to
        ' FL1array and mirrors only x.
        For a = count To 0 Step -1
            pt = New ClGearPoint

            pointmatrix(0) = FL1array(a).x * -1
            pointmatrix(1) = FL1array(a).y
            pt.PointK = pointmatrix
            FL2array = pt
        Next

    End Sub


    ''' <summary>
    ''' An untyped property, so get and set work with Object. Get returns Array.Clone of the backing
    ''' array, which is a shallow copy: the array is new but the ClGearPoint objects are shared.
    ''' Changing x or y on a returned element therefore changes the stored point, which MovePoints
    ''' relies on. Before the first set, the backing array is Nothing and Get throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Property KKE1array()
        Get
            Return intKKE1array.Clone
        End Get
        Set(ByVal value)
            ' Static locals in an instance member live per instance. pointCount starts as Nothing,
            ' which ReDim and += treat as 0, and then counts every point ever set on this
            ' instance, so the setter appends rather than replaces. Each set stores a new point
            ' built from value.x and value.y and updates KKE1length.
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKKE1array(pointCount)
            intKKE1array(pointCount) = pt

            pointCount += 1
            KKE1length = pointCount
        End Set
    End Property
    ''' <summary>
    ''' Uses the same append-by-setter and shallow-clone pattern as KKE1array, updating KKE2length.
    ''' </summary>
    Public Property KKE2array()
        Get
            Return intKKE2array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKKE2array(pointCount)
            intKKE2array(pointCount) = pt
            pointCount += 1
            KKE2length = pointCount
        End Set
    End Property

    ''' <summary>
    ''' Uses the same append-by-setter pattern as KKE1array. Example: three sets on a new instance
    ''' fill indices 0 to 2 and leave FL1length = 3.
    ''' </summary>
    Public Property FL1array()
        Get
            Return intFL1array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intFL1array(pointCount)
            intFL1array(pointCount) = pt
            pointCount += 1
            FL1length = pointCount
        End Set
    End Property
    ''' <summary>
    ''' Uses the same append-by-setter pattern, updating FL2length.
    ''' </summary>
    Public Property FL2array()
        Get
            Return intFL2array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intFL2array(pointCount)
            intFL2array(pointCount) = pt
            pointCount += 1
            FL2length = pointCount
        End Set
    End Property

    ''' <summary>
    ''' Uses the same append-by-setter pattern, updating FUlength.
    ''' </summary>
    Public Property FUarray()
        Get
            Return intFUarray.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intFUarray(pointCount)
            intFUarray(pointCount) = pt
            pointCount += 1
            FUlength = pointCount
        End Set
    End Property

    ''' <summary>
    ''' Uses the same append-by-setter pattern, but no length field is kept, so the count is the
    ''' array's upper bound plus one.
    ''' </summary>
    Public Property KK1array()
        Get
            Return intKK1array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKK1array(pointCount)
            intKK1array(pointCount) = pt
            pointCount += 1
        End Set
    End Property
    ''' <summary>
    ''' Uses the same pattern as KK1array, without a length field.
    ''' </summary>
    Public Property KK2array()
        Get
            Return intKK2array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKK2array(pointCount)
            intKK2array(pointCount) = pt
            pointCount += 1
        End Set
    End Property
    ''' <summary>
    ''' Uses the same pattern as KK1array, without a length field; CreateKopfkantenrundung puts
    ''' three points here.
    ''' </summary>
    Public Property KR1array()
        Get
            Return intKR1array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKR1array(pointCount)
            intKR1array(pointCount) = pt
            pointCount += 1
        End Set
    End Property
    ''' <summary>
    ''' Uses the same pattern as KR1array, without a length field.
    ''' </summary>
    Public Property KR2array()
        Get
            Return intKR2array.Clone
        End Get
        Set(ByVal value)
            Static pointCount As Object
            Dim pt As New ClGearPoint
            Dim pointPos(1) As Double
            pointPos(0) = value.x
            pointPos(1) = value.y
            pt.PointK = pointPos.Clone
            ReDim Preserve intKR2array(pointCount)
            intKR2array(pointCount) = pt
            pointCount += 1
        End Set
    End Property

    ''' <summary>
    ''' Shifts the built outline points by (rootX, rootY) in place, through the shared point objects
    ''' the getters return. The tip points moved are the chamfer when KK is set, otherwise the
    ''' rounding, otherwise the tip-edge generator points. The flank lists, and the root list unless
    ''' tool_index is 2, are reached through gear rather than Me. With tool_index 2 the two involute
    ''' end points move instead. The ByRef offsets stay unchanged, and each call adds the offset
    ''' again.
    ''' </summary>
    Public Sub MovePoints(ByRef rootX As Double, _
                           ByRef rootY As Double)

        ' tmppoint is untyped, so x and y are read and written late bound on each point.
        Dim tmppoint
        'Move Kopfkantenbruch
        If KK = True Then
            For Each tmppoint In KK1array
                tmppoint.x = tmppoint.x + rootX
                tmppoint.y = tmppoint.y + rootY

            Next

            For Each tmppoint In KK2array
                tmppoint.x = tmppoint.x + rootX
                tmppoint.y = tmppoint.y + rootY

            Next
        Else
            'Kopfkantenrundung
            If hasKopfkantenrundung = True Then
                For Each tmppoint In KR1array
                    tmppoint.x = tmppoint.x + rootX
                    tmppoint.y = tmppoint.y + rootY

                Next

                For Each tmppoint In KR2array
                    tmppoint.x = tmppoint.x + rootX
                    tmppoint.y = tmppoint.y + rootY

                Next

            ElseIf hasKopfkantenerzeuger Then
                'Move Kopfkantenerzeuger
                For Each tmppoint In KKE1array
                    tmppoint.x = tmppoint.x + rootX
                    tmppoint.y = tmppoint.y + rootY

                Next
                For Each tmppoint In KKE2array
                    tmppoint.x = tmppoint.x + rootX
                    tmppoint.y = tmppoint.y + rootY

                Next

            End If
        End If
        'move Flankenprofil
        For Each tmppoint In gear.FL1array
            tmppoint.x = tmppoint.x + rootX
            tmppoint.y = tmppoint.y + rootY

        Next
        For Each tmppoint In gear.FL2array
            tmppoint.x = tmppoint.x + rootX
            tmppoint.y = tmppoint.y + rootY

        Next
        If Not tool_index = 2 Then
            For Each tmppoint In gear.FUarray
                tmppoint.x = tmppoint.x + rootX
                tmppoint.y = tmppoint.y + rootY

            Next
        Else
            'move Ende konstruierte evolvente
            StartKonstruierteEvolvente.x += rootX
            StartKonstruierteEvolvente.y += rootY


            EndeKonstruierteEvolvente.x += rootX
            EndeKonstruierteEvolvente.y += rootY

        End If

    End Sub

End Class
