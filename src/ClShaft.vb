' Reads shaft segment data from an XML calculation document into two arrays of ClShaftSegment, one
' for solid segments and one for hollow segments, and exposes them by zero-based index and by
' count. SetData must run first, because the getters and counters only read the arrays it fills.
' The checkhollow flag lets CountHollowSegments answer 0 when no hollow segments were read.
Option Strict Off
Option Explicit On
Friend Class ClShaft

	'local variable(s) to hold property value(s)
	Private checkhollow As Boolean
	Private shaftSegments() As ClShaftSegment
	Private shaftHollowSegments() As ClShaftSegment
	Public XML_Data As System.Xml.XmlDocument 'Property XML_Data As XmlDocument


	''' <summary>
	''' Returns True when at least one Segment or HollowSegment element exists. XML_Data is stored
	''' only when Segment elements are found. Each element's length, id, diameter_1 and diameter_2
	''' attributes become one four-value vector.
	''' </summary>
	Public Function SetData(ByRef objCalcXML As System.Xml.XmlDocument) As Boolean

		' The XMLdocument must contain a Shaftcalc-element
		Dim SegmentVec(3) As Double
		Dim objSegmentList As System.Xml.XmlNodeList
		Dim i As Object
		Dim SingleSegment As ClShaftSegment

		SetData = False
		checkhollow = False

		objSegmentList = objCalcXML.GetElementsByTagName("Segment")
		If (Not (objSegmentList.Item(0) Is Nothing)) Then
			'get the data of segments which is written to the XML in the "ShaftAssemble" procedure
			For i = 0 To objSegmentList.Count - 1

				SegmentVec(0) = XML.GetAttrValuedbl(objSegmentList.Item(i), "length")
				SegmentVec(1) = XML.GetAttrValue(objSegmentList.Item(i), "id")
				SegmentVec(2) = XML.GetAttrValuedbl(objSegmentList.Item(i), "diameter_1")
				SegmentVec(3) = XML.GetAttrValuedbl(objSegmentList.Item(i), "diameter_2")
				SingleSegment = New ClShaftSegment
				' Grows the array by one slot on each pass, so segment i lands at index i; three
				' elements give an upper bound of 2.
				ReDim Preserve shaftSegments(i)
				' Clone gives each segment its own copy, because SegmentVec is reused for every
				' element.
				SingleSegment.SegmentS = SegmentVec.Clone
				shaftSegments(i) = SingleSegment
			Next
			SetData = True
			XML_Data = objCalcXML
		End If
		objSegmentList = objCalcXML.GetElementsByTagName("HollowSegment")
		' checkhollow is set only here, so CountHollowSegments can return 0 without calling UBound
		' on an array that was never allocated.
		If (Not (objSegmentList.Item(0) Is Nothing)) Then
			checkhollow = True
			For i = 0 To objSegmentList.Count - 1


				SegmentVec(0) = XML.GetAttrValuedbl(objSegmentList.Item(i), "length")
				SegmentVec(1) = XML.GetAttrValue(objSegmentList.Item(i), "id")
				SegmentVec(2) = XML.GetAttrValuedbl(objSegmentList.Item(i), "diameter_1")
				SegmentVec(3) = XML.GetAttrValuedbl(objSegmentList.Item(i), "diameter_2")
				SingleSegment = New ClShaftSegment
				ReDim Preserve shaftHollowSegments(i)
				SingleSegment.SegmentS = SegmentVec.Clone
				shaftHollowSegments(i) = SingleSegment
			Next
			SetData = True
		Else
			checkhollow = False
		End If
	End Function

	''' <summary>
	''' Index is zero-based and valid from 0 to CountSegments - 1.
	''' </summary>
	Public Function GetSegment(ByRef index As Short) As ClShaftSegment

		GetSegment = shaftSegments(index)

	End Function

	Public Function CountSegments() As Short
		'Count all segments

		CountSegments = UBound(Me.shaftSegments) + 1

	End Function

	Public Function GetHollowSegment(ByRef index As Short) As ClShaftSegment

		GetHollowSegment = shaftHollowSegments(index)

	End Function

	Public Function CountHollowSegments() As Short
		'Count all hollow segments

		If checkhollow = False Then
			CountHollowSegments = 0
		Else
			CountHollowSegments = UBound(Me.shaftHollowSegments) + 1
		End If
	End Function

End Class
