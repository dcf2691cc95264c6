Imports Teigha.DatabaseServices

''' <summary>Attribute reference helpers.</summary>
Public Module SupExtAttributeRef

    ''' <summary>The block reference that owns the attribute, opened in Mode.</summary>
    Public Function ParentInsert(ByVal AttRef As AttributeReference, ByVal Mode As OpenMode) As BlockReference
        Dim Trn As Transaction = AttRef.Database.TransactionManager.TopTransaction
        If Trn Is Nothing Then Return TryCast(AttRef.OwnerId.GetObject(Mode), BlockReference)
        Return TryCast(Trn.GetObject(AttRef.OwnerId, Mode), BlockReference)
    End Function

End Module
