Imports Teigha.DatabaseServices

''' <summary>Block reference helpers: read and write attribute values by tag.</summary>
Public Module SupExtBlockRef

    ''' <summary>Attribute tag to text of a block reference (first one wins for a repeated tag).</summary>
    Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim Res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = SupExtDatabase.TopOrOwn(BlkRef.Database, Own)
        Try
            For Each AttOid As ObjectId In BlkRef.AttributeCollection
                If AttOid.IsErased Then Continue For
                Dim AttRef As AttributeReference = TryCast(Trn.GetObject(AttOid, OpenMode.ForRead), AttributeReference)
                If AttRef Is Nothing Then Continue For
                If Not Res.ContainsKey(AttRef.Tag) Then Res.Add(AttRef.Tag, AttRef.TextString)
            Next
            If Own IsNot Nothing Then Own.Commit()
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
        Return Res
    End Function

    ''' <summary>Writes the values into the attributes whose tag matches (case-insensitive).</summary>
    Public Sub SetAttributes(ByVal BlkRef As BlockReference, ByVal Values As Dictionary(Of String, String))
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = SupExtDatabase.TopOrOwn(BlkRef.Database, Own)
        Try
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
            If Own IsNot Nothing Then Own.Commit()
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Sub

End Module
