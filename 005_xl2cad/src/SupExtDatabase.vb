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
        Return InTrn(Dbs, Function(Trn)
            Dim BlkTbl As BlockTable = Trn.GetObject(Dbs.BlockTableId, OpenMode.ForRead)
            If BlkTbl.Has(Name) Then Return BlkTbl(Name)
            BlkTbl.UpgradeOpen()
            Dim BlkRec As New BlockTableRecord
            BlkRec.Name = Name
            BlkRec.Origin = Point3d.Origin
            Dim Res As ObjectId = BlkTbl.Add(BlkRec)
            Trn.AddNewlyCreatedDBObject(BlkRec, True)
            Return Res
        End Function)
    End Function

    ''' <summary>Attribute-definition tags of the block definition BlockName.</summary>
    Public Function BlockAttrTags(ByVal Dbs As Database, ByVal BlockName As String) As List(Of String)
        Return InTrn(Dbs, Function(Trn)
            Dim BlkRec As BlockTableRecord = BlockRecByName(Dbs, BlockName, OpenMode.ForRead)
            If BlkRec Is Nothing Then Return New List(Of String)
            Return SupExtBlockRec.TagList(BlkRec)
        End Function)
    End Function

    ''' <summary>
    ''' Names of the block definitions, without layouts and anonymous blocks; xrefs and
    ''' xref-dependent blocks only when the flags ask for them.
    ''' </summary>
    Public Function BlockList(ByVal Dbs As Database, ByVal WithXrefs As Boolean, ByVal WithDependent As Boolean) As List(Of String)
        Return RecordNames(Dbs, Dbs.BlockTableId, WithDependent, Function(Rec)
            Dim BlkRec As BlockTableRecord = Rec
            Return BlkRec.IsLayout OrElse BlkRec.IsAnonymous OrElse BlkRec.Name.StartsWith("*") OrElse
                   (BlkRec.IsFromExternalReference AndAlso Not WithXrefs)
        End Function)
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
        Return InTrn(Dbs, Function(Trn)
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
            Return Res
        End Function)
    End Function

    ''' <summary>Layer Name, created when missing; Aci >= 0 sets its colour, -1 leaves it.</summary>
    <Extension()>
    Public Function LayerAdd(ByVal Dbs As Database, ByVal Name As String, ByVal Aci As Integer) As ObjectId
        If String.IsNullOrEmpty(Name) OrElse Name.Trim.Length = 0 Then Return Dbs.LayerZero
        Return InTrn(Dbs, Function(Trn)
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
            Return Res
        End Function)
    End Function

    ''' <summary>Names of the layers; xref-dependent ones only when WithDependent is True.</summary>
    Public Function LayerList(ByVal Dbs As Database, ByVal WithDependent As Boolean) As List(Of String)
        Return RecordNames(Dbs, Dbs.LayerTableId, WithDependent, Function(Rec) False)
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
        Return InTrn(Dbs, Function(Trn)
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
            Return Res
        End Function)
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
        InTrn(Dbs, Sub(Trn) Trn.GetObject(Oid, OpenMode.ForWrite).Erase())
    End Sub

    ''' <summary>Text styles, name to id; xref-dependent ones only when WithDependent is True.</summary>
    Public Function StyleDictionary(ByVal Dbs As Database, Optional ByVal WithDependent As Boolean = False) As Dictionary(Of String, ObjectId)
        Dim Res As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        InTrn(Dbs, Sub(Trn)
            Dim StyTbl As TextStyleTable = Trn.GetObject(Dbs.TextStyleTableId, OpenMode.ForRead)
            For Each StyOid As ObjectId In StyTbl
                Dim StyRec As TextStyleTableRecord = Trn.GetObject(StyOid, OpenMode.ForRead)
                ' Shape files have no name and are not text styles.
                If String.IsNullOrEmpty(StyRec.Name) Then Continue For
                If StyRec.Name.Contains("|") AndAlso Not WithDependent Then Continue For
                If Not Res.ContainsKey(StyRec.Name) Then Res.Add(StyRec.Name, StyOid)
            Next
        End Sub)
        Return Res
    End Function

    ''' <summary>Names of the text styles.</summary>
    Public Function StyleList(ByVal Dbs As Database, ByVal WithDependent As Boolean) As List(Of String)
        Dim Res As New List(Of String)(StyleDictionary(Dbs, WithDependent).Keys)
        Res.Sort(StringComparer.OrdinalIgnoreCase)
        Return Res
    End Function

    ' Sorted names of the records of a symbol table but those Skip is True for; xref-dependent ones
    ' only when WithDependent is True.
    Private Function RecordNames(ByVal Dbs As Database, ByVal TblOid As ObjectId, ByVal WithDependent As Boolean,
                                 ByVal Skip As Func(Of SymbolTableRecord, Boolean)) As List(Of String)
        Dim Res As New List(Of String)
        InTrn(Dbs, Sub(Trn)
            For Each RecOid As ObjectId In CType(Trn.GetObject(TblOid, OpenMode.ForRead), SymbolTable)
                Dim Rec As SymbolTableRecord = Trn.GetObject(RecOid, OpenMode.ForRead)
                If Skip(Rec) OrElse (Rec.Name.Contains("|") AndAlso Not WithDependent) Then Continue For
                Res.Add(Rec.Name)
            Next
        End Sub)
        Res.Sort(StringComparer.OrdinalIgnoreCase)
        Return Res
    End Function

    ' Runs Work in the top transaction of Dbs, or in one of its own that it commits, and returns
    ' what Work returns.
    Friend Function InTrn(Of T)(ByVal Dbs As Database, ByVal Work As Func(Of Transaction, T)) As T
        Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
        If Trn IsNot Nothing Then Return Work(Trn)
        Using Own As Transaction = Dbs.TransactionManager.StartTransaction()
            InTrn = Work(Own)
            Own.Commit()
        End Using
    End Function

    ' The same for work that returns nothing.
    Friend Sub InTrn(ByVal Dbs As Database, ByVal Work As Action(Of Transaction))
        InTrn(Of Object)(Dbs, Function(Trn)
            Work(Trn)
            Return Nothing
        End Function)
    End Sub

End Module
