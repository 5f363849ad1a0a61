' Loads calculation data either from the stored calculation file or from an XML string, then hands
' it to the object that matches the calculation type. PartDataFile is the single entry point, and
' its Boolean result reports whether that object's SetData accepted the document.
Option Strict Off
Option Explicit On

Imports System.Xml

Module data

    Public Function PartDataFile(ByRef StrCalctype As String, Optional ByRef idxnumber As Short = 0, _
                Optional ByRef xmlStr As String = "") As Boolean
        'performs check if XML-file and currently involved calculation matches and
        'sends data to the corresponding calculation and receives data from it
        Dim xmlDoc As XmlDocument = Nothing
        ' False stays the result for unknown type names, a rejected document, the "---" marker and
        ' any error.
        PartDataFile = False

        On Error GoTo ErrorHandler
        ' An empty string means read the calculation file, while "---" skips loading, so xmlDoc
        ' stays Nothing and no SetData runs.
        If xmlStr = "" Then
            'get xml-file
            xmlDoc = XML.LoadXML(calcfile, StrCalctype)
        ElseIf xmlStr <> "---" Then
            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(xmlStr)
        End If
        If Not xmlDoc Is Nothing Then
            Select Case StrCalctype
                Case "GearPair"
                    ' Eight type names share gear.SetData, and Shaft is the only case called
                    ' without idxnumber.
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "Shaft"
                    If shaft.SetData(xmlDoc) Then Return True
                Case "HSJoint"
                    If profil.SetData(xmlDoc, idxnumber) Then Return True
                Case "PlanetaryGearTrain"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "Zahnwelle"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "BevelGearPair"
                    If bevelgear.SetData(xmlDoc, idxnumber) Then Return True
                Case "GearRack"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "ExternalGear"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "InternalGear"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "GearTrain3"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "GearTrain4"
                    If gear.SetData(xmlDoc, idxnumber) Then Return True
                Case "Hirth"
                    If hirth.SetData(xmlDoc, idxnumber) Then Return True
            End Select

        End If  'xml
        Exit Function

ErrorHandler:
        ' Load or parse failures end here after the message, leaving the result False.
        MsgBox(Err.Description, , msgboxHeadline)
    End Function

End Module
