Imports System.IO
Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports CadApp = Bricscad.ApplicationServices.Application

''' <summary>Database helpers: active drawing, symbol tables, blocks, images.</summary>
Public Module SupExtDatabase

    ''' <summary>Database of the active document.</summary>
    Public Function ActDbs() As Database
        Dim Doc = CadApp.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Return HostApplicationServices.WorkingDatabase
        Return Doc.Database
    End Function

    ''' <summary>Returns the block definition Name, creating it when missing.</summary>
    Public Function BlockAdd(ByVal Dbs As Database, ByVal Name As String) As ObjectId
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim BlkTbl As BlockTable = Trn.GetObject(Dbs.BlockTableId, OpenMode.ForRead)
            Dim Res As ObjectId
            If BlkTbl.Has(Name) Then
                Res = BlkTbl(Name)
            Else
                BlkTbl.UpgradeOpen()
                Dim BlkRec As New BlockTableRecord
                BlkRec.Name = Name
                BlkRec.Origin = Point3d.Origin
                Res = BlkTbl.Add(BlkRec)
                Trn.AddNewlyCreatedDBObject(BlkRec, True)
            End If
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Attribute-definition tags of the block definition BlockName.</summary>
    Public Function BlockAttrTags(ByVal Dbs As Database, ByVal BlockName As String) As List(Of String)
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim Res As New List(Of String)
            Dim BlkRec As BlockTableRecord = BlockRecByName(Dbs, BlockName, OpenMode.ForRead)
            If BlkRec IsNot Nothing Then Res = SupExtBlockRec.TagList(BlkRec)
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Names of the block definitions, without layouts and anonymous blocks; xrefs and
    ''' xref-dependent blocks only when the flags ask for them.
    ''' </summary>
    Public Function BlockList(ByVal Dbs As Database, ByVal WithXrefs As Boolean, ByVal WithDependent As Boolean) As List(Of String)
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim Res As New List(Of String)
            Dim BlkTbl As BlockTable = Trn.GetObject(Dbs.BlockTableId, OpenMode.ForRead)
            For Each BlkOid As ObjectId In BlkTbl
                Dim BlkRec As BlockTableRecord = Trn.GetObject(BlkOid, OpenMode.ForRead)
                If BlkRec.IsLayout OrElse BlkRec.IsAnonymous OrElse BlkRec.Name.StartsWith("*") Then Continue For
                If BlkRec.IsFromExternalReference AndAlso Not WithXrefs Then Continue For
                If BlkRec.Name.Contains("|") AndAlso Not WithDependent Then Continue For
                Res.Add(BlkRec.Name)
            Next
            Res.Sort(StringComparer.OrdinalIgnoreCase)
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Opens block definition Name in Mode (Nothing when absent).</summary>
    Public Function BlockRecByName(ByVal Dbs As Database, ByVal Name As String, ByVal Mode As OpenMode) As BlockTableRecord
        Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
        If Trn Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NoActiveTransactions)
        Dim BlkTbl As BlockTable = Trn.GetObject(Dbs.BlockTableId, OpenMode.ForRead)
        If String.IsNullOrEmpty(Name) OrElse Not BlkTbl.Has(Name) Then Return Nothing
        Return Trn.GetObject(BlkTbl(Name), Mode)
    End Function

    ''' <summary>
    ''' Raster image definition of FileName in the image dictionary; created and loaded when
    ''' the file is not yet defined.
    ''' </summary>
    Public Function ImageLoad(ByVal Dbs As Database, ByVal FileName As String) As RasterImageDef
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim DicOid As ObjectId = RasterImageDef.GetImageDictionary(Dbs)
            If DicOid.IsNull Then DicOid = RasterImageDef.CreateImageDictionary(Dbs)
            Dim ImgDic As DBDictionary = Trn.GetObject(DicOid, OpenMode.ForRead)
            Dim BseKey As String = Path.GetFileNameWithoutExtension(FileName)
            If BseKey.Length = 0 Then BseKey = "Image"
            Dim Key As String = BseKey
            Dim Idx As Integer = 0
            Dim Res As RasterImageDef = Nothing
            Do While ImgDic.Contains(Key)
                Dim OldDef As RasterImageDef = TryCast(Trn.GetObject(ImgDic.GetAt(Key), OpenMode.ForWrite), RasterImageDef)
                If OldDef IsNot Nothing AndAlso String.Equals(OldDef.SourceFileName, FileName, StringComparison.OrdinalIgnoreCase) Then
                    Res = OldDef
                    Exit Do
                End If
                Idx += 1
                Key = BseKey & "_" & Idx.ToString
            Loop
            If Res Is Nothing Then
                Res = New RasterImageDef
                Res.SourceFileName = FileName
                ImgDic.UpgradeOpen()
                ImgDic.SetAt(Key, Res)
                Trn.AddNewlyCreatedDBObject(Res, True)
            End If
            Res.Load()
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Layer Name, created when missing; Aci >= 0 sets its colour, -1 leaves it.</summary>
    <Extension()>
    Public Function LayerAdd(ByVal Dbs As Database, ByVal Name As String, ByVal Aci As Integer) As ObjectId
        If String.IsNullOrEmpty(Name) OrElse Name.Trim.Length = 0 Then Return Dbs.LayerZero
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim LayTbl As LayerTable = Trn.GetObject(Dbs.LayerTableId, OpenMode.ForRead)
            Dim Res As ObjectId
            Dim LayRec As LayerTableRecord
            If LayTbl.Has(Name) Then
                Res = LayTbl(Name)
                If Aci >= 0 Then
                    LayRec = Trn.GetObject(Res, OpenMode.ForWrite)
                    LayRec.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(Aci))
                End If
            Else
                LayTbl.UpgradeOpen()
                LayRec = New LayerTableRecord
                LayRec.Name = Name
                If Aci >= 0 Then LayRec.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(Aci))
                Res = LayTbl.Add(LayRec)
                Trn.AddNewlyCreatedDBObject(LayRec, True)
            End If
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Names of the layers; xref-dependent ones only when WithDependent is True.</summary>
    Public Function LayerList(ByVal Dbs As Database, ByVal WithDependent As Boolean) As List(Of String)
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim Res As New List(Of String)
            Dim LayTbl As LayerTable = Trn.GetObject(Dbs.LayerTableId, OpenMode.ForRead)
            For Each LayOid As ObjectId In LayTbl
                Dim LayRec As LayerTableRecord = Trn.GetObject(LayOid, OpenMode.ForRead)
                If LayRec.Name.Contains("|") AndAlso Not WithDependent Then Continue For
                Res.Add(LayRec.Name)
            Next
            Res.Sort(StringComparer.OrdinalIgnoreCase)
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Linetype Name; loaded from acad.lin, or made plain, when missing.</summary>
    <Extension()>
    Public Function LtypeAdd(ByVal Dbs As Database, ByVal Name As String) As ObjectId
        If String.IsNullOrEmpty(Name) OrElse Name.Trim.Length = 0 Then Return Dbs.ByLayerLinetype
        Select Case Name.ToUpperInvariant
            Case "BYLAYER" : Return Dbs.ByLayerLinetype
            Case "BYBLOCK" : Return Dbs.ByBlockLinetype
            Case "CONTINUOUS" : Return Dbs.ContinuousLinetype
        End Select
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim LtpTbl As LinetypeTable = Trn.GetObject(Dbs.LinetypeTableId, OpenMode.ForRead)
            If Not LtpTbl.Has(Name) Then
                ' Late bound: the host may or may not offer LoadLineTypeFile.
                Try
                    CObj(Dbs).LoadLineTypeFile(Name, "acad.lin")
                Catch
                End Try
                LtpTbl = Trn.GetObject(Dbs.LinetypeTableId, OpenMode.ForRead)
            End If
            Dim Res As ObjectId
            If LtpTbl.Has(Name) Then
                Res = LtpTbl(Name)
            Else
                LtpTbl.UpgradeOpen()
                Dim LtpRec As New LinetypeTableRecord
                LtpRec.Name = Name
                LtpRec.AsciiDescription = Name
                Res = LtpTbl.Add(LtpRec)
                Trn.AddNewlyCreatedDBObject(LtpRec, True)
            End If
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Model space opened in Mode through the top transaction.</summary>
    Public Function ModelSpace(ByVal Dbs As Database, ByVal Mode As OpenMode) As BlockTableRecord
        Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
        If Trn Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NoActiveTransactions)
        Dim BlkTbl As BlockTable = Trn.GetObject(Dbs.BlockTableId, OpenMode.ForRead)
        Return Trn.GetObject(BlkTbl(BlockTableRecord.ModelSpace), Mode)
    End Function

    ''' <summary>Erases one object.</summary>
    Public Sub ObjectErase(ByVal Dbs As Database, ByVal Oid As ObjectId)
        If Oid.IsNull OrElse Oid.IsErased Then Return
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim Obj As DBObject = Trn.GetObject(Oid, OpenMode.ForWrite)
            Obj.Erase()
            If Own IsNot Nothing Then Own.Commit()
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Sub

    ''' <summary>Text styles, name to id; xref-dependent ones only when WithDependent is True.</summary>
    Public Function StyleDictionary(ByVal Dbs As Database, Optional ByVal WithDependent As Boolean = False) As Dictionary(Of String, ObjectId)
        Dim Own As Transaction = Nothing
        Dim Trn As Transaction = TopOrOwn(Dbs, Own)
        Try
            Dim Res As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
            Dim StyTbl As TextStyleTable = Trn.GetObject(Dbs.TextStyleTableId, OpenMode.ForRead)
            For Each StyOid As ObjectId In StyTbl
                Dim StyRec As TextStyleTableRecord = Trn.GetObject(StyOid, OpenMode.ForRead)
                ' Shape files have no name and are not text styles.
                If String.IsNullOrEmpty(StyRec.Name) Then Continue For
                If StyRec.Name.Contains("|") AndAlso Not WithDependent Then Continue For
                If Not Res.ContainsKey(StyRec.Name) Then Res.Add(StyRec.Name, StyOid)
            Next
            If Own IsNot Nothing Then Own.Commit()
            Return Res
        Finally
            If Own IsNot Nothing Then Own.Dispose()
        End Try
    End Function

    ''' <summary>Names of the text styles.</summary>
    Public Function StyleList(ByVal Dbs As Database, ByVal WithDependent As Boolean) As List(Of String)
        Dim Res As New List(Of String)(StyleDictionary(Dbs, WithDependent).Keys)
        Res.Sort(StringComparer.OrdinalIgnoreCase)
        Return Res
    End Function

    ' The top transaction of Dbs, or a new one handed back in Own for the caller to commit.
    Friend Function TopOrOwn(ByVal Dbs As Database, ByRef Own As Transaction) As Transaction
        Own = Nothing
        Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
        If Trn Is Nothing Then
            Own = Dbs.TransactionManager.StartTransaction()
            Trn = Own
        End If
        Return Trn
    End Function

End Module
