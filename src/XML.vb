#Region "Imports"

Imports System.io
Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System

#End Region

''' <summary>
''' Keeps the program's settings file in the user's application-data folder in step with
''' module-level variables, and reads and checks calculation XML files. IniXML must run first: on
''' first start it copies the default settings file, loads it into objINIXML and fills globals such
''' as basePath, user, password, accuracy and toothCount. The URL builders, the template lookups and
''' the Set functions then use those globals and that document. When a Set function writes, it
''' changes the global and the in-memory document and saves the whole document back to the same
''' file. LoadXML, SavedData, GetCalcType and Checksum work on separate calculation documents and
''' first compare the type attribute of the first Calculation element. Checksum also adds truncated
''' numeric attributes and a time value, squares the total and tests the stored id against it.
''' </summary>
Module XML

#Region "XML-Initialisierung und Pfad holen"

    ''' <summary>
    ''' Builds a path that needs no login. It is basePath followed by the value of the attribute
    ''' named modulname on the first calculation element of the settings document. Under Resume
    ''' Next, a missing element or attribute makes the Return statement fail. The function then ends
    ''' with Nothing instead of raising.
    ''' </summary>
    Function GetCallPathFree(ByRef modulname As String) As String
        Dim nodelist As XmlNodeList

        On Error Resume Next
        nodelist = objINIXML.GetElementsByTagName("calculation")
        Return String.Concat(basePath, nodelist(0).Attributes.GetNamedItem(modulname).Value)

    End Function

    ''' <summary>
    ''' Builds the login URL for a module on the project manager page, or shows a registration
    ''' prompt when no credentials are held. If user or password is missing, it returns Nothing
    ''' whichever button is chosen. With credentials, user name and password are URL-escaped, while
    ''' the internal module name and DatFileName are appended as they are. An empty DatFileName
    ''' leaves out the localFile parameter.
    ''' </summary>
    Function GetCallPathModul(ByRef modulname As String, Optional ByRef DatFileName As String = "") As String
        Dim returnStr As String = Nothing
        ' Or evaluates both sides, so either empty value counts as not registered.
        If user = "" Or password = "" Then
            ' Registration is missing
            If MsgBox(lang.GetText("msg_data_eassistant1") + vbNewLine + lang.GetText("msg_data_eassistant2") + vbNewLine + lang.GetText("msg_data_eassistant3"), vbQuestion Or vbYesNo, lang.GetText("msg_test_eassistant")) = vbYes Then
                ' earegistered is True only while OpenURL runs and is reset right after, so the
                ' prompt path leaves it False.
                earegistered = True
                OpenURL(register, False)
                earegistered = False
            End If
        Else
            ' Stays True for the rest of the run on this path; nothing in this function resets it.
            earegistered = True

            ' call with User access
            Dim intModulname As String
            ' Under Resume Next, a module name with no matching attribute leaves intModulname as
            ' Nothing. String.Concat treats Nothing as empty, so the URL then ends in modulName=
            ' with no value.
            On Error Resume Next
            intModulname = GetInternalModulName(modulname)
            If DatFileName = "" Then
                returnStr = String.Concat(basePath, "AppletProjectManager.html?AGBAkzeptiert=true&userName=", Uri.EscapeDataString(user), "&password=", Uri.EscapeDataString(password), "&modulName=", intModulname)
            Else
                ' For example, DatFileName 'a.xml' adds '&localFile=a.xml' after the module name,
                ' without escaping.
                returnStr = String.Concat(basePath, "AppletProjectManager.html?AGBAkzeptiert=true&userName=", Uri.EscapeDataString(user), "&password=", Uri.EscapeDataString(password), "&modulName=", intModulname, "&localFile=", DatFileName)
            End If
        End If

        Return returnStr
    End Function

    ''' <summary>
    ''' Looks up the attribute named modulname on the first calculation element and returns its
    ''' value. There is no error handling here, so a missing element or attribute raises an
    ''' exception to the caller. GetCallPathModul absorbs that exception with Resume Next.
    ''' </summary>
    Function GetInternalModulName(ByRef modulname As String) As String
        Dim nodelist As XmlNodeList

        nodelist = objINIXML.GetElementsByTagName("calculation")
        Return nodelist(0).Attributes.GetNamedItem(modulname).Value
    End Function

    ''' <summary>
    ''' Loads the settings document and fills the module-level settings from it; it has to run
    ''' before any function here that reads objINIXML or basePath. Any exception, such as a missing
    ''' required attribute, is shown in a message box and the function returns False. Globals set
    ''' before the failure keep their new values.
    ''' </summary>
    Public Function IniXML() As Boolean
        Dim returnbool As Boolean
        Try
            Dim nodelist As XmlNodeList
            Dim curnode As XmlNode
            ' The per-user copy lives here. SetUserData, SetLanguage, SetOptions and
            ' SetManufactoringdataOptions all save to this same path.
            Dim appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\eAssistant\"
            Dim path As String = appDataPath + "eAssistantXML.xml"

            If Not Directory.Exists(appDataPath) Then
                Directory.CreateDirectory(appDataPath)
            End If

            ' On first start the default file next to the executable is copied once. Later runs
            ' never overwrite the user's copy, so changes saved by the Set functions persist. If
            ' the shipped file is missing, File.Copy throws and the Catch reports it.
            If Not File.Exists(path) Then
                Dim startfile As String = My.Application.Info.DirectoryPath + "\eAssistantXML.xml"
                File.Copy(startfile, path)
            End If

            ' Dir returns the file name when the file exists, so this guards loading; after the
            ' copy above it is normally true.
            If Dir(path, vbNormal) <> "" Then
                objINIXML = New XmlDocument

                'Load the xml File with the Contents
                objINIXML.Load(path)

                nodelist = objINIXML.GetElementsByTagName("mainParameters")
                ' domain, register, eassistanthelp and nodecimalplaces are required. A missing one
                ' makes GetNamedItem return Nothing, and the .Value access throws into the Catch.
                domain = nodelist(0).Attributes.GetNamedItem("domain").Value
                register = nodelist(0).Attributes.GetNamedItem("register").Value
                eassistanthelp = nodelist(0).Attributes.GetNamedItem("eassistanthelp").Value
                ' CType to Short throws on a non-numeric value, which also ends in the Catch.
                nodecimalplaces = CType(nodelist(0).Attributes.GetNamedItem("nodecimalplaces").Value, Short)
                curnode = nodelist(0).Attributes.GetNamedItem("accuracy")
                ' accuracy defaults to 0.1 and is replaced only by a positive value. Val reads the
                ' leading number with a period as separator, so '0.05' gives 0.05, while '-1', '0'
                ' or 'abc' leave 0.1.
                accuracy = 0.1
                If Not curnode Is Nothing Then
                    Try
                        If Val(curnode.Value) > 0 Then
                            accuracy = Val(curnode.Value)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                curnode = nodelist(0).Attributes.GetNamedItem("toothCount")
                ' toothCount defaults to 1 and takes only a positive value. A value that Val reads
                ' as 0, such as 'abc', keeps the default.
                toothCount = 1
                If Not curnode Is Nothing Then
                    Try
                        Dim toothCnt As Integer = Val(curnode.Value)
                        If toothCnt > 0 Then
                            toothCount = toothCnt
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' A missing or unparsable attribute reads as False.
                useToothCount = GetAttrValueBool(nodelist(0), "useToothCount")
                curnode = nodelist(0).Attributes.GetNamedItem("connectionType")
                ' connectionType defaults to 0 and accepts 0 or any positive number; a negative
                ' value is ignored.
                connectionType = 0
                If Not curnode Is Nothing Then
                    Try
                        Dim connTyp As Integer = Val(curnode.Value)
                        If connTyp >= 0 Then
                            connectionType = connTyp
                        End If
                    Catch ex As Exception

                    End Try
                End If

                showSurface = GetAttrValueBool(nodelist(0), "showSurface")
                misatroVersion = GetAttrValueBool(nodelist(0), "misatroVersion")

                curnode = nodelist(0).Attributes.GetNamedItem("temp")
                ' tempDir stays empty without a temp attribute. SavedData then falls back to the
                ' environment variables.
                tempDir = ""
                If Not curnode Is Nothing Then
                    Try
                        tempDir = curnode.Value
                    Catch ex As Exception

                    End Try
                End If

                ' domain is forced to end in a slash, so that appending languagePath gives a
                ' separate path segment.
                If Not Right(domain, 1) = "/" Then
                    domain = domain + "/"
                End If

                nodelist = objINIXML.GetElementsByTagName("language")
                ' The active attribute names another attribute on the same language element, and
                ' that attribute's value is the language path. langtype keeps the path before the
                ' slash is added. For example, active='en' with en='x' gives langtype 'x' and
                ' languagePath 'x/'.
                activeLang = nodelist(0).Attributes.GetNamedItem("active").Value
                languagePath = nodelist(0).Attributes.GetNamedItem(activeLang).Value
                langtype = languagePath

                If Not Right(languagePath, 1) = "/" Then
                    languagePath = languagePath + "/"
                End If

                ' basePath is the prefix for every URL built by GetCallPathFree and
                ' GetCallPathModul. With domain 'd/' and languagePath 'x/', it is 'd/x/'.
                basePath = domain + languagePath

                'User And Passwort
                nodelist = objINIXML.GetElementsByTagName("user")
                ' The user element is optional. Without it, user and password keep their current
                ' values, and GetCallPathModul then prompts for registration if they are empty.
                If Not nodelist(0) Is Nothing Then
                    user = nodelist(0).Attributes.GetNamedItem("username").Value
                    password = nodelist(0).Attributes.GetNamedItem("password").Value
                End If

            End If

            ' The misatro element is read only when the misatroVersion flag is set, so its path
            ' attribute is not needed otherwise.
            If misatroVersion Then
                nodelist = objINIXML.GetElementsByTagName("misatro")
                If Not nodelist(0) Is Nothing Then
                    misatroPath = nodelist(0).Attributes.GetNamedItem("path").Value
                End If
            End If

            nodelist = objINIXML.GetElementsByTagName("manufactoringdata")
            ' GetAttrValueBool returns False for a missing manufactoringdata element, so the
            ' dialog flag defaults to off.
            showManufactoringdataDialog = GetAttrValueBool(nodelist(0), "showDialog")

            ' Reached only when nothing above threw; otherwise returnbool stays at its default
            ' False.
            returnbool = True

        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly, msgboxHeadline)
        End Try

        Return returnbool

    End Function

    ''' <summary>
    ''' Sets the in-memory credentials in every case. Only when permanent is True does it also
    ''' replace the user element in the settings document and save it. The globals are assigned
    ''' before the error handler is installed. They therefore keep the new values even when saving
    ''' fails and the function returns False.
    ''' </summary>
    Public Function SetUserData(ByRef usr As String, ByRef pw As String, ByRef permanent As Boolean) As Boolean

        Dim returnbool As Boolean = False

        user = usr
        password = pw

        'wenn Berechtigung dann XML File änderen
        On Error GoTo Err_

        If permanent = True Then
            Dim rootnode As XmlNode
            Dim rechtenode As XmlNode
            Dim nodelist As XmlNodeList
            'Get the root element
            rootnode = objINIXML.DocumentElement

            ' Removing any existing user element first keeps at most one in the file, since IniXML
            ' reads only the first.
            nodelist = objINIXML.GetElementsByTagName("user")
            If Not nodelist(0) Is Nothing Then
                nodelist(0).ParentNode.RemoveChild(nodelist(0))
            End If

            Dim newElem As XmlElement = objINIXML.CreateElement("user")
            newElem.SetAttribute("username", usr)
            newElem.SetAttribute("password", pw)
            'create the new node rechten und put newNode as the child
            rechtenode = rootnode.AppendChild(newElem)

            ' The whole document is saved, so any other in-memory changes to objINIXML are written
            ' at the same time.
            objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\eAssistant\eAssistantXML.xml")

        End If

        ' Return leaves before the Err_ label, so False is only reached through the error path.
        Return True

Err_:
        Return False

    End Function

    ''' <summary>
    ''' Marks langStr as the active language in the settings document, sets langtype to the path
    ''' stored under that language's attribute, and saves the file. Only langtype changes in memory;
    ''' languagePath and basePath keep the values IniXML built. If no attribute named langStr
    ''' exists, the .Value access fails and the function returns False. By then active has already
    ''' changed in the in-memory document, but the file has not been saved.
    ''' </summary>
    Public Function SetLanguage(ByRef langStr As String) As Boolean

        Dim returnbool As Boolean = False

        On Error GoTo Err_

        Dim rootnode As XmlNode
        rootnode = objINIXML.DocumentElement

        Dim nodelist As XmlNodeList
        nodelist = objINIXML.GetElementsByTagName("language")

        Dim langNode As XmlElement = CType(nodelist(0), XmlElement)
        langNode.SetAttribute("active", langStr)

        langtype = langNode.Attributes.GetNamedItem(langStr).Value

        objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\eAssistant\eAssistantXML.xml")

        Return True

