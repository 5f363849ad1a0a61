''' <summary>
''' Stores a point as public x, y, z plus a mirror array that PointK exposes; only the three-value
''' constructor and the PointK setter refresh that array, so direct field writes are not seen
''' through PointK. Distance gives the Euclidean distance, e.g. (0,0,0) to (3,4,0) is 5.
''' </summary>
Public Class Point3D
    Public x As Double
    Public y As Double
    Public z As Double
    Private ReadOnly PointKint(2) As Double

    Public Sub New()

    End Sub
    Public Sub New(x As Double, y As Double, z As Double)

        Me.x = x
        Me.y = y
        Me.z = z

        Me.PointKint(0) = Me.x
        Me.PointKint(1) = Me.y
        Me.PointKint(2) = Me.z
    End Sub

    Public Property PointK() As Object
        Get
            Return New Object() {Me.PointKint(0), Me.PointKint(1), Me.PointKint(2)}
        End Get
        Set(ByVal value As Object)
            Me.x = value(0)
            Me.y = value(1)
            Me.z = value(2)

            Me.PointKint(0) = Me.x
            Me.PointKint(1) = Me.y
            Me.PointKint(2) = Me.z
        End Set
    End Property

    Public Function Distance(ByVal pnt3D As Point3D) As Double
        Return Math.Sqrt((Math.Pow((Me.x - pnt3D.x), 2)) + (Math.Pow((Me.y - pnt3D.y), 2)) + (Math.Pow((Me.z - pnt3D.z), 2)))
    End Function
End Class
