Option Strict Off
Option Explicit On
Friend Class ClShaftSegment

	'local variable(s) to hold property value(s)

	Public SegLength As Double 'Property SegLength As Double
	''' <summary>
	''' Fields and the array are synchronised only by the SegmentS setter; writing a field directly
	''' does not change what SegmentS returns.
	''' </summary>
	Public SegID As Double 'Property SegID As Double
	Public SegD1 As Double 'Property SegD1 As Double
	Public SegD2 As Double 'Property SegD2 As Double
	Private ReadOnly Segment(3) As Double 'local copy

	''' <summary>
	''' Getter returns a new array, so callers cannot alter the stored copy; the setter needs at
	''' least four elements.
	''' </summary>
	Public Property SegmentS() As Object
		Get
			SegmentS = New Object() {Segment(0), Segment(1), Segment(2), Segment(3)}
		End Get
		Set(ByVal Value As Object)
			SegLength = Value(0)
			SegID = Value(1)
			SegD1 = Value(2)
			SegD2 = Value(3)
			Segment(0) = SegLength
			Segment(1) = SegID
			Segment(2) = SegD1
			Segment(3) = SegD2

		End Set
	End Property
End Class
