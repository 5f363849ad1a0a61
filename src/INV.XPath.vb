' Builds an XPath navigator over the XML data of the gear, Hirth or bevel-gear object chosen by a
' type code, swaps %n% placeholders in expressions for that object's replacement strings,
' evaluates expressions to text, and prepares Inventor text styles for table fonts.
' InitXPathNavigator stores its result in the shared xPathNavigator field, which callers then pass
' to GetValueFromXpath. Placeholders must be replaced before evaluation, because a raw %0% is not
' valid XPath and compiling it throws.
Imports Inventor
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports System.Xml.Xsl
Imports System.Text
Partial Module INV

    ''' <summary>
    ''' The chosen object's XML is serialised to a UTF-8 memory stream and parsed into a read-only
    ''' XPathDocument; typ is only read.
    ''' </summary>
    Public Sub InitXPathNavigator(ByRef typ As Integer)

        Dim dataSourceString As String

        Select Case typ
            Case GEARS, ZAHNWELLEN, SINGLEGEAR, GEARRACK, GEARRACKPINION, GEARTRAIN, PLANETARYGEARTRAIN
                dataSourceString = gear.XML_Data.OuterXml
            Case HIRTHCONNECTION
                dataSourceString = hirth.XML_Data.OuterXml
            Case BEVELGEARS
                dataSourceString = bevelgear.XML_Data.OuterXml
            Case Else
                ' An unknown type code leaves the shared navigator set to Nothing, so later
                ' evaluations with it return "xPathError".
                dataSourceString = Nothing
        End Select

        If dataSourceString IsNot Nothing Then

            Dim s As Stream = New MemoryStream
            Dim w As StreamWriter = New StreamWriter(s, Encoding.UTF8)
            w.Write(dataSourceString)
            w.Flush()
            ' Rewinding is required; otherwise the parser starts at the end of the stream and
            ' finds no XML.
            s.Position = 0

            Dim doc As XPathDocument = New XPathDocument(s)
            ' Closing the streams here is possible because XPathDocument reads the whole document
            ' into memory when it is constructed.
            w.Close()
            s.Close()

            xPathNavigator = doc.CreateNavigator
        Else
            xPathNavigator = Nothing
        End If




    End Sub
    ''' <summary>
    ''' Compiles the expression, attaches the extension context, and picks Select or Evaluate from
    ''' the compiled return type; every result is converted to String by Visual Basic's implicit
    ''' conversion.
    ''' </summary>
    Public Function GetValueFromXpath(ByRef xPathNavigator As XPathNavigator, ByRef xPath As String) As String

        Dim xPathReturnValue As String

        Dim args As XsltArgumentList = New XsltArgumentList()
        Dim expression As XPathExpression

        expression = XPathExpression.Compile(xPath)

        ' Two parameters, format and lang, are handed to the context with an empty namespace and
        ' empty values.
        args.AddParam("format", "", "")
        args.AddParam("lang", "", "")

        Dim xPathResult As XPathNodeIterator

        Dim context As GALBEDORXsltContext = New GALBEDORXsltContext(New NameTable(), args)
        ' The galbedorXpath prefix must be bound before SetContext so expressions using its
        ' functions resolve.
        context.AddNamespace("galbedorXpath", "http://galbedorXpathExtensions")
        expression.SetContext(context)

        If Not expression Is Nothing And Not xPathNavigator Is Nothing Then

            ' The return type comes from the compiled expression, not from the document, so
            ' count(//z) is read as Number and //z as NodeSet; any other type gives "xPathError".
            Select Case expression.ReturnType

                Case XPathResultType.Number
                    xPathReturnValue = xPathNavigator.Evaluate(expression)
                Case XPathResultType.NodeSet
                    xPathResult = xPathNavigator.Select(expression)
                    ' Only the first node of the selection is used; an empty selection gives empty
                    ' text.
                    xPathReturnValue = ""
                    ' XPathNavigator.ToString returns the node's string value, so selecting
                    ' <z>17</z> yields "17".
                    If xPathResult.MoveNext() Then xPathReturnValue = xPathResult.Current.ToString

                Case XPathResultType.Boolean
                    If xPathNavigator.Evaluate(expression) Then
                        ' The Boolean is stored as text, so callers receive "True" or "False".
                        xPathReturnValue = True
                    Else
                        xPathReturnValue = False
                    End If
                Case XPathResultType.String
                    xPathReturnValue = xPathNavigator.Evaluate(expression)

                Case Else
                    xPathReturnValue = "xPathError"


            End Select

        Else
            xPathReturnValue = "xPathError"
        End If

        Return xPathReturnValue
    End Function
    ''' <summary>
    ''' Because xPath is ByRef, the caller's variable is rewritten as well as returned. Type codes
    ''' outside the three cases come back unchanged.
    ''' </summary>
    Public Function ReplaceControlCharacter(ByRef xPath As String, ByRef typ As Integer) As String


        'Steuersymbole ersetzen
        Select Case typ
            Case GEARS, ZAHNWELLEN, SINGLEGEAR, GEARRACK, GEARRACKPINION, GEARTRAIN, PLANETARYGEARTRAIN
                If xPath.Contains("%0%") Then
                    ' No Nothing check here: String.Replace with a Nothing replacement removes %0%
                    ' from the expression.
                    xPath = xPath.Replace("%0%", gear.steuerungszeichen0Replacement)
                End If

                If xPath.Contains("%1%") Then
                    If gear.steuerungszeichen1Replacement IsNot Nothing Then
                        xPath = xPath.Replace("%1%", gear.steuerungszeichen1Replacement)
                    Else
                        ' A missing replacement turns the whole expression into the XPath string
                        ' literal '', which evaluates to empty text. Example:
                        ' "//gear[@id='%1%']/@m" becomes "''", and the %2% and %4% checks below
                        ' then find nothing to replace.
                        xPath = "''"
                    End If
                End If

                If xPath.Contains("%2%") Then
                    If gear.steuerungszeichen2Replacement IsNot Nothing Then
                        xPath = xPath.Replace("%2%", gear.steuerungszeichen2Replacement)

                    Else
                        xPath = "''"

                    End If
                End If

                If xPath.Contains("%3%") Then
                    xPath = xPath.Replace("%3%", gear.steuerungszeichen3Replacement)
                End If

                If xPath.Contains("%4%") Then
                    If gear.steuerungszeichen4Replacement IsNot Nothing Then
                        xPath = xPath.Replace("%4%", gear.steuerungszeichen4Replacement)
                    Else
                        xPath = "''"
                    End If
                End If

            Case HIRTHCONNECTION
                If xPath.Contains("%0%") Then
                    xPath = xPath.Replace("%0%", hirth.steuerungszeichen0Replacement)
                End If

                If xPath.Contains("%1%") Then
                    xPath = xPath.Replace("%1%", hirth.steuerungszeichen1Replacement)
                End If
            Case BEVELGEARS
                If xPath.Contains("%0%") Then
                    xPath = xPath.Replace("%0%", bevelgear.steuerungszeichen0Replacement)
                End If

                If xPath.Contains("%1%") Then
                    xPath = xPath.Replace("%1%", bevelgear.steuerungszeichen1Replacement)
                End If
        End Select


        Return xPath
    End Function
    ''' <summary>
    ''' Reuses the text style named GALBEDOR_FontID&lt;fontID&gt; or copies the table's title style
    ''' under that name, then applies the matching font node's settings unless that node sets
    ''' noUpdate.
    ''' </summary>
    Public Function GetTextStyle(ByRef oCustomTable As CustomTable, ByRef oTextStyles As TextStylesEnumerator, ByRef fontID As Integer, ByRef fontTypeList As List(Of XmlNode)) As TextStyle
        Dim i As Integer
        Dim oTextStyle As TextStyle = Nothing

        Dim fontTypeNode As XmlNode = Nothing
        Dim textStyleExist As Boolean = False
        Dim fontSize As Double
        Dim noUpdate As Boolean

        ' Inventor collections are 1-based. The loop does not stop at a match, so if names repeat,
        ' the last match is used.
        For i = 1 To oTextStyles.Count
            If oTextStyles.Item(i).Name.Equals("GALBEDOR_FontID" & fontID) Then
                oTextStyle = oTextStyles.Item(i)
                textStyleExist = True
            End If
        Next

        If Not textStyleExist Then
            ' A newly copied style takes its initial formatting from the table's title style.
            oTextStyle = oCustomTable.TitleTextStyle.Copy("GALBEDOR_FontID" & fontID)
        End If

        For Each node As XmlNode In fontTypeList
            ' Each font node needs a numeric id attribute; this lookup runs outside the Try below.
            If Convert.ToInt32(node.Attributes.GetNamedItem("id").Value) = fontID Then
                fontTypeNode = node
                Exit For
            End If
        Next

        ' Without a matching font node the settings below fail and the font is reported as not
        ' applied; the style keeps the copied title style.
        If fontTypeNode Is Nothing OrElse fontTypeNode.Attributes.GetNamedItem("noUpdate") Is Nothing Then
            noUpdate = False
        Else
            ' The attribute text is converted implicitly to Boolean, so it must read like "True"
            ' or "False".
            noUpdate = fontTypeNode.Attributes.GetNamedItem("noUpdate").Value
        End If

        If Not noUpdate Then

            Try

                ' Val reads the leading number, so size="35" gives 3.5. Text with no number gives
                ' 0, which is then replaced by 0.3.
                fontSize = Val(fontTypeNode.Attributes.GetNamedItem("size").Value) / 10
                If fontSize = 0 Then
                    fontSize = 0.3
                End If

                ' The bold, italic and underlined texts are converted implicitly to Boolean, in
                ' the same way as noUpdate.
                oTextStyle.Bold = fontTypeNode.Attributes.GetNamedItem("bold").Value
                oTextStyle.Italic = fontTypeNode.Attributes.GetNamedItem("italic").Value
                oTextStyle.Underline = fontTypeNode.Attributes.GetNamedItem("underlined").Value
                oTextStyle.FontSize = fontSize
                ' The red, green and blue attributes are passed as integer channels to
                ' CreateColor, with opacity fixed at 1.0.
                oTextStyle.Color = InvApp.TransientObjects.CreateColor(Convert.ToInt32(fontTypeNode.Attributes.GetNamedItem("red").Value), Convert.ToInt32(fontTypeNode.Attributes.GetNamedItem("green").Value), Convert.ToInt32(fontTypeNode.Attributes.GetNamedItem("blue").Value), 1.0#)
                oTextStyle.Font = fontTypeNode.Attributes.GetNamedItem("name").Value

            Catch ex As Exception
                ' The first missing attribute or bad value stops the remaining assignments;
                ' settings already applied stay, and the style is still returned.
                MsgBox("FontID " & fontID & " " & lang.GetText("err_Font"), MsgBoxStyle.OkOnly, msgboxHeadline)
            End Try
        End If

        Return oTextStyle
    End Function
End Module
