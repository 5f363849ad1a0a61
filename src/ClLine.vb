Option Strict Off
Option Explicit On

Class ClLine

    ''' <summary>
    ''' For a line parallel to the y-axis this holds its x-position, with m and b left at 0;
    ''' otherwise it stays 0.
    ''' </summary>
    Dim y As Double    'y-Wert
    Dim m As Double    'Steigung der Geraden
    Dim b As Double    'y-Achsenabschnitt
    ''' <summary>True for a line parallel to the y-axis, also for the one through x = 0.</summary>
    Dim vertical As Boolean

    ' Konstruktoren
    Public Sub New()
        ' Konstruktor ohne Parameter.
        y = 0
        m = 0
        b = 0
    End Sub

    Public Sub New(ByVal y As Double, ByVal m As Double, ByVal b As Double)
        Me.y = y
        Me.m = m
        Me.b = b
        ' (0, 0, 0) stays the line y = 0; the vertical line through x = 0 is built from two points.
        vertical = (y <> 0 And m = 0 And b = 0)
    End Sub

    Public Sub New(ByVal p1 As ClGearPoint, ByVal p2 As ClGearPoint)

        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        'Ohne Punktabstand muss keine Gerade berechnet werden
        If p1.Distance(p2) = 0 Then Exit Sub
        'Sonderfall: Gerade parallel zur y-Achse
        If p2.XCoord - p1.XCoord = 0 Then
            ' A vertical line stores its x-position in y while m and b stay 0, and is marked
            ' vertical. Example: (4,1) and (4,5) give y = 4.
            y = p1.XCoord
            vertical = True
        Else
            '2-Punkte-Form: y-y1 / y2-y1  =  x-x1 / x2-x1
            x1 = p1.XCoord
            y1 = p1.YCoord
            x2 = p2.XCoord
            y2 = p2.YCoord
            ' Example: (1,2) and (3,6) give m = 4 / 2 = 2 and b = 6 - 2*3 = 0.
            m = (y2 - y1) / (x2 - x1)
            b = y2 - m * x2
        End If

    End Sub

    ' Eigenschaften
    ''' <summary>
    ''' Gibt an, welchen Wert der Abschnitt auf der y-Achse hat.
    ''' </summary>
    ''' <remarks>&gt; 0: Parallel zur y-Achse 
    ''' und  2 * Wert = Kreisdurchmesser.
    ''' &gt; 1: Parallel zur x-Achse.
    ''' &gt; y &lt;&gt; 0 sonst</remarks>
    Public Property Yval() As Double
        Get
            Yval = y
        End Get
        Set(ByVal Value As Double)
            y = Value
        End Set
    End Property

    ''' <summary>
    ''' Gibt an welchen Wert die Steigung der Geraden hat
    ''' </summary>
    ''' <remarks>Steigung = Tangens des Winkels der
    ''' zwischen der Geraden und der x-Achse liegt. </remarks>
    Public Property Mval() As Double
        Get
            Mval = m
        End Get
        Set(ByVal Value As Double)
            m = Value
        End Set
    End Property

    ''' <summary></summary>
    ''' <remarks>y-Achsenab-schnitt. Kann immer größer 0 sein.</remarks>
    Public Property Bval() As Double
        Get
            Bval = b
        End Get
        Set(ByVal Value As Double)
            b = Value
        End Set
    End Property

    ''' <summary>Gibt Punkt zurück, an dem die Geraden 
    ''' einander schneiden</summary>
    Public Function Intersection(ByVal line As ClLine) As ClGearPoint

        Dim x As Double
        Dim y As Double

        'Sonderfall: Beide Geraden sind parallel
        If ParallelTo(line) Then Return Nothing

        ' One horizontal and one vertical line: x comes from the vertical line's Yval, y from the
        ' horizontal line's b.
        If (ParallelToX() Or ParallelToY()) And (line.ParallelToX() Or line.ParallelToY()) Then
            'Eine der Geraden parallel
            'zur X- und eine parallel zur Y-Achse
            If ParallelToX() Then
                x = line.Yval
                y = b
            Else
                x = Me.y
                y = line.Bval
            End If

        ElseIf ParallelToX() Or line.ParallelToX() Then
            'Eine der Geraden liegt parallel zur X-Achse
            If ParallelToX() Then
                y = b
                x = (y - line.Bval) / line.Mval
            Else
                y = line.Bval
                x = (y - b) / m
            End If

        ElseIf ParallelToY() Or line.ParallelToY() Then
            'Eine der Geraden liegt parallel zur Y-Achse
            If ParallelToY() Then
                x = Me.y
                y = x * line.Mval + line.Bval
            Else
                x = line.Yval
                y = x * m + b
            End If

        Else
            'Beide Geraden liegen in einem Winkel zu X-/Y-Achse
            Dim mDiff As Double = m - line.Mval             'Differenz der Steigungen
            Dim bDiff As Double = b - line.Bval             'Differenz der y-Achsenabschnitte
            ' Solving m1*x + b1 = m2*x + b2 gives x = -(b1 - b2) / (m1 - m2). Example: m 2, b 0
            ' against m -1, b 3 gives x = 1, y = 2.
            x = bDiff * -1 / mDiff
            y = x * m + b
        End If

        'Punkt zurückgeben
        Return New ClGearPoint(x, y)

    End Function

    ''' <summary>Überprüft, ob beide Geraden identisch sind</summary>
    Public Function EqualTo(ByVal line As ClLine) As Boolean
        ' All comparisons here are exact Double equality with no tolerance.
        If line.Yval = y And line.Mval = m And line.Bval = b And line.ParallelToY() = vertical Then Return True
        ' Under Option Strict Off the 0 converts to False.
        Return 0
    End Function

    ''' <summary>Überprüft, ob beide Geraden parallel zueinander liegen</summary>
    Public Function ParallelTo(ByVal line As ClLine) As Boolean
        If line.ParallelToY() = vertical And (vertical Or line.Mval = m) Then Return True
        'Geraden können identisch sein
        Return 0
    End Function

    ''' <summary>Überprüft, ob die Gerade parallel zur X-Achse liegt</summary>
    Public Function ParallelToX() As Boolean
        ' Horizontal means not vertical with m 0, so b holds the height of the line.
        If Not vertical And m = 0 Then Return True
        Return 0
    End Function

    ''' <summary>Überprüft, ob die Gerade parallel zur Y-Achse liegt</summary>
    Public Function ParallelToY() As Boolean
        If vertical Then Return True
        Return 0
    End Function

End Class
