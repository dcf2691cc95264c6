Imports Teigha.DatabaseServices

''' <summary>Block reference helpers: read and write attribute values by tag.</summary>
Public Module SupExtBlockRef

    ''' <summary>Attribute tag to text of a block reference (first one wins for a repeated tag).</summary>
    Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim Res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        SupExtDatabase.InTrn(BlkRef.Database, Sub(Trn)
            For Each AttOid As ObjectId In BlkRef.AttributeCollection
                If AttOid.IsErased Then Continue For
                Dim AttRef As AttributeReference = TryCast(Trn.GetObject(AttOid, OpenMode.ForRead), AttributeReference)
                If AttRef Is Nothing Then Continue For
                If Not Res.ContainsKey(AttRef.Tag) Then Res.Add(AttRef.Tag, AttRef.TextString)
            Next
        End Sub)
        Return Res
    End Function

    ''' <summary>Writes the values into the attributes whose tag matches (case-insensitive).</summary>
    Public Sub SetAttributes(ByVal BlkRef As BlockReference, ByVal Values As Dictionary(Of String, String))
        SupExtDatabase.InTrn(BlkRef.Database, Sub(Trn)
            For Each AttOid As ObjectId In BlkRef.AttributeCollection
                If AttOid.IsErased Then Continue For
                Dim AttRef As AttributeReference = TryCast(Trn.GetObject(AttOid, OpenMode.ForRead), AttributeReference)
                If AttRef Is Nothing Then Continue For
                For Each Kvp As KeyValuePair(Of String, String) In Values
                    If String.Equals(Kvp.Key, AttRef.Tag, StringComparison.OrdinalIgnoreCase) Then
                        If Not AttRef.IsWriteEnabled Then AttRef.UpgradeOpen()
                        AttRef.TextString = If(Kvp.Value, "")
                        Exit For
                    End If
                Next
            Next
        End Sub)
    End Sub

End Module
