' Stores a string ID as a string attribute in a fixed attribute set on an Inventor object,
' creating the set or attribute only when missing, then releases the COM wrappers it obtained.
Partial Module INV

#Region "IDs"

    ''' <summary>
    ''' feat is late-bound, so it works for any object exposing AttributeSets; calling again with a
    ''' new id overwrites the value instead of adding a duplicate.
    ''' </summary>
    Sub AddIdAttribute(ByRef feat As Object, ByRef id As String)
        Dim oAttSets As Inventor.AttributeSets
        Dim oAttSet As Inventor.AttributeSet = Nothing
        Dim oAtt As Inventor.Attribute

        oAttSets = feat.AttributeSets

        If oAttSets.NameIsUsed("AttribNameGALBEDOR") Then
            If oAttSets("AttribNameGALBEDOR").NameIsUsed("GWJeA_ID") Then
                oAtt = oAttSets("AttribNameGALBEDOR")("GWJeA_ID")
                oAtt.Value = id
            Else
                oAttSet = oAttSets("AttribNameGALBEDOR")
                oAtt = oAttSet.Add("GWJeA_ID", Inventor.ValueTypeEnum.kStringType, id)
            End If
        Else
            'Otherwise, add the AttributeSet and Attribute
            oAttSet = oAttSets.Add("AttribNameGALBEDOR", False)
            oAtt = oAttSet.Add("GWJeA_ID", Inventor.ValueTypeEnum.kStringType, id)
        End If

        ' Releasing the COM wrappers here keeps their references from lingering until garbage
        ' collection; oAttSet stays Nothing in the overwrite case, so its release is skipped.
        If Not oAttSets Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oAttSets)
            oAttSets = Nothing
        End If

        If Not oAttSet Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oAttSet)
            oAttSet = Nothing
        End If

        If Not oAtt Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(oAtt)
            oAtt = Nothing
        End If
    End Sub

#End Region


End Module
