' Builds a manufacturing-data table on the active sheet of an Inventor drawing from an XML
' template and can place an image symbol beside it. MakeTable picks a template file, either by the
' given name or by a gear type code, and copies it from the application folder into a per-user
' folder on first use. It then reads the template's FONTTYPE, TABLETYPE and DATA sections into
' node lists. Version 1 templates fill cells from colN attributes, while later versions resolve
' lang, text or xpath entries through a navigator that InitXPathNavigator prepares and the method
' clears once filling is done. Last, it styles the table, deletes hidden columns, places the
' symbol and releases the COM references it obtained.
Imports Inventor
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic

Partial Module INV

    ''' <summary>
    ''' pnt is the table's insertion point on the sheet, and any symbol is placed to its right at
    ''' the same Y. typ chooses the default template and is passed on to GetTableData,
    ''' ReplaceControlCharacter and InitXPathNavigator. A Nothing or empty templateFileName selects
    ''' the type-based default. Any exception in the body is shown in a message box, and the COM
    ''' release steps at the end still run.
    ''' </summary>
    Private Sub MakeTable(ByRef oDoc As DrawingDocument, ByRef pnt As Point2d, ByRef typ As Integer, ByRef templateFileName As String)

        Dim oSheet As Sheet = Nothing
        Dim oGeometry As TransientGeometry = Nothing
        Dim oLine As SketchLine = Nothing
        Dim oColor As Inventor.Color = Nothing
        ' Taken from the TABLE element's userstyle attribute. When True, the border colour and the
        ' line weights are applied to the table as an override format.
        Dim border As Boolean
        ' Outer border weight read from borderwidth. It is divided by 10 when applied, so "5"
        ' gives 0.5.
        Dim width As Double
        Dim cTable As CustomTable = Nothing
        ' Controls whether the table title row is shown. It is separate from heading, which
        ' concerns the column header row.
        Dim headings As Boolean
        ' From the FONTTYPE userstyle attribute. When False, all text-style assignment is skipped
        ' and the table keeps its default styles.
        Dim useFontStyles As Boolean
        Dim oImage As SketchImage = Nothing
        Dim oEditSketch As DrawingSketch = Nothing
        Dim SketchedSymbolDefinitions As SketchedSymbolDefinitions = Nothing
        Dim SketchedSymbolDefinition As SketchedSymbolDefinition = Nothing
        Dim doc As XmlDocument
        Dim tableContentNodeList As XmlNodeList
        Dim dataNodes As XmlNodeList
        Dim tableContentColumnNodes As List(Of XmlNode) = Nothing
        Dim tableContentRowNodes As List(Of XmlNode) = Nothing
        Dim tableContentCellNodes As List(Of XmlNode) = Nothing
        Dim fontNodes As List(Of XmlNode) = Nothing
        Dim tableContentNodeInsert As List(Of XmlNode) = Nothing
        Dim tableContentNode As XmlNode = Nothing
        Dim tableContentNodeColumn As XmlNode = Nothing
        Dim formatAttribute As XmlNode = Nothing
        Dim dataNode As XmlNode = Nothing
        Dim templatePath As String
        Dim caption As String = ""
        Dim img As String = ""
        Dim version As Double
        ' columnCount includes hidden template columns, so the arrays cover every column. rowCount
        ' is the number of visible INSERT entries.
        Dim columnCount, rowCount As Integer
        Dim col As Short
        Dim row As Short
        Dim cel As Short
        Dim value As String
        Dim isVisibleInsert As Boolean
        Dim insertRow, cellNo As Integer
        ' Visible INSERT nodes in document order. Table row r is always filled from Inserts(r).
        Dim Inserts As New List(Of XmlNode)
        Dim nullIndices As New List(Of Integer)
        Dim headlinetype As String = ""
        Dim format As String = ""
        ' True once any visible column has a non-empty header attribute. It decides whether
        ' headers are filled, styled and justified.
        Dim heading As Boolean
        Dim templateFile As String
        ' ids of columns whose visible attribute is false. These columns are created with the
        ' table and deleted afterwards.
        Dim nullIDS As New List(Of String)
        Dim optionalAttribute As XmlAttribute = Nothing
        Dim tmp As String = ""
        Dim fontList As String
        ' fontIDContent stays 0 when the template gives no content font. That 0 triggers the
        ' lookup through ROW and CELL further down.
        Dim fontID, fontIDContent As Integer
        Dim linewidth As Double
        ' vals is a flat row-major array, so the cell at row r and column c sits at index r *
        ' columnCount + c.
        Dim heads(), vals() As String
        Dim widths(), heights() As Double
        ' Sum of the visible column widths only. It is used to place the symbol just right of the
        ' table.
        Dim widthOfTable As Double
        Dim oTableFormat As TableFormat = Nothing
        Dim DrawingStylesManager As DrawingStylesManager = Nothing
        Dim TextStyles As TextStylesEnumerator = Nothing
        ' Slot 0 holds the title style and slot 1 the column-header style. The data style reuses
        ' either one when its name matches the content font id.
        Dim A_TextStyles(1) As TextStyle
        Dim xPath As String = ""
        ' A value of 0 leaves the inserted image at its own size. The image is resized only when
        ' both values are non-zero.
        Dim imgWidth As Double = 0.0
        Dim imgHeight As Double = 0.0

        Try
            ' Abschnitt-Ansicht oder Hauptansicht?
            oSheet = oDoc.ActiveSheet

            ' Vorlage auswählen:
            Dim templateDirectory As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\eAssistant\"

            ' An explicit template name takes precedence over the type code. It is given without
            ' extension because ".xml" is always appended below.
            If ((templateFileName) IsNot Nothing AndAlso templateFileName.Length > 0) Then
                templateFile = templateFileName
            Else


                If typ = GEARS Then
                    templateFile = "Manufacturingdata"
                ElseIf typ = ZAHNWELLEN Then
                    templateFile = "ManufacturingdataZW"
                ElseIf typ = SINGLEGEAR Then
                    templateFile = "ManufacturingdataEinzelrad"
                ElseIf typ = GEARRACK Then
                    templateFile = "ManufacturingdataZahnstange"
                ElseIf typ = GEARRACKPINION Then
                    templateFile = "ManufacturingdataZahnstangeRitzel"
                ElseIf typ = GEARTRAIN Then
                    templateFile = "ManufacturingdataGearTrain"
                ElseIf typ = PLANETARYGEARTRAIN Then
                    ' Planetary gear trains share the same template as plain gear pairs.
                    templateFile = "Manufacturingdata"
                ElseIf typ = HIRTHCONNECTION Then
                    templateFile = "ManufacturingdataHirth"
                Else
                    ' Any type code not matched above is treated as a bevel gear. The module name
                    ' picks the spiral or straight template, and the pinion flag appends 0 or 1.
                    ' For example, a spiral bevel pinion gives "ManufacturingdataSpiralBG0.xml".
                    If bevelgear.modulName = "SpiralBevelGearApplet" Then
                        templateFile = "ManufacturingdataSpiralBG"
                    Else
                        templateFile = "ManufacturingdataBG"
                    End If


                    If bevelgear.isRitzel Then
                        templateFile += "0"
                    Else
                        templateFile += "1"
                    End If
                End If
            End If
            ' The extension is added on every path, both for a given name and for a type default.
            templateFile = templateFile + ".xml"
            templatePath = templateDirectory & templateFile

            ' Anwenderordner suchen, ggf. Vorlage dorthin kopieren
            If System.IO.Directory.Exists(templateDirectory) = False Then
                ' The per-user template folder is created on demand so the copy below has a
                ' destination.
                System.IO.Directory.CreateDirectory(templateDirectory)
            End If
            If System.IO.File.Exists(templatePath) = False Then
                ' The copy runs only when no user copy exists, so an existing user copy is never
                ' overwritten and is the one that gets loaded. If the application folder lacks the
                ' file, File.Copy throws and the Catch shows the error.
                System.IO.File.Copy(My.Application.Info.DirectoryPath + "\" + templateFile, templatePath)
            End If

            'Test für Dir-Befehl: Kein Verzeichnis bei Ordnername übergeben!
            If Dir(templatePath, FileAttribute.Normal) <> "" Then

                ' XML-Datei mit den Tabellendaten laden
                doc = New XmlDocument
                ' The whole template is loaded once, and every section below is read from this
                ' DOM.
                doc.Load(templatePath)

                ' Only the first DATA element is consulted for the version.
                tableContentNodeList = doc.GetElementsByTagName("DATA") 'Hole alle Knoten mit Namen data.
                If Not tableContentNodeList Is Nothing Then
                    If Not tableContentNodeList(0).Attributes.GetNamedItem("version") Is Nothing Then
                        ' Val reads leading numeric characters, so "2" gives 2. A missing
                        ' attribute means version 1, the colN scheme.
                        version = Val(tableContentNodeList(0).Attributes.GetNamedItem("version").Value)
                    Else
                        version = 1
                    End If
                End If

                If version > 1 Then
                    ' Only templates newer than version 1 use xpath entries, so only they need the
                    ' navigator prepared for this type.
                    InitXPathNavigator(typ)
                End If

                'Abschnitt Schrift holen
                tableContentNodeList = doc.GetElementsByTagName("FONTTYPE")
                If Not tableContentNodeList Is Nothing Then
                    ' CBool converts the attribute string, so "True", "False" or a numeric string
                    ' are accepted; anything else throws.
                    useFontStyles = CBool(tableContentNodeList(0).Attributes.GetNamedItem("userstyle").Value)

                    tableContentNodeList = tableContentNodeList(0).ChildNodes

                    ' FONT children are collected in order and passed to GetTextStyle, which
                    ' resolves font ids against them.
                    fontNodes = New List(Of XmlNode)

                    For Each tableContentNode In tableContentNodeList
                        If tableContentNode.Name = "FONT" Then
                            fontNodes.Add(tableContentNode)
                        End If
                    Next

                End If

                ' Abschnitt Tabelle holen:
                tableContentNodeList = doc.GetElementsByTagName("TABLETYPE")
                If Not tableContentNodeList Is Nothing Then
                    ' Only the children of the first TABLETYPE element are processed.
                    tableContentNodeList = tableContentNodeList(0).ChildNodes

                    If Not tableContentNodeList Is Nothing Then
                        ' One pass dispatches on element name, so TABLE, COLUMNTYPE, ROWTYPE and
                        ' CELLTYPE can appear in any order.
                        For Each tableContentNode In tableContentNodeList
                            Select Case tableContentNode.Name
                                Case "TABLE"
                                    ' Version 1 keeps the caption, fonts and title visibility as
                                    ' attributes on the TABLE element itself.
                                    If version <= 1 Then
                                        caption = Allgemeines.lang.GetText(tableContentNode.Attributes.GetNamedItem("headline").Value)
                                        If typ = BEVELGEARS Then
                                            ' For bevel gears the caption gets the tooth-trace
                                            ' name appended, e.g. "headline: name".
                                            caption = caption + ": " + GetTableData("bevelgear_toothTraceName", typ)
                                        End If
                                        fontID = Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("font").Value)
                                        optionalAttribute = tableContentNode.Attributes.GetNamedItem("fontcontent")
                                        If optionalAttribute Is Nothing Then
                                            fontIDContent = 0
                                        Else
                                            fontIDContent = Convert.ToInt32(optionalAttribute.Value)
                                        End If
                                        ' showheadline is read from the first child of TABLETYPE.
                                        ' Without it the title is shown.
                                        optionalAttribute = tableContentNodeList(0).Attributes.GetNamedItem("showheadline")
                                        If Not optionalAttribute Is Nothing Then
                                            headings = CBool(optionalAttribute.Value)
                                        Else
                                            headings = True
                                        End If

                                    Else
                                        ' Later versions describe the title in a HEADLINE child
                                        ' and the symbol in an IMAGE child.
                                        dataNodes = tableContentNode.ChildNodes
                                        If Not dataNodes Is Nothing Then
                                            For col = 0 To dataNodes.Count - 1
                                                dataNode = dataNodes.Item(col)
                                                If dataNode.Name = "HEADLINE" Then
                                                    ' The caption is resolved only when the headline is
                                                    ' visible. Otherwise caption keeps its previous
                                                    ' value, normally "".
                                                    headings = CBool(dataNode.Attributes.GetNamedItem("visible").Value)
                                                    If headings Then
                                                        headlinetype = dataNode.Attributes.GetNamedItem("type").Value
                                                        caption = dataNode.Attributes.GetNamedItem("value").Value
                                                        Select Case headlinetype
                                                            Case "lang"
                                                                caption = Allgemeines.lang.GetText(dataNode.Attributes.GetNamedItem("value").Value)
                                                            Case "text"
                                                                caption = dataNode.Attributes.GetNamedItem("value").Value
                                                            Case "xpath"
                                                                ' Control characters in the path are replaced for
                                                                ' this type before the navigator evaluates it.
                                                                xPath = ReplaceControlCharacter(dataNode.Attributes.GetNamedItem("value").Value, typ)

                                                                caption = GetValueFromXpath(Allgemeines.xPathNavigator, xPath)
                                                            Case Else
                                                                caption = dataNode.Attributes.GetNamedItem("value").Value
                                                        End Select

                                                    End If

                                                    ' The title font id comes from HEADLINE, but
                                                    ' fontcontent is read from the TABLE element itself.
                                                    fontID = Convert.ToInt32(dataNode.Attributes.GetNamedItem("font").Value)
                                                    optionalAttribute = tableContentNode.Attributes.GetNamedItem("fontcontent")
                                                    If optionalAttribute Is Nothing Then
                                                        fontIDContent = 0
                                                    Else
                                                        fontIDContent = Convert.ToInt32(optionalAttribute.Value)
                                                    End If
                                                ElseIf (dataNode.Name = "IMAGE") Then
                                                    img = dataNode.Attributes.GetNamedItem("filename").Value

                                                    optionalAttribute = dataNode.Attributes.GetNamedItem("width")

                                                    If Not optionalAttribute Is Nothing Then
                                                        ' Image sizes are divided by 10, like all lengths in
                                                        ' the template, so width "300" gives 30.
                                                        imgWidth = Val(optionalAttribute.Value) / 10
                                                    End If

                                                    optionalAttribute = dataNode.Attributes.GetNamedItem("height")

                                                    If Not optionalAttribute Is Nothing Then
                                                        imgHeight = Val(optionalAttribute.Value) / 10
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If

                                    'frame für alle
                                    If img = "" And Not tableContentNode.Attributes.GetNamedItem("image") Is Nothing Then
                                        ' The older image attribute on TABLE is used only when no
                                        ' IMAGE child supplied a filename.
                                        img = tableContentNode.Attributes.GetNamedItem("image").Value
                                    End If

                                    ' The border colour is built from integer red, green and blue
                                    ' attributes with opacity 1. A missing attribute throws and
                                    ' ends the method through the Catch.
                                    oColor = InvApp.TransientObjects.CreateColor(Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("borderred").Value), _
                                        Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("bordergreen").Value), _
                                        Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("borderblue").Value), 1)
                                    width = Val(tableContentNode.Attributes.GetNamedItem("borderwidth").Value)
                                    border = CBool(tableContentNode.Attributes.GetNamedItem("userstyle").Value)

                                    ' gridwidth is again read from the first child of TABLETYPE,
                                    ' with 1 as the default for inner lines.
                                    optionalAttribute = tableContentNodeList(0).Attributes.GetNamedItem("gridwidth")

                                    If Not optionalAttribute Is Nothing Then
                                        linewidth = Val(optionalAttribute.Value)
                                    Else
                                        linewidth = 1
                                    End If
                                Case "COLUMNTYPE"
                                    ' The COLUMNTYPE node is kept so its optional font attribute
                                    ' can choose the header font later.
                                    tableContentNodeColumn = tableContentNode
                                    dataNodes = tableContentNode.ChildNodes
                                    tableContentColumnNodes = New List(Of XmlNode)

                                    For Each dataNode In dataNodes
                                        If dataNode.Name = "COLUMN" Then
                                            tableContentColumnNodes.Add(dataNode)
                                        End If
                                    Next
                                Case "ROWTYPE"
                                    dataNodes = tableContentNode.ChildNodes
                                    tableContentRowNodes = New List(Of XmlNode)

                                    For Each dataNode In dataNodes
                                        If dataNode.Name = "ROW" Then
                                            tableContentRowNodes.Add(dataNode)
                                        End If
                                    Next
                                Case "CELLTYPE"
                                    dataNodes = tableContentNode.ChildNodes
                                    tableContentCellNodes = New List(Of XmlNode)

                                    For Each dataNode In dataNodes
                                        If dataNode.Name = "CELL" Then tableContentCellNodes.Add(dataNode)
                                    Next
                            End Select
                        Next
                    End If
                End If

                'Anzahl der Spalten ermitteln
                If tableContentColumnNodes IsNot Nothing Then

                    rowCount = 0
                    heading = False

                    ' Every collected COLUMN is counted, visible or not, so heads, widths and the
                    ' table itself get one column per template column.
                    For Each tableContentNode In tableContentColumnNodes
                        If tableContentNode.Name = "COLUMN" Then
                            isVisibleInsert = CBool(tableContentNode.Attributes.GetNamedItem("visible").Value)

                            If isVisibleInsert Then
                                tmp = tableContentNode.Attributes.GetNamedItem("header").Value
                                If tmp <> "" And Not heading Then heading = True
                                ' Only visible columns add to the table width used for placing the
                                ' symbol. For example, widths 200 and 300 give 50.
                                widthOfTable = widthOfTable + (Val(tableContentNode.Attributes.GetNamedItem("width").Value) / 10)
                            Else
                                nullIDS.Add(tableContentNode.Attributes.GetNamedItem("id").Value)
                            End If
                        End If
                        columnCount = columnCount + 1
                    Next
                End If

                ' Version 1 cell values come from col1..col4 style attributes, so at most four
                ' columns are used there.
                If columnCount > 4 And version <= 1 Then columnCount = 4

                'Anzahl der Zeilen:
                dataNodes = doc.GetElementsByTagName("DATA")
                If Not dataNodes Is Nothing Then
                    dataNodes = dataNodes(0).ChildNodes
                    tableContentNodeInsert = New List(Of XmlNode)

                    ' Only INSERT entries marked visible become table rows, in document order.
                    For Each tableContentNode In dataNodes
                        If tableContentNode.Name = "INSERT" Then

                            isVisibleInsert = CBool(tableContentNode.Attributes.GetNamedItem("visible").Value)
                            If isVisibleInsert Then
                                tableContentNodeInsert.Add(tableContentNode)
                            End If
                        End If
                    Next

                    ' The row lookup here does not change Inserts, which receives each visible
                    ' INSERT in turn.
                    For Each tableContentNode In tableContentNodeInsert
                        rowCount = rowCount + 1
                        insertRow = Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("row").Value)

                        For Each dataNode In tableContentRowNodes
                            If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = insertRow Then
                                Exit For
                            End If
                        Next
                        Inserts.Add(tableContentNode)
                    Next
                End If

                ' Headers are filled only when some visible column has one. Otherwise every entry
                ' stays empty.
                ReDim heads(columnCount - 1)
                For col = 0 To columnCount - 1
                    If heading = True Then
                        tableContentNode = tableContentColumnNodes(col)
                        tmp = Allgemeines.lang.GetText(tableContentNode.Attributes.GetNamedItem("header").Value)
                        ' An empty translated header becomes a single space, so the header cell
                        ' holds a string rather than being empty.
                        If tmp = "" Then tmp = " "
                        heads(col) = tmp
                    Else
                        heads(col) = ""
                    End If
                Next
                ' For example, 5 rows and 3 columns give indices 0 to 14, and row 2 column 1 lands
                ' at 2 * 3 + 1 = 7.
                ReDim vals(rowCount * columnCount - 1)
                For row = 0 To rowCount - 1
                    tableContentNode = Inserts(row)

                    For col = 0 To columnCount - 1

                        If version <= 1 Then
                            dataNode = tableContentColumnNodes(col)
                            ' The column's id plus one names the INSERT attribute to read. Id 2
                            ' reads "col3", whose value is a key for GetTableData, while col1 is
                            ' translated and col2 is taken literally.
                            cel = Convert.ToInt16(dataNode.Attributes.GetNamedItem("id").Value)
                            cel = cel + 1
                            tmp = "col" + CStr(cel)
                            value = tableContentNode.Attributes.GetNamedItem(tmp).Value
                            Select Case tmp
                                Case "col1"
                                    vals(row * columnCount + col) = Allgemeines.lang.GetText(value)
                                Case "col2"
                                    vals(row * columnCount + col) = value
                                Case Else
                                    vals(row * columnCount + col) = GetTableData(value, typ)
                            End Select

                        Else
                            ' In later versions the col-th child of the INSERT supplies the cell
                            ' for column col. An INSERT with fewer children leaves the remaining
                            ' cells as "".
                            dataNode = tableContentNode.ChildNodes.Item(col)

                            If Not dataNode Is Nothing Then

                                headlinetype = dataNode.Attributes.GetNamedItem("type").Value

                                formatAttribute = dataNode.Attributes.GetNamedItem("format")
                                If formatAttribute Is Nothing Then
                                    format = ""
                                Else
                                    format = formatAttribute.Value
                                End If

                                Select Case headlinetype
                                    Case "lang"

                                        value = Allgemeines.lang.GetText(dataNode.Attributes.GetNamedItem("value").Value)

                                    Case "text"

                                        value = dataNode.Attributes.GetNamedItem("value").Value

                                    Case "xpath"
                                        xPath = ReplaceControlCharacter(dataNode.Attributes.GetNamedItem("value").Value, typ)
                                        value = GetValueFromXpath(Allgemeines.xPathNavigator, xPath)
                                        ' A format is applied only when the xpath succeeded, a
                                        ' format is given and the result is numeric. Testdezimal
                                        ' normalises the decimal text before Val and ToString, so
                                        ' format "0.00" turns 3.14159 into "3.14".
                                        If Not value.Equals("xPathError") And Not format.Equals("") Then
                                            If IsNumeric(value) And Not format.Equals("") Then
                                                value = Val(Allgemeines.Testdezimal(value)).ToString(format)
                                            End If
                                        End If
                                    Case Else
                                        value = dataNode.Attributes.GetNamedItem("value").Value
                                End Select
                            Else
                                value = ""
                            End If

                            vals(row * columnCount + col) = value

                        End If

                    Next
                Next
                ' The navigator is dropped once every cell is filled, because nothing below
                ' evaluates xpaths.
                Allgemeines.xPathNavigator = Nothing

                ReDim widths(columnCount - 1)
                For col = 0 To columnCount - 1
                    ' Column widths come from the template and are divided by 10. They cover
                    ' hidden columns too, because those are still created at this point.
                    widths(col) = Val(tableContentColumnNodes(col).Attributes.GetNamedItem("width").Value) / 10
                Next

                ReDim heights(rowCount - 1)
                For row = 0 To rowCount - 1
                    tableContentNode = Inserts(row)
                    ' Each row's height comes from the ROW whose id equals the INSERT's row
                    ' attribute, divided by 10.
                    insertRow = Convert.ToInt32(tableContentNode.Attributes.GetNamedItem("row").Value)

                    For Each dataNode In tableContentRowNodes
                        If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = insertRow Then
                            Exit For
                        End If
                    Next

                    heights(row) = Val(dataNode.Attributes.GetNamedItem("height").Value) / 10
                Next

                ' The table is created with all template columns. The first column's left edge and
                ' the title are positioned relative to pnt.
                cTable = oSheet.CustomTables.Add(caption, pnt, columnCount, rowCount, heads, vals, widths, heights)
                cTable.ShowTitle = headings


                ' The format object is always created but only assigned to the table when border
                ' is True.
                oTableFormat = oSheet.CustomTables.CreateTableFormat
                DrawingStylesManager = InvApp.ActiveDocument.StylesManager
                TextStyles = DrawingStylesManager.TextStyles

                If border Then
                    oTableFormat.InsideLineColor = oColor
                    ' Both line weights use the same divide-by-10 scaling as the lengths, so a
                    ' grid width of 1 gives 0.1.
                    oTableFormat.InsideLineWeight = linewidth / 10
                    oTableFormat.OutsideLineColor = oColor
                    oTableFormat.OutsideLineWeight = width / 10
                    cTable.OverrideFormat = oTableFormat
                End If

                'TextStyle
                If useFontStyles Then
                    If headings Then
                        ' The title style is resolved only when the title is shown. Otherwise slot
                        ' 0 stays Nothing and takes no part in the reuse checks below.
                        A_TextStyles(0) = GetTextStyle(cTable, TextStyles, fontID, fontNodes)
                        cTable.TitleTextStyle = A_TextStyles(0)
                    End If

                    If heading Then
                        ' A font attribute on COLUMNTYPE chooses the header font directly. Without
                        ' it, the font is found through the first column's row, then that ROW's
                        ' cell, then that CELL's font list.
                        optionalAttribute = tableContentNodeColumn.Attributes.GetNamedItem("font")
                        If optionalAttribute Is Nothing Then
                            insertRow = Convert.ToInt32(tableContentColumnNodes(0).Attributes.GetNamedItem("row").Value)

                            For Each dataNode In tableContentRowNodes
                                If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = insertRow Then
                                    Exit For
                                End If
                            Next
                            cellNo = Convert.ToInt32(dataNode.Attributes.GetNamedItem("cell").Value)

                            For Each dataNode In tableContentCellNodes
                                If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = cellNo Then
                                    Exit For
                                End If
                            Next
                            fontList = dataNode.Attributes.GetNamedItem("font").Value
                            ' row is used here as a character index. The header font is the number
                            ' before the first ";", so "3;5" gives 3, and a list without ";"
                            ' leaves fontID unchanged.
                            For row = 0 To fontList.Length - 1
                                If fontList(row) = ";" Then
                                    fontID = Convert.ToInt32(fontList.Substring(0, row))
                                    Exit For
                                End If
                            Next
                        Else
                            fontID = Convert.ToInt32(optionalAttribute.Value)
                        End If

                        ' A style whose name is GALBEDOR_FontID plus the same id is reused rather
                        ' than calling GetTextStyle again for an equal font.
                        If (A_TextStyles(0) IsNot Nothing) Then

                            If (A_TextStyles(0).Name.Equals("GALBEDOR_FontID" + fontID.ToString)) Then
                                cTable.ColumnHeaderTextStyle = A_TextStyles(0)
                            Else
                                A_TextStyles(1) = GetTextStyle(cTable, TextStyles, fontID, fontNodes)
                                cTable.ColumnHeaderTextStyle = A_TextStyles(1)
                            End If
                        Else
                            A_TextStyles(1) = GetTextStyle(cTable, TextStyles, fontID, fontNodes)
                            cTable.ColumnHeaderTextStyle = A_TextStyles(1)
                        End If
                    End If

                    ' With no content font in the template, the first visible INSERT's row leads
                    ' through ROW and CELL to the first id in that cell's font list, parsed the
                    ' same way as for the header.
                    If fontIDContent = 0 Then

                        insertRow = Convert.ToInt32(Inserts(0).Attributes.GetNamedItem("row").Value)

                        For Each dataNode In tableContentRowNodes
                            If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = insertRow Then
                                Exit For
                            End If
                        Next
                        cellNo = Convert.ToInt32(dataNode.Attributes.GetNamedItem("cell").Value)

                        For Each dataNode In tableContentCellNodes
                            If Convert.ToInt32(dataNode.Attributes.GetNamedItem("id").Value) = cellNo Then
                                Exit For
                            End If
                        Next
                        fontList = dataNode.Attributes.GetNamedItem("font").Value
                        For row = 0 To fontList.Length - 1
                            If fontList(row) = ";" Then
                                fontIDContent = Convert.ToInt32(fontList.Substring(0, row))
                                Exit For
                            End If
                        Next
                    End If

                    'Two have to be checked, Do not so know why an Icon was placed in the Styles
                    If (A_TextStyles(0) IsNot Nothing) Then
                        ' The style name encodes its font id, so a style already made for the
                        ' title or header with the same id is reused instead of calling
                        ' GetTextStyle again.
                        If (A_TextStyles(0).Name.Equals("GALBEDOR_FontID" + fontIDContent.ToString)) Then
                            cTable.DataTextStyle = A_TextStyles(0)
                        Else
                            If (A_TextStyles(1) IsNot Nothing) Then
                                If (A_TextStyles(1).Name.Equals("GALBEDOR_FontID" + fontIDContent.ToString)) Then
                                    cTable.DataTextStyle = A_TextStyles(1)
                                Else
                                    cTable.DataTextStyle = GetTextStyle(cTable, TextStyles, fontIDContent, fontNodes)
                                End If
                            Else
                                cTable.DataTextStyle = GetTextStyle(cTable, TextStyles, fontIDContent, fontNodes)
                            End If
                        End If
                    Else
                        If (A_TextStyles(1) IsNot Nothing) Then
                            If (A_TextStyles(1).Name.Equals("GALBEDOR_FontID" + fontIDContent.ToString)) Then
                                cTable.DataTextStyle = A_TextStyles(1)
                            Else
                                cTable.DataTextStyle = GetTextStyle(cTable, TextStyles, fontIDContent, fontNodes)
                            End If
                        Else
                            cTable.DataTextStyle = GetTextStyle(cTable, TextStyles, fontIDContent, fontNodes)
                        End If
                    End If
                End If


                ' Without any visible header text the header row is switched off entirely rather
                ' than shown empty.
                If heading = False Then cTable.HeadingPlacement = HeadingPlacementEnum.kNoHeading

                ' Inventor table columns are 1-based while the node list is 0-based, hence col -
                ' 1. Any justification other than left, center or right, or none at all, gives
                ' left.
                For col = 1 To columnCount
                    optionalAttribute = tableContentColumnNodes(col - 1).Attributes.GetNamedItem("contentjustification")
                    If Not optionalAttribute Is Nothing Then

                        If optionalAttribute.Value = "left" Then
                            cTable.Columns.Item(col).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        ElseIf optionalAttribute.Value = "center" Then
                            cTable.Columns.Item(col).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextCenter
                        ElseIf optionalAttribute.Value = "right" Then
                            cTable.Columns.Item(col).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                        Else
                            cTable.Columns.Item(col).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        End If
                    Else
                        cTable.Columns.Item(col).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                    End If
                    If heading Then
                        ' Header justification is set only when a header row exists.
                        optionalAttribute = tableContentColumnNodes(col - 1).Attributes.GetNamedItem("headerjustification")

                        If Not optionalAttribute Is Nothing Then
                            If optionalAttribute.Value = "left" Then
                                cTable.Columns.Item(col).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                            ElseIf optionalAttribute.Value = "center" Then
                                cTable.Columns.Item(col).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextCenter
                            ElseIf optionalAttribute.Value = "right" Then
                                cTable.Columns.Item(col).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                            Else
                                cTable.Columns.Item(col).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                            End If
                        Else
                            cTable.Columns.Item(col).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        End If
                    End If
                Next

                ' Hidden columns are matched by id against all template columns and deleted, the
                ' last one first, so the positions of those still to delete do not shift.
                If nullIDS.Count > 0 Then
                    For col = nullIDS.Count - 1 To 0 Step -1
                        ' row serves as a 1-based column index. Only the first column whose id
                        ' matches is deleted for each hidden id.
                        For row = 1 To columnCount
                            If nullIDS(col) = tableContentColumnNodes(row - 1).Attributes.GetNamedItem("id").Value Then
                                cTable.Columns.Item(row).Delete()
                                Exit For
                            End If
                        Next
                    Next
                End If

                'Symbol
                If img.Length > 0 Then
                    ' An existing symbol definition whose name equals the image filename is
                    ' reused, so repeated calls do not add the image again.
                    SketchedSymbolDefinitions = oDoc.SketchedSymbolDefinitions

                    For Each sketchedSymbolDefinitionElement As SketchedSymbolDefinition In SketchedSymbolDefinitions
                        If sketchedSymbolDefinitionElement.Name.Equals(img) Then
                            SketchedSymbolDefinition = sketchedSymbolDefinitionElement
                            Exit For
                        End If
                    Next

                    oGeometry = InvApp.TransientGeometry

                    If SketchedSymbolDefinition Is Nothing Then
                        ' The image is copied into the user folder only if it is missing there and
                        ' present in the application folder. If neither has it, no symbol is
                        ' placed.
                        If Not System.IO.File.Exists(templateDirectory + img) Then
                            If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\" + img) Then
                                System.IO.File.Copy(My.Application.Info.DirectoryPath + "\" + img, templateDirectory + img)
                            End If
                        End If

                        If System.IO.File.Exists(templateDirectory + img) Then
                            ' The new definition is named after the image file, so the name lookup
                            ' above finds it on later calls.
                            SketchedSymbolDefinition = SketchedSymbolDefinitions.Add(img)

                            SketchedSymbolDefinition.Edit(oEditSketch)
                            ' The image is inserted at the sketch origin, which becomes the
                            ' symbol's reference point when it is placed.
                            oImage = oEditSketch.SketchImages.Add(templateDirectory + img, oGeometry.CreatePoint2d(0, 0), True)
                            If imgWidth <> 0 And imgHeight <> 0 Then
                                oImage.Height = imgHeight
                                oImage.Width = imgWidth
                            End If
                            ' Editing must end before the definition can be placed as a symbol on
                            ' the sheet.
                            SketchedSymbolDefinition.ExitEdit()
                            ' The symbol sits 0.1 right of the table's visible width at the same
                            ' height. With pnt.X 10 and width 8 it lands at X 18.1.
                            oSheet.SketchedSymbols.Add(SketchedSymbolDefinition, oGeometry.CreatePoint2d(pnt.X + widthOfTable + 0.1, pnt.Y))
                        End If
                    Else
                        ' An existing definition is placed by name at the same offset as a new
                        ' one.
                        oSheet.SketchedSymbols.Add(img, oGeometry.CreatePoint2d(pnt.X + widthOfTable + 0.1, pnt.Y))
                    End If

                End If
            End If
        Catch ex As Exception
            ' The message comes from the VB Err object rather than from ex. Execution then
            ' continues with the release steps below.
            VB.MsgBox(VB.Err.Description, VB.MsgBoxStyle.OkOnly, msgboxHeadline)
        End Try

        ' These references are cleared after both the normal path and the error path.
        nullIndices = Nothing
        tableContentNodeList = Nothing
        tableContentColumnNodes = Nothing
        tableContentRowNodes = Nothing
        tableContentCellNodes = Nothing
        fontNodes = Nothing
        tableContentNodeInsert = Nothing

        Inserts.Clear()

        If (oGeometry IsNot Nothing) Then
            ' Each Inventor COM object obtained here is released explicitly, so the add-in does
            ' not hold references after the method returns.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oGeometry)
            oGeometry = Nothing
        End If

        If (oLine IsNot Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oLine)
            oLine = Nothing
        End If

        If (oEditSketch IsNot Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oEditSketch)
            oEditSketch = Nothing
        End If

        If (SketchedSymbolDefinitions IsNot Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(SketchedSymbolDefinitions)
            SketchedSymbolDefinitions = Nothing
        End If

        If (SketchedSymbolDefinition IsNot Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(SketchedSymbolDefinition)
            SketchedSymbolDefinition = Nothing
        End If

        If (oImage IsNot Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oImage)
            oImage = Nothing
        End If
    End Sub


End Module