Err_:
        Return False
    End Function

    Public Function LoadXML(ByRef filename As Object, ByRef calctype As Object) As XmlDocument '------------------------------------------------------------
        ' Name:     LoadXML

        ' Function: check if filename is valid XML and the filename contains calctype
        '           return XmlDocument

        ' Parameters: filename (path, name of XML)
        '             calctype: string

        ' Date:     2004/07/15
        '------------------------------------------------------------
        Dim xmlBerech As XmlDocument = Nothing

        ' Under Resume Next, a failed Load leaves an empty document with no Calculation element.
        ' The check below then fails, and Nothing is returned.
        On Error Resume Next

        If Dir(filename, vbNormal) <> "" Then
            Dim nodes As XmlNodeList
            Dim xmlDoc As XmlDocument

            xmlDoc = New XmlDocument
            ' With XmlResolver set to Nothing, Load does not fetch external DTDs or entities named
            ' in the file.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(filename)

            ' Berechtigung
            nodes = xmlDoc.GetElementsByTagName("Calculation")
            ' Checked before it is read: under Resume Next a failing condition would enter the If.
            If Not nodes Is Nothing AndAlso nodes.Count > 0 AndAlso Not nodes(0).Attributes.GetNamedItem("type") Is Nothing Then
                ' calctype is an Object, so this is a late-bound comparison with the type string.
                ' On a match the loaded document is returned; otherwise the result stays Nothing.
                If calctype = nodes(0).Attributes.GetNamedItem("type").Value Then
                    xmlBerech = xmlDoc
                End If
            End If

        End If

        Return xmlBerech

    End Function

    ''' <summary>
    ''' Writes a calculation given as an XML string to a fixed file in a temp directory and returns
    ''' that file's path. It returns an empty string when there is nothing to write or the data does
    ''' not fit. The marker '---' and an empty string both mean no data. Data is written only if the
    ''' first Calculation type equals calctype and, for HSJoint, the geometry typ also equals
    ''' hstype. A malformed string makes LoadXml throw to the caller, as this function has no
    ''' handler.
    ''' </summary>
    Public Function SavedData(ByRef xmlStr As String, ByRef calctype As String, Optional ByRef hstype As Short = 0) As String

        Dim nodes As XmlNodeList
        Dim oldxmlDoc As New XmlDocument
        Dim tmpPath As String
        Dim typnum As Short

        Dim returnstr As String = ""

        If xmlStr = "---" Or xmlStr = "" Then
            oldxmlDoc = Nothing
        Else
            oldxmlDoc.XmlResolver = Nothing
            ' LoadXml parses the string directly, and the null resolver set above keeps it from
            ' fetching external resources.
            oldxmlDoc.LoadXml(xmlStr)
        End If

        If Not oldxmlDoc Is Nothing Then

            nodes = oldxmlDoc.GetElementsByTagName("Calculation")

            ' An empty list yields Nothing for nodes(0) rather than throwing. Data without a
            ' Calculation element therefore returns an empty string.
            If Not nodes(0) Is Nothing Then
                If calctype = nodes(0).Attributes.GetNamedItem("type").Value Then

                    ' Achsabstand Welle - Welle
                    If calctype = "HSJoint" Then
                        nodes = oldxmlDoc.GetElementsByTagName("geometry")
                        If Not nodes(0) Is Nothing Then
                            typnum = GetAttrValue(nodes(0), "typ")
                            ' A different joint variant is rejected. With the default hstype 0,
                            ' only data whose typ is 0 passes, and a missing geometry element
                            ' skips this test.
                            If Not typnum = hstype Then
                                Return returnstr
                            End If
                        End If
                    End If

                    ' Directory order: the configured tempDir first, then the temp environment
                    ' variable, then tmp, then a fixed folder on drive C.
                    If tempDir = "" Then
                        tmpPath = GetEnvironmentVar("temp")
                        If tmpPath = "" Then
                            tmpPath = GetEnvironmentVar("tmp")
                        End If
                        If tmpPath = "" Then
                            tmpPath = "C:\eAssistant_temp"
                        End If
                    Else
                        tmpPath = tempDir
                    End If

                    ' Every call writes to the same file name, so the previous result is
                    ' overwritten. The returned path is how callers find the written file.
                    returnstr = tmpPath + "\eAssistantCAD.xml"
                    oldxmlDoc.Save(returnstr)

                End If
            End If

        End If

        Return returnstr

    End Function

    ''' <summary>
    ''' Returns False for a missing node, a missing attribute, or a value that Boolean.Parse
    ''' rejects. 'True' and 'false' are accepted in any letter case, while '1' or 'yes' give False.
    ''' </summary>
    Public Function GetAttrValueBool(ByRef node As XmlNode, ByRef name As String) As Boolean
        Dim returnbool As Boolean = False
        Dim curnode As XmlNode

        If Not node Is Nothing Then
            curnode = node.Attributes.GetNamedItem(name)
            If Not curnode Is Nothing Then
                Try
                    returnbool = Boolean.Parse(node.Attributes.GetNamedItem(name).Value)
                Catch ex As Exception

                End Try
            End If
        End If

        Return returnbool
    End Function

    ''' <summary>
    ''' Returns the attribute value, or an empty string when the attribute is missing. The node
    ''' itself must not be Nothing, or the Attributes access throws.
    ''' </summary>
    Public Function GetAttrValue(ByRef node As XmlNode, ByRef name As String) As String
        Dim curnode As XmlNode

        curnode = node.Attributes.GetNamedItem(name)
        If Not curnode Is Nothing Then
            Return node.Attributes.GetNamedItem(name).Value
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Passes the attribute text through Testdezimal and then Val, and returns 0 for a missing
    ''' attribute. Val gives 0 for text that does not start with a number. Callers comparing with 0
    ''' therefore treat a missing attribute like a literal 0.
    ''' </summary>
    Public Function GetAttrValuedbl(ByRef node As XmlNode, ByRef name As String) As Double
        Dim curnode As XmlNode
        Dim faktor As String

        curnode = node.Attributes.GetNamedItem(name)
        If Not curnode Is Nothing Then
            faktor = Testdezimal(node.Attributes.GetNamedItem(name).Value)

            Return Val(faktor)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Sums selected numeric attributes of calcfile for the calculation type typ and adds a value
    ''' taken from the userInfo datum. It squares the total, subtracts it from the userInfo id, and
    ''' returns True only when the difference equals one of the multiples tested at the end. Each
    ''' value is read with Val and cut to its integer part before adding, so only changes in the
    ''' whole-number part alter the sum. A type mismatch shows readErrorText, sets fileError and
    ''' returns False. Any runtime error shows its description and also returns False.
    ''' </summary>
    Public Function Checksum(ByRef typ As String) As Boolean

        Dim nodes As XmlNodeList
        Dim nodeNode As XmlElement
        Dim xmlDoc As New XmlDocument
        Dim curnode As XmlNode

        Dim i As Short

        Dim returnvalue As Boolean = False
        Dim dblZahl As Double
        Dim lngChecksum As Long = 0

        Dim agbstr As String
        Dim idstr As String
        Dim idlng As Long
        Dim lngCalc1, lngCalc2 As Long

        ' From here on, any error jumps to err_. That includes a missing element or attribute,
        ' because an absent list index yields Nothing and the following .Attributes access throws.
        On Error GoTo err_
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(calcfile)

        ' Only the branch for typ runs. An unlisted typ adds nothing here and goes straight to the
        ' userInfo part.
        Select Case typ
            ' ==================================================================================================================
            ' Zahnstange
            ' ==================================================================================================================
            Case "GearRack"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                ' Each branch first checks that the file's own Calculation type matches. The first
                ' Calculation element must exist, or the error handler is reached.
                If nodes(0).Attributes.GetNamedItem("type").Value = "GearRack" Then
                    nodes = xmlDoc.GetElementsByTagName("Geometrie")
                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        ' The parent's nr is compared numerically. nr 0 adds the tooth count z and
                        ' nr 1 adds the rack height, while every Geometrie adds the common values
                        ' below.
                        If nodes(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Then
                            dblZahl = GetAttrValuedbl(nodes(i), "z")
                            ' Math.Truncate drops the fraction before conversion, so 12.7 adds 12
                            ' and -3.9 adds -3. Convert.ToInt32 throws for values outside the
                            ' Int32 range.
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        End If
                        'Hoehe
                        If nodes(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            dblZahl = GetAttrValuedbl(nodes(i), "hoeheZahnstange")
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        End If

                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    Next

                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    ' Exactly two Messkoerper elements are read. With fewer, nodes(1) is Nothing
                    ' and the handler is reached.
                    For i = 0 To 1

                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    Next

                    nodes = xmlDoc.GetElementsByTagName("Pruefmasse")

                    For i = 0 To 1
                        ' Item returns the first child element with that name, and both Pruefmasse
                        ' elements must have one.
                        nodeNode = nodes(i).Item("RadialesEinkugelMass")
                        'RadialesEinkugelMass
                        dblZahl = Val(nodeNode.Attributes.GetNamedItem("nom").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    Next

                    For i = 0 To 1
                        nodeNode = nodes(i).Item("TangentialesZweiRollenmass")
                        'TangentialesZweiRollenmass
                        dblZahl = Val(nodeNode.Attributes.GetNamedItem("nominal").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    Next

                    nodes = xmlDoc.GetElementsByTagName("GearPair")

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a_d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' epsilon_alpha is scaled by 1000 before truncation so that its decimals
                    ' count; 1.634 adds 1634.
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    ' fileError tells the caller that the file type did not match. Exit Function
                    ' skips the userInfo part and returns False.
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

                ' ==================================================================================================================
                ' bevelgearpair
                ' ==================================================================================================================
            Case "BevelGearPair"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "BevelGearPair" Then

                    ' The first two BevelGear elements are read, each with its Result,
                    ' ConeDistance, TipCone, PitchDiameter, RootCone, MouldingBody and GearBody
                    ' children. teethCount goes through Convert.ToInt32 directly, so it must be a
                    ' whole-number string: '20' adds 20, while '20.0' throws.
                    nodes = xmlDoc.GetElementsByTagName("BevelGear")
                    ' BevelGear 1 und 2
                    For i = 0 To 1
                        ' BevelGear
                        'teethCount
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("teethCount").Value)
                        'meanNormalModule
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("meanNormalModule").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'faceWidth
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("faceWidth").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'pressureAngle
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("pressureAngle").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'helixAngle
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("helixAngle").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'BevelGear\Result
                        nodeNode = nodes(i).Item("Result")
                        'pitchAngle
                        dblZahl = Val(nodeNode.Attributes.GetNamedItem("pitchAngle").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'BevelGear\Result\ConeDistance
                        curnode = nodeNode.Item("ConeDistance")
                        'mean
                        dblZahl = Val(curnode.Attributes.GetNamedItem("mean").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'outer
                        dblZahl = Val(curnode.Attributes.GetNamedItem("outer").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'BevelGear\Result\TipCone
                        curnode = nodeNode.Item("TipCone")
                        'outer
                        dblZahl = Val(curnode.Attributes.GetNamedItem("outer").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'BevelGear\Result\PitchDiameter
                        curnode = nodeNode.Item("PitchDiameter")
                        'outer
                        dblZahl = Val(curnode.Attributes.GetNamedItem("outer").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'BevelGear\Result\RootCone
                        curnode = nodeNode.Item("RootCone")
                        'outer
                        dblZahl = Val(curnode.Attributes.GetNamedItem("outer").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        ' BevelGear\MouldingBody
                        nodeNode = nodes(i).Item("MouldingBody")
                        'thickness of moulding body
                        dblZahl = Val(nodeNode.Attributes.GetNamedItem("tB").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        ' BevelGear\MouldingBody\GearBody
                        curnode = nodeNode.Item("GearBody")
                        'thickness of gear body
                        dblZahl = Val(curnode.Attributes.GetNamedItem("tE").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    Next

                    ' GearPair\BevelGearPair
                    nodes = xmlDoc.GetElementsByTagName("BevelGearPair")

                    'hypoidOffset
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("hypoidOffset").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'shaftAngle
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("shaftAngle").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

                ' ==================================================================================================================
                ' gearpair, internalgearpair 
                ' ==================================================================================================================
            Case "Gear"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                ' The typ 'Gear' is matched against the file type 'GearPair'; it is the only case
                ' in which the two names differ.
                If nodes(0).Attributes.GetNamedItem("type").Value = "GearPair" Then

                    ' Werte von Gear 1 und 2 holen
                    nodes = xmlDoc.GetElementsByTagName("Geometrie")
                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        ' Here z goes through GetAttrValuedbl, so a missing z adds 0 instead of
                        ' failing.
                        dblZahl = GetAttrValuedbl(nodes(i), "z")
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 und 2 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    ' Unlike GearRack, each of the two Messkoerper here also adds M_dK and M_dR.
                    For i = 0 To 1
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a_d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'epsilon_alpha
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

                ' ==================================================================================================================
                ' geartrain3, geartrain4
            Case "GearTrain3"

                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "GearTrain3" Then

                    nodes = xmlDoc.GetElementsByTagName("Geometrie")

                    ' ohne das Muttergetriebe (Ritzel 1, Rad1, Ritzel 2 )

                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        ' z is converted straight from its text here, so it must be a whole-number
                        ' string. '25' adds 25, while '25.0' or a missing attribute reaches the
                        ' error handler.
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)
                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 bis 3 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    ' A three-gear train reads three Messkoerper and two GearPair elements;
                    ' GearTrain4 reads four and three.
                    For i = 0 To 2
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")
                    ' Each GearPair adds a_d, a and the scaled epsilon_alpha, in document order.
                    For i = 0 To 1
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("a_d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'epsilon_alpha
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "GearTrain4"

                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "GearTrain4" Then

                    nodes = xmlDoc.GetElementsByTagName("Geometrie")

                    ' ohne das Muttergetriebe (Ritzel 1, Rad1, Ritzel 2 und Rad 2)
                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)

                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 bis 4 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 3
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")
                    For i = 0 To 2
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("a_d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'epsilon_alpha
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

                ' ==================================================================================================================
                ' shaft
                ' ==================================================================================================================
            Case "Shaft"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "Shaft" Then
                    ' Only the first Segment and the first Material count, however many segments
                    ' the shaft has.
                    nodes = xmlDoc.GetElementsByTagName("Segment")
                    ' length 
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("length").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' diameter 1
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("diameter_1").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' diameter 2
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("diameter_2").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    nodes = xmlDoc.GetElementsByTagName("Material")
                    'Density
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("Density").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'DINYieldStress
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("DINYieldStress").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'DINsig_bW
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("DINsig_bW").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'ShearModulus
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("ShearModulus").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    nodes = xmlDoc.GetElementsByTagName("Calculations")

                    ' No loop has run in this branch, so i is still 0 and this reads the first
                    ' Calculations element. stressType and nextID are converted straight from text
                    ' and must be whole numbers.
                    lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("stressType").Value)

                    'maxLoadFactorT
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("maxLoadFactorT").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("nextID").Value)

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' HS verbindung
                ' ==================================================================================================================
            Case "HSJoint"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "HSJoint" Then

                    nodes = xmlDoc.GetElementsByTagName("geometry")

                    ' K_A
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("K_A").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' ltr
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("ltr").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' D2
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("D2").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' a0
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a0").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    ' g_d1
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("g_d1").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    '' material 1 und 2
                    For i = 1 To 2
                        ' Elements named material1 and material2 are found by building the tag
                        ' name from i. Each must have an integer ID.
                        nodes = xmlDoc.GetElementsByTagName("material" & CStr(i))

                        'f_H
                        dblZahl = Val(nodes(0).Attributes.GetNamedItem("f_H").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'f_S
                        dblZahl = Val(nodes(0).Attributes.GetNamedItem("f_S").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'R
                        dblZahl = Val(nodes(0).Attributes.GetNamedItem("R").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'ID
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(0).Attributes.GetNamedItem("ID").Value)
                    Next

                    nodes = xmlDoc.GetElementsByTagName("Journal")
                    ' T_eq
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("T_eq").Value)
                    ' Each Journal value has its own scale before truncation. T_eq 1234 adds 12
                    ' and T_nenn 1234 adds 123, while p_2eq 56 adds 5. S_1eq is multiplied by 100,
                    ' so 1.57 adds 157.
                    dblZahl = dblZahl / 100
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'T_nenn
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("T_nenn").Value)
                    dblZahl = dblZahl / 10
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'd
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'p_2eq
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("p_2eq").Value)
                    dblZahl = dblZahl / 10
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'S_1eq
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("S_1eq").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl * 100))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' planetarygeartrain
                ' ==================================================================================================================
            Case "PlanetaryGearTrain"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "PlanetaryGearTrain" Then

                    nodes = xmlDoc.GetElementsByTagName("Geometrie")
                    ' sun und ring
                    For i = 0 To nodes.Count - 1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        ' Only gears whose parent has nr 0 or 1 count; Geometrie elements with any
                        ' other nr do not affect the sum.
                        If nodes(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or
                            nodes(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)

                            'Modul
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'breite
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'd_a
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'd
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'A_dae
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'beta
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'alpha_n
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'd-Ff
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        End If
                    Next

                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    '  nur sun and ring holen
                    For i = 0 To nodes.Count - 1
                        ' Here nr is read from the grandparent, since Messkoerper sits one level
                        ' deeper than Geometrie. This loop runs over all elements instead of a
                        ' fixed count.
                        If nodes(i).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or
                            nodes(i).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then

                            'D_M
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'M_dK
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'M_dR
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        End If
                    Next

                    ' Achsabstand und Übersetzung sun gegen planet berechnen
                    nodes = xmlDoc.GetElementsByTagName("GearPair")
                    For i = 0 To nodes.Count - 1
                        ' Only GearPair elements whose pair attribute is exactly 'Sun - Planet'
                        ' count. A GearPair without a pair attribute makes .Value fail.
                        If nodes(i).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("a_d").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("a").Value)
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                            'epsilon_alpha
                            dblZahl = Val(nodes(i).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                            lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        End If
                    Next

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' Zahnwelle (Spline)
                ' ==================================================================================================================
            Case "Zahnwelle"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "Zahnwelle" Then
                    nodes = xmlDoc.GetElementsByTagName("Geometrie")

                    ' The Zahnwelle per-gear sum has no beta term. Its GearPair adds a_d and
                    ' epsilon_alpha but not a.
                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)

                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 und 2 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 1
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a_d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'epsilon_alpha
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' Gear External
                ' ==================================================================================================================
            Case "ExternalGear"
                ' ExternalGear and InternalGear add the same terms as GearPair, except that z is
                ' converted straight from text and must be a whole number.
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "ExternalGear" Then
                    nodes = xmlDoc.GetElementsByTagName("Geometrie")

                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)

                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 und 2 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 1
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a_d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'epsilon_alpha
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' Internal Gear 
                ' ==================================================================================================================
            Case "InternalGear"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "InternalGear" Then
                    nodes = xmlDoc.GetElementsByTagName("Geometrie")

                    For i = 0 To nodes.Count - 1
                        'z1
                        If nodes(i).ParentNode.Name.Equals("MasterGear") Then
                            Continue For
                        End If
                        lngChecksum = lngChecksum + Convert.ToInt32(nodes(i).Attributes.GetNamedItem("z").Value)

                        'Modul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("m").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'breite
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("b").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd_a
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_a").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'A_dae
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("A_dae").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'alpha_n
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("alpha_n").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'd-Ff
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("d_Ff").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Messkoerper 1 und 2 holen
                    nodes = xmlDoc.GetElementsByTagName("Messkoerper")
                    For i = 0 To 1
                        'D_M
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("D_M").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dK
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dK").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'M_dR
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("M_dR").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    ' Achsabstand und Übersetzung
                    nodes = xmlDoc.GetElementsByTagName("GearPair")

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a_d").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("a").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                    'epsilon_alpha
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If
                ' ==================================================================================================================
                ' HIRTH
                ' ==================================================================================================================
            Case "Hirth"
                nodes = xmlDoc.GetElementsByTagName("Calculation")
                If nodes(0).Attributes.GetNamedItem("type").Value = "Hirth" Then

                    nodes = xmlDoc.GetElementsByTagName("Werkstueck")

                    ' Two Werkstueck and two Flankenpressung elements are read, then the first
                    ' Verzahnung, whose teethCount must be a whole-number string.
                    For i = 0 To 1
                        'Fraesbahnwinkel_alpha
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Fraesbahnwinkel_alpha").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'Flankenwinkel_beta
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Flankenwinkel_beta").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'Flankenwinkel_gamma
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Flankenwinkel_gamma").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                        'hoehe_rohling
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("hoehe_rohling").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next

                    nodes = xmlDoc.GetElementsByTagName("Flankenpressung")
                    For i = 0 To 1
                        'Drehmoment
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Drehmoment").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'Umfangskraft
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Umfangskraft").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'Axialkraft
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Axialkraft").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'Vorspannkraft
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Vorspannkraft").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'Zahnflankenflaeche
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("Zahnflankenflaeche").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'FlaechenpressungMax
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("FlaechenpressungMax").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                        'flaechenpressungZul
                        dblZahl = Val(nodes(i).Attributes.GetNamedItem("flaechenpressungZul").Value)
                        lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    Next
                    nodes = xmlDoc.GetElementsByTagName("Verzahnung")
                    lngChecksum = lngChecksum + Convert.ToInt32(nodes(0).Attributes.GetNamedItem("teethCount").Value)
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("outerdiameter").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("innerdiameter").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("outertoothdepth").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))
                    dblZahl = Val(nodes(0).Attributes.GetNamedItem("phi").Value)
                    lngChecksum = lngChecksum + Convert.ToInt32(Math.Truncate(dblZahl))

                Else
                    MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


        End Select

        'UserInfo
        nodes = xmlDoc.GetElementsByTagName("userInfo")
        ' datum must exist on the first userInfo element. The scan finds the first '-', removes it
        ' and one character after it, and splits the rest at the first ':'. It adds the part after
        ' the colon plus the part before it times 100. For example, 'abc- 12:34' leaves '12:34'
        ' and adds 34 + 1200 = 1234.
        agbstr = nodes(0).Attributes.GetNamedItem("datum").Value
        For i = 0 To agbstr.Length - 1
            If agbstr(i) = "-" Then
                agbstr = agbstr.Remove(0, i + 2)
                For z = 0 To agbstr.Length
                    If agbstr(z) = ":" Then
                        ' Both parts go through Convert.ToInt32, so they must be plain integers;
                        ' other characters reach the error handler.
                        lngChecksum = lngChecksum + Convert.ToInt32(agbstr.Remove(0, z + 1))
                        lngChecksum = lngChecksum + Convert.ToInt32(agbstr.Remove(z, (agbstr.Length - z))) * 100
                        Exit For
                    End If
                Next
                ' Only the first dash is used. A datum without a dash adds nothing.
                Exit For
            End If
        Next

        ' Squaring makes small changes in the total large: 1234 becomes 1522756. The sum is a
        ' Long, so the square stays in range for totals below about three billion.
        lngChecksum = lngChecksum * lngChecksum

        nodes = xmlDoc.GetElementsByTagName("userInfo")
        curnode = nodes(0).Attributes.GetNamedItem("id")
        ' Without an id attribute, the function returns False without showing a message.
        If curnode Is Nothing Then
            Exit Function
        End If

        idlng = Convert.ToInt64(nodes(0).Attributes.GetNamedItem("id").Value)
        ' The difference between the stored id and the squared total is the value tested below.
        lngChecksum = idlng - lngChecksum

        lngCalc1 = 6403

        'auf geraden ID-Wert prüfen
        i = 19
        ' The first pass sets lngCalc1 to 337 * 19, which is again 6403, so the candidates are 337
        ' * k for k from 19 to 99, that is 6403 to 33363. The loop stops at the first candidate
        ' that is not below the difference, so the equality test passes only for an exact multiple
        ' in that range. A difference of 6403 or less passes only when it is 6403 itself.
        Do Until lngChecksum <= lngCalc1 Or i > 99
            lngCalc1 = 337 * i
            i = i + 1
        Loop
        If lngCalc1 = lngChecksum Then
            Return True
        End If

        lngCalc2 = 7777
        'auf ungerade ID-Wert prüfen
        i = 1
        ' Same test with 7777 * k for k from 1 to 99, that is 7777 to 769923. A difference of
        ' 15554 stops the loop at k = 2 and returns True.
        Do Until lngChecksum <= lngCalc2 Or i > 99
            lngCalc2 = 7777 * i
            i = i + 1
        Loop
        If lngCalc2 = lngChecksum Then
            Return True
        End If

        ' returnvalue is never set to True, so reaching this point means that no multiple matched.
        Return returnvalue

        ' ==================================================================================================================
        ' Error-Handling
        ' ==================================================================================================================

err_:
        ' After the message, the function ends with its default value, False.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)

    End Function

    ''' <summary>
    ''' Loads calcfile and returns the type attribute of its first Calculation element.
    ''' GetElementsByTagName returns an empty list rather than Nothing. A file without Calculation
    ''' therefore fails at nodes(0).Attributes and goes to Err_, and a load error takes the same
    ''' path. Err_ shows the error and returns an empty string.
    ''' </summary>
    Public Function GetCalcType() As String
        Dim nodes As XmlNodeList
        Dim xmlDoc As XmlDocument = Nothing

        Dim returnstr As String = ""

        On Error GoTo Err_

        xmlDoc = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(calcfile)

        ' Berechtigung
        If Not xmlDoc Is Nothing Then
            nodes = xmlDoc.GetElementsByTagName("Calculation")
            If Not nodes Is Nothing Then
                Return nodes(0).Attributes.GetNamedItem("type").Value
            End If
        End If

        Return returnstr

Err_:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
        Return returnstr
    End Function

    ''' <summary>
    ''' Updates the option globals and writes them to mainParameters, creating any attribute that is
    ''' not yet present, then saves the settings file. In memory, accuracy is parsed through
    ''' Testdezimal and Val, while the raw acc text is what gets stored. toothCount takes Val(count)
    ''' here without the positivity check that IniXML applies on the next start. Booleans and
    ''' numbers are written by implicit string conversion: useToothCount True becomes 'True', which
    ''' GetAttrValueBool reads back. On an exception, the globals may already have changed even
    ''' though False is returned.
    ''' </summary>
    Public Function SetOptions(ByRef acc As String, ByRef count As String, ByRef verbindenIndex As Integer, ByRef useCount As Boolean, ByRef showSurf As Boolean) As Boolean
        Dim returnbool As Boolean

        Try
            returnbool = False

            accuracy = Val(Testdezimal(acc))
            toothCount = Val(count)
            useToothCount = useCount
            connectionType = verbindenIndex
            showSurface = showSurf

            Dim nodelist As XmlNodeList
            nodelist = objINIXML.GetElementsByTagName("mainParameters")
            ' If mainParameters is missing, the globals still change and the file is saved without
            ' the new values.
            If Not nodelist(0) Is Nothing Then
                If nodelist(0).Attributes.GetNamedItem("accuracy") Is Nothing Then
                    nodelist(0).Attributes.Append(objINIXML.CreateAttribute("accuracy"))
                End If
                nodelist(0).Attributes.GetNamedItem("accuracy").InnerText = acc

                If nodelist(0).Attributes.GetNamedItem("useToothCount") Is Nothing Then
                    nodelist(0).Attributes.Append(objINIXML.CreateAttribute("useToothCount"))
                End If
                nodelist(0).Attributes.GetNamedItem("useToothCount").InnerText = useToothCount

                If nodelist(0).Attributes.GetNamedItem("toothCount") Is Nothing Then
                    nodelist(0).Attributes.Append(objINIXML.CreateAttribute("toothCount"))
                End If
                nodelist(0).Attributes.GetNamedItem("toothCount").InnerText = toothCount

                If nodelist(0).Attributes.GetNamedItem("connectionType") Is Nothing Then
                    nodelist(0).Attributes.Append(objINIXML.CreateAttribute("connectionType"))
                End If
                nodelist(0).Attributes.GetNamedItem("connectionType").InnerText = connectionType

                If nodelist(0).Attributes.GetNamedItem("showSurface") Is Nothing Then
                    nodelist(0).Attributes.Append(objINIXML.CreateAttribute("showSurface"))
                End If
                nodelist(0).Attributes.GetNamedItem("showSurface").InnerText = showSurface

            End If

            objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\eAssistant\eAssistantXML.xml")

            returnbool = True

        Catch ex As Exception
            returnbool = False
        End Try

        Return returnbool
    End Function

    ''' <summary>
    ''' Writes the flag only when it differs from the current value; an unchanged value returns True
    ''' without touching the file. The Boolean is stored as 'True' or 'False', which IniXML reads
    ''' back with GetAttrValueBool. A missing manufactoringdata element still updates the global and
    ''' saves the file unchanged.
    ''' </summary>
    Public Function SetManufactoringdataOptions(ByRef showDialog As Boolean) As Boolean
        Dim returnbool As Boolean

        If Not showManufactoringdataDialog = showDialog Then

            Try
                returnbool = False

                showManufactoringdataDialog = showDialog

                Dim nodelist As XmlNodeList
                nodelist = objINIXML.GetElementsByTagName("manufactoringdata")
                If Not nodelist(0) Is Nothing Then
                    CType(nodelist(0), XmlElement).SetAttribute("showDialog", showManufactoringdataDialog)
                End If

                objINIXML.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\eAssistant\eAssistantXML.xml")

                returnbool = True

            Catch ex As Exception
                returnbool = False
            End Try
        Else
            returnbool = True
        End If

        Return returnbool
    End Function

    ''' <summary>
    ''' Returns the filename of the first template marked standard for the given calculation type.
    ''' It returns an empty string if no entry matches or the type is not listed. The type selects a
    ''' tag name in the settings document. BEVELGEARS switches to the spiral tag when
    ''' bevelgear.modulName is 'SpiralBevelGearApplet', and GEARRACK and GEARRACKPINION share one
    ''' tag.
    ''' </summary>
    Public Function GetStandardTemplateFile(ByRef type As Integer) As String

        Dim primaryNodes As XmlNodeList
        Select Case type
            Case BEVELGEARS
                If bevelgear.modulName = "SpiralBevelGearApplet" Then
                    primaryNodes = objINIXML.GetElementsByTagName("spiralbevelgear")
                Else
                    primaryNodes = objINIXML.GetElementsByTagName("bevelgear")
                End If
            Case GEARRACK, GEARRACKPINION
                primaryNodes = objINIXML.GetElementsByTagName("gearrack")
            Case GEARS
                primaryNodes = objINIXML.GetElementsByTagName("gear")
            Case GEARTRAIN
                primaryNodes = objINIXML.GetElementsByTagName("geartrain")
            Case HIRTHCONNECTION
                primaryNodes = objINIXML.GetElementsByTagName("hirth")
            Case PLANETARYGEARTRAIN
                primaryNodes = objINIXML.GetElementsByTagName("planetarygeartrain")
            Case SINGLEGEAR
                primaryNodes = objINIXML.GetElementsByTagName("singlegear")
            Case ZAHNWELLEN
                primaryNodes = objINIXML.GetElementsByTagName("involutesplines")
            Case Else
                primaryNodes = Nothing
        End Select

        Dim secodaryNodes As XmlNodeList

        If Not primaryNodes Is Nothing Then
            For i = 0 To primaryNodes.Count - 1
                ' Only elements directly under manufactoringdata count, so the same tag used
                ' elsewhere in the file is ignored. Their child nodes are the template entries.
                If primaryNodes(i).ParentNode.Name.Equals("manufactoringdata") Then
                    secodaryNodes = primaryNodes(i).ChildNodes
                    If Not secodaryNodes Is Nothing Then
                        For j = 0 To secodaryNodes.Count - 1
                            Select Case type
                                Case BEVELGEARS ' subtype bevelgear
                                    ' A missing bevelgearID reads as 0 through GetAttrValuedbl, so
                                    ' such an entry counts as ID 0 when bevelgear.isRitzel is set.
                                    ' When isRitzel is not set, ID 1 is required. And evaluates
                                    ' both sides.
                                    If bevelgear.isRitzel And GetAttrValuedbl(secodaryNodes(j), "bevelgearID") = 0 Then
                                        If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                            Return GetAttrValue(secodaryNodes(j), "filename")
                                        End If
                                    ElseIf Not bevelgear.isRitzel And GetAttrValuedbl(secodaryNodes(j), "bevelgearID") = 1 Then
                                        If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                            Return GetAttrValue(secodaryNodes(j), "filename")
                                        End If
                                    End If
                                Case GEARRACK ' subtype gearrack
                                    ' The rack case takes entries whose pinion flag is False or
                                    ' missing; the pinion case takes those with pinion True.
                                    If Not GetAttrValueBool(secodaryNodes(j), "pinion") Then
                                        If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                            Return GetAttrValue(secodaryNodes(j), "filename")
                                        End If
                                    End If
                                Case GEARRACKPINION ' subtype gearrack
                                    If GetAttrValueBool(secodaryNodes(j), "pinion") Then
                                        If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                            Return GetAttrValue(secodaryNodes(j), "filename")
                                        End If
                                    End If
                                Case PLANETARYGEARTRAIN
                                    ' An entry with a gearID must match gear.gearID numerically;
                                    ' an entry without one applies to every gear.
                                    If Not secodaryNodes(j).Attributes.GetNamedItem("gearID") Is Nothing Then
                                        If GetAttrValuedbl(secodaryNodes(j), "gearID") = gear.gearID Then
                                            If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                                Return GetAttrValue(secodaryNodes(j), "filename")
                                            End If
                                        End If
                                    Else
                                        If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                            Return GetAttrValue(secodaryNodes(j), "filename")
                                        End If
                                    End If
                                ' Types without a subtype rule accept any entry marked standard.
                                Case Else
                                    If GetAttrValueBool(secodaryNodes(j), "standard") Then
                                        Return GetAttrValue(secodaryNodes(j), "filename")
                                    End If
                            End Select
                        Next
                    End If
                End If
            Next
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Lists every template entry for the type, using the same tag choice and subtype rules as
    ''' GetStandardTemplateFile but ignoring the standard flag. Each match becomes a
    ''' ManufacturingDataComboBoxItem built from its filename and langKey, with an empty string for
    ''' a missing attribute. Entries keep document order. An unlisted type or no matching element
    ''' gives an empty list, never Nothing.
    ''' </summary>
    Public Function GetTemplateFiles(ByRef type As Integer) As ArrayList
        Dim primaryNodes As XmlNodeList
        Dim secodaryNodes As XmlNodeList
        Dim returnVal As New ArrayList
        Dim filter As Boolean

        Select Case type
            Case BEVELGEARS
                If bevelgear.modulName = "SpiralBevelGearApplet" Then
                    primaryNodes = objINIXML.GetElementsByTagName("spiralbevelgear")
                Else
                    primaryNodes = objINIXML.GetElementsByTagName("bevelgear")
                End If
            Case GEARRACK, GEARRACKPINION
                primaryNodes = objINIXML.GetElementsByTagName("gearrack")
            Case GEARS
                primaryNodes = objINIXML.GetElementsByTagName("gear")
            Case GEARTRAIN
                primaryNodes = objINIXML.GetElementsByTagName("geartrain")
            Case HIRTHCONNECTION
                primaryNodes = objINIXML.GetElementsByTagName("hirth")
            Case PLANETARYGEARTRAIN
                primaryNodes = objINIXML.GetElementsByTagName("planetarygeartrain")
            Case SINGLEGEAR
                primaryNodes = objINIXML.GetElementsByTagName("singlegear")
            Case ZAHNWELLEN
                primaryNodes = objINIXML.GetElementsByTagName("involutesplines")
            Case Else
                primaryNodes = Nothing
        End Select

        If Not primaryNodes Is Nothing Then
            For i = 0 To primaryNodes.Count - 1
                If primaryNodes(i).ParentNode.Name.Equals("manufactoringdata") Then
                    secodaryNodes = primaryNodes(i).ChildNodes
                    If Not secodaryNodes Is Nothing Then
                        For j = 0 To secodaryNodes.Count - 1
                            ' filter is reset for each entry, so a match on one entry does not
                            ' carry over to the next.
                            filter = False
                            Select Case type
                                Case BEVELGEARS ' subtype bevelgear
                                    If bevelgear.isRitzel And GetAttrValuedbl(secodaryNodes(j), "bevelgearID") = 0 Then
                                        filter = True
                                    ElseIf Not bevelgear.isRitzel And GetAttrValuedbl(secodaryNodes(j), "bevelgearID") = 1 Then
                                        filter = True
                                    End If
                                Case GEARRACK ' subtype rack
                                    If Not GetAttrValueBool(secodaryNodes(j), "pinion") Then
                                        filter = True
                                    End If
                                Case GEARRACKPINION ' subtype pinion
                                    If GetAttrValueBool(secodaryNodes(j), "pinion") Then
                                        filter = True
                                    End If
                                Case PLANETARYGEARTRAIN
                                    If Not secodaryNodes(j).Attributes.GetNamedItem("gearID") Is Nothing Then
                                        If GetAttrValuedbl(secodaryNodes(j), "gearID") = gear.gearID Then
                                            filter = True
                                        End If
                                    Else
                                        filter = True
                                    End If
                                Case Else
                                    filter = True
                            End Select
                            If filter Then
                                returnVal.Add(New ManufacturingDataComboBoxItem(GetAttrValue(secodaryNodes(j), "filename"), GetAttrValue(secodaryNodes(j), "langKey")))
                            End If
                        Next
                    End If
                End If
            Next
        End If

        Return returnVal

    End Function

#End Region

End Module
