' Stand-in for the Inventor API (Inventor is not available here): drawing documents, sheets, custom tables,
' text styles, sketched symbols with images, text boxes.
Imports System.Text

Namespace Inventor
    Public Class DrawingDocument
        Inherits Document
        Public ReadOnly Property Sheets As New ObjectList(Of Sheet)
        Public ReadOnly Property SketchedSymbolDefinitions As SketchedSymbolDefinitions
        Private ReadOnly styles As New DrawingStylesManager

        Friend Sub New(app As Application, name As String)
            MyBase.New(app, name)
            Sheets.Items.Add(New Sheet(Me, "Sheet:1"))
            SketchedSymbolDefinitions = New SketchedSymbolDefinitions(Me)
        End Sub
        Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum
            Get
                Return DocumentTypeEnum.kDrawingDocumentObject
            End Get
        End Property
        Public Overrides ReadOnly Property StylesManager As DrawingStylesManager
            Get
                Return styles
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Sheet
            Get
                ' This is always the first sheet here, whereas Inventor returns whichever sheet is
                ' currently activated.
                Return Sheets.Items(0)
            End Get
        End Property

        ' The sheets, their views, custom tables and sketched symbols.
        Public Overrides Function SelectableObjects() As List(Of Object)
            Dim l As New List(Of Object)
            For Each s As Sheet In Sheets
                l.Add(s)
                l.AddRange(s.DrawingViews.Items)
                l.AddRange(s.CustomTables.Items)
                l.AddRange(s.SketchedSymbols.Items)
            Next
            Return l
        End Function

        Public Overrides Function ToText() As String
            Dim sb As New StringBuilder
            sb.AppendLine("Drawing " & DisplayName)
            AppendParameters(sb)
            For Each s As Sheet In Sheets
                sb.AppendLine("Sheet " & s.Name)
                For Each v As Object In s.DrawingViews
                    sb.AppendLine("  view " & Describe(v))
                Next
                For Each t As CustomTable In s.CustomTables
                    t.AppendText(sb, "  ")
                Next
                For Each sy As SketchedSymbol In s.SketchedSymbols
                    sb.AppendLine("  " & sy.ToString())
                Next
            Next
            For Each d As SketchedSymbolDefinition In SketchedSymbolDefinitions
                sb.AppendLine("Sketched symbol definition " & d.Name)
                d.Sketch.AppendDrawingText(sb, "  ")
            Next
            sb.AppendLine("Text styles:")
            For Each t As TextStyle In styles.TextStyles
                sb.AppendLine("  " & t.ToString())
            Next
            AppendAttributes(sb)
            Return sb.ToString()
        End Function
    End Class

    Public Class Sheet
        Inherits DocumentObject
        Public Property Name As String
        Public ReadOnly Property DrawingViews As New ObjectList(Of Object)
        Public ReadOnly Property CustomTables As CustomTables
        Public ReadOnly Property SketchedSymbols As SketchedSymbols
        Friend Sub New(doc As DrawingDocument, name As String)
            Me.Doc = doc
            Me.Name = name
            CustomTables = New CustomTables(Me)
            SketchedSymbols = New SketchedSymbols(Me)
        End Sub
        Public Overrides Function ToString() As String
            Return "Sheet " & Name
        End Function
    End Class

    Public Class CustomTables
        Inherits ObjectList(Of CustomTable)
        Private ReadOnly sheet As Sheet
        Friend Sub New(sheet As Sheet)
            Me.sheet = sheet
        End Sub
        ' Contents are given row by row.
        Public Function Add(Title As String, PlacementPoint As Point2d, NumberOfColumns As Integer, NumberOfRows As Integer, ColumnTitles As Object, Optional Contents As Object = Nothing, Optional ColumnWidths As Object = Nothing, Optional RowHeights As Object = Nothing, Optional MoreInfo As Object = Nothing) As CustomTable
            Dim t As New CustomTable(sheet.Doc.StylesManager) With {.Doc = sheet.Doc, .Title = Title, .Position = PlacementPoint.Copy()}
            For c As Integer = 0 To NumberOfColumns - 1
                t.Columns.Items.Add(New Column(t) With {.Title = CStr(At(ColumnTitles, c, "")), .Width = CDbl(At(ColumnWidths, c, 1.0))})
            Next
            For r As Integer = 0 To NumberOfRows - 1
                Dim row As New Row With {.Height = CDbl(At(RowHeights, r, 0.5))}
                For c As Integer = 0 To NumberOfColumns - 1
                    row.Items.Add(New Cell With {.Value = CStr(At(Contents, r * NumberOfColumns + c, ""))})
                Next
                t.Rows.Items.Add(row)
            Next
            Items.Add(t)
            Return t
        End Function
        Private Shared Function At(values As Object, i As Integer, fallback As Object) As Object
            If TypeOf values Is Array AndAlso i < DirectCast(values, Array).Length Then Return DirectCast(values, Array).GetValue(i)
            Return fallback
        End Function
        Public Function CreateTableFormat() As TableFormat
            Return New TableFormat
        End Function
    End Class

    Public Class CustomTable
        Inherits DocumentObject
        Public Property Title As String
        Public Property Position As Point2d
        Public Property ShowTitle As Boolean = True
        Public Property OverrideFormat As TableFormat
        Public Property TitleTextStyle As TextStyle
        Public Property ColumnHeaderTextStyle As TextStyle
        Public Property DataTextStyle As TextStyle
        Public Property HeadingPlacement As HeadingPlacementEnum = HeadingPlacementEnum.kHeadingAtTop
        Public ReadOnly Property Columns As New ObjectList(Of Column)
        Public ReadOnly Property Rows As New ObjectList(Of Row)
        Friend Sub New(styles As DrawingStylesManager)
            Dim s As TextStyle = styles.TextStyles.Items(0)
            TitleTextStyle = s
            ColumnHeaderTextStyle = s
            DataTextStyle = s
        End Sub
        Friend Sub AppendText(sb As StringBuilder, indent As String)
            sb.AppendLine(indent & "table """ & Title & """ at " & Position.ToString() & If(ShowTitle, "", " (title hidden)") & If(HeadingPlacement = HeadingPlacementEnum.kNoHeading, " (no heading)", "") &
                          ", " & Columns.Count & " columns, " & Rows.Count & " rows, styles " & TitleTextStyle.Name & " / " & ColumnHeaderTextStyle.Name & " / " & DataTextStyle.Name)
            Dim titles As New List(Of String)
            For Each c As Column In Columns
                titles.Add(c.Title)
            Next
            sb.AppendLine(indent & "  columns: " & String.Join(" | ", titles))
            For Each r As Row In Rows
                Dim cells As New List(Of String)
                For Each c As Cell In r
                    cells.Add(c.Value)
                Next
                sb.AppendLine(indent & "  row: " & String.Join(" | ", cells))
            Next
        End Sub
        Public Overrides Function ToString() As String
            Return "CustomTable """ & Title & """ (" & Columns.Count & " x " & Rows.Count & ") at " & Position.ToString()
        End Function
    End Class

    Public Class Column
        Private ReadOnly table As CustomTable
        Public Property Title As String
        Public Property Width As Double
        Public Property ValueHorizontalJustification As HorizontalTextAlignmentEnum = HorizontalTextAlignmentEnum.kAlignTextCenter
        Public Property TitleHorizontalJustification As HorizontalTextAlignmentEnum = HorizontalTextAlignmentEnum.kAlignTextCenter
        Friend Sub New(table As CustomTable)
            Me.table = table
        End Sub
        ' Removes the column and its cell in every row.
        Public Sub Delete()
            Dim i As Integer = table.Columns.Items.IndexOf(Me)
            table.Columns.Items.RemoveAt(i)
            For Each r As Row In table.Rows
                r.Items.RemoveAt(i)
            Next
        End Sub
    End Class

    Public Class Row
        Inherits ObjectList(Of Cell)
        Public Property Height As Double
    End Class

    Public Class Cell
        Public Property Value As String
    End Class

    Public Class TableFormat
        Public Property InsideLineColor As Color
        Public Property InsideLineWeight As Double
        Public Property OutsideLineColor As Color
        Public Property OutsideLineWeight As Double
    End Class

    Public Class DrawingStylesManager
        Public ReadOnly Property TextStyles As New TextStylesEnumerator
        Friend Sub New()
            ' A single text style exists here, while an Inventor drawing carries the full set of
            ' text styles of its drafting standard.
            TextStyles.Items.Add(New TextStyle(TextStyles) With {.Name = "Default Text", .Font = "Arial", .FontSize = 0.35})
        End Sub
    End Class

    Public Class TextStylesEnumerator
        Inherits ObjectList(Of TextStyle)
    End Class

    Public Class TextStyle
        Private ReadOnly styles As TextStylesEnumerator
        Public Property Name As String
        Public Property Font As String
        Public Property FontSize As Double
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property Color As Color
        Friend Sub New(styles As TextStylesEnumerator)
            Me.styles = styles
        End Sub
        ' A new style with this one's settings, found by name in the style list from then on.
        Public Function Copy(NewStyleName As String) As TextStyle
            If styles.Item(NewStyleName) IsNot Nothing Then Throw New ArgumentException("Text style exists: " & NewStyleName)
            Dim t As New TextStyle(styles) With {.Name = NewStyleName, .Font = Font, .FontSize = FontSize, .Bold = Bold, .Italic = Italic, .Underline = Underline, .Color = Color}
            styles.Items.Add(t)
            Return t
        End Function
        Public Overrides Function ToString() As String
            Return Name & ": " & Font & " " & Point2d.Num(FontSize) & If(Bold, " bold", "") & If(Italic, " italic", "") & If(Underline, " underline", "") & If(Color Is Nothing, "", " " & Color.ToString())
        End Function
    End Class

    Public Class SketchedSymbolDefinitions
        Inherits ObjectList(Of SketchedSymbolDefinition)
        Private ReadOnly doc As DrawingDocument
        Friend Sub New(doc As DrawingDocument)
            Me.doc = doc
        End Sub
        Public Function Add(Name As String) As SketchedSymbolDefinition
            If Item(Name) IsNot Nothing Then Throw New ArgumentException("Sketched symbol definition exists: " & Name)
            Dim d As New SketchedSymbolDefinition With {.Doc = doc, .Name = Name}
            d.Sketch = New DrawingSketch(doc, Name)
            Items.Add(d)
            Return d
        End Function
    End Class

    Public Class SketchedSymbolDefinition
        Inherits DocumentObject
        Public Property Name As String
        Friend Sketch As DrawingSketch
        Public Sub Edit(ByRef DrawingSketch As DrawingSketch)
            DrawingSketch = Sketch
            Sketch.Edit()
        End Sub
        Public Sub ExitEdit()
            Sketch.ExitEdit()
        End Sub
        Public Overrides Function ToString() As String
            Return "SketchedSymbolDefinition " & Name
        End Function
    End Class

    Public Class SketchedSymbols
        Inherits ObjectList(Of SketchedSymbol)
        Private ReadOnly sheet As Sheet
        Friend Sub New(sheet As Sheet)
            Me.sheet = sheet
        End Sub
        ' The definition is given as itself or by name.
        Public Function Add(SketchedSymbolDefinition As Object, Position As Point2d, Optional Rotation As Double = 0, Optional Scale As Double = 1, Optional PromptStrings As Object = Nothing) As SketchedSymbol
            Dim d As SketchedSymbolDefinition = TryCast(SketchedSymbolDefinition, SketchedSymbolDefinition)
            If d Is Nothing Then d = DirectCast(sheet.Doc, DrawingDocument).SketchedSymbolDefinitions.Item(CStr(SketchedSymbolDefinition))
            If d Is Nothing Then Throw New ArgumentException("No sketched symbol definition " & CStr(SketchedSymbolDefinition))
            ' PromptStrings is ignored here, so the placed symbol keeps none of those strings. In
            ' Inventor they fill the prompted text of the definition.
            Dim s As New SketchedSymbol With {.Doc = sheet.Doc, .Definition = d, .Position = Position.Copy(), .Rotation = Rotation, .Scale = Scale}
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class SketchedSymbol
        Inherits DocumentObject
        Public Property Definition As SketchedSymbolDefinition
        Public Property Position As Point2d
        Public Property Rotation As Double
        Public Property Scale As Double
        Public Overrides Function ToString() As String
            Return "SketchedSymbol " & Definition.Name & " at " & Position.ToString()
        End Function
    End Class

    ' A sketch on a drawing (in model coordinates of the sheet).
    Public Class DrawingSketch
        Inherits Sketch
        Public ReadOnly Property SketchImages As SketchImages
        Public ReadOnly Property TextBoxes As TextBoxes
        Friend Sub New(doc As Document, name As String)
            MyBase.New(doc, name, New Plane(New Point(0, 0, 0), New UnitVector(1, 0, 0), New UnitVector(0, 1, 0)), Nothing)
            SketchImages = New SketchImages(Me)
            TextBoxes = New TextBoxes(Me)
        End Sub
        Friend Sub AppendDrawingText(sb As StringBuilder, indent As String)
            For Each i As SketchImage In SketchImages
                sb.AppendLine(indent & i.ToString())
            Next
            For Each t As TextBox In TextBoxes
                sb.AppendLine(indent & t.ToString())
            Next
            If Curves().Count > 0 Then AppendText(sb, indent)
        End Sub
    End Class

    Public Class SketchImages
        Inherits ObjectList(Of SketchImage)
        Private ReadOnly sketch As DrawingSketch
        Friend Sub New(sketch As DrawingSketch)
            Me.sketch = sketch
        End Sub
        Public Function Add(FullFileName As String, Position As Point2d, Optional Border As Boolean = False) As SketchImage
            ' The file is never opened here, so a missing or unreadable file is accepted and the
            ' size is fixed at 1 by 1. Inventor loads the image and takes its size from the file.
            Dim i As New SketchImage With {.Doc = sketch.Doc, .FileName = FullFileName, .Position = Position.Copy(), .Border = Border, .Width = 1, .Height = 1}
            Items.Add(i)
            Return i
        End Function
    End Class

    Public Class SketchImage
        Inherits DocumentObject
        Public Property FileName As String
        Public Property Position As Point2d
        Public Property Border As Boolean
        Public Property Width As Double
        Public Property Height As Double
        Public Overrides Function ToString() As String
            Return "image " & FileName & " at " & Position.ToString() & " size " & Point2d.Num(Width) & " x " & Point2d.Num(Height)
        End Function
    End Class

    Public Class TextBoxes
        Inherits ObjectList(Of TextBox)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Public Function AddFitted(Position As Point2d, FormattedText As String, Optional Style As Object = Nothing) As TextBox
            ' Style is ignored here, unlike Inventor, where it sets the text style of the new text
            ' box.
            Dim t As New TextBox With {.Doc = sketch.Doc, .Parent = sketch, .Position = Position.Copy(), .FormattedText = FormattedText}
            Items.Add(t)
            Return t
        End Function
    End Class

    Public Class TextBox
        Inherits DocumentObject
        Public Property Parent As Sketch
        Public Property Position As Point2d
        Public Property FormattedText As String
        ' The text without its <...> markup.
        Public ReadOnly Property Text As String
            Get
                Return System.Text.RegularExpressions.Regex.Replace(If(FormattedText, ""), "<[^>]*>", "")
            End Get
        End Property
        ' One line of the default text height per line of text.
        Public ReadOnly Property FittedTextHeight As Double
            Get
                ' The height comes from counting line feeds at 0.35 per line, whatever the style
                ' or font: "A" & vbLf & "B" gives 0.7. Any line-break tags in FormattedText are
                ' stripped by Text first, so they add no height. Inventor measures the text as it
                ' is laid out.
                Return 0.35 * (Text.Split(ChrW(10)).Length)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "text """ & Text & """ at " & Position.ToString()
        End Function
    End Class
End Namespace
