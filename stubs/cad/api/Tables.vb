' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices symbol tables and their records);
' not the real product.

Imports Bitmap = System.Drawing.Bitmap
Imports Graphics = System.Drawing.Graphics
Imports PointF = System.Drawing.PointF
Imports Pens = System.Drawing.Pens
Imports Teigha.Colors
Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' A table of named records (blocks, layers, linetypes, ...). For Each yields the record ids.
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend mRecords As New List(Of ObjectId)
        Private mIncludingErased As Boolean

        Friend Function Find(name As String) As ObjectId
            For Each id In mRecords
                Dim rec = TryCast(id.Db.FindObject(id.HandleValue), SymbolTableRecord)
                If rec IsNot Nothing AndAlso Not rec.IsErased AndAlso String.Equals(rec.Name, name, StringComparison.OrdinalIgnoreCase) Then Return id
            Next
            Return ObjectId.Null
        End Function

        Public Function Has(name As String) As Boolean
            Return Not Find(name).IsNull
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Find(name)
                If id.IsNull Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eKeyNotFound: " & name)
                Return id
            End Get
        End Property

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If value Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidInput)
            If mDb Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "table not in a database")
            If Has(value.Name) Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DuplicateKey, "eDuplicateRecordName: " & value.Name)
            Dim id = mDb.AddObject(value, ObjectId)
            If Not mRecords.Contains(id) Then mRecords.Add(id)
            Return id
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Dim list As New List(Of ObjectId)
            For Each id In mRecords
                If mIncludingErased OrElse Not id.IsErased Then list.Add(id)
            Next
            Return list.GetEnumerator()
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            If Not mRecords.Contains(child.ObjectId) Then mRecords.Add(child.ObjectId)
        End Sub

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mRecords.Contains(id)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For Each id In mRecords
                If Not id.IsErased Then f.Put("Record", id)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mRecords = New List(Of ObjectId)
            For Each t In f.GetAll("Record")
                Dim id = f.ParseId(t)
                If Not id.IsNull AndAlso Not mRecords.Contains(id) Then mRecords.Add(id)
            Next
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable

        ' The stand-in works IsUsed out whenever it is read, so there is no usage data to prepare.
        Public Sub GenerateUsageData()
        End Sub
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class TextStyleTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class DimStyleTable
        Inherits SymbolTable
    End Class

    Public Class ViewTable
        Inherits SymbolTable
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        Private mName As String = ""

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = If(value, "")
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Name", mName)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mName = f.GetString("Name", "")
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' A block: its entities (For Each yields their ids) and its properties.
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        Public Shared ReadOnly PaperSpace As String = "*Paper_Space"

        Friend mEntities As New List(Of ObjectId)
        Private mOrigin As Point3d
        Private mComments As String = ""
        Private mPathName As String = ""
        Private mIsXref As Boolean
        Private mIsOverlay As Boolean
        Private mExplodable As Boolean = True
        Private mUnits As UnitsValue = UnitsValue.Undefined

        Public Sub New()
        End Sub

        Public Function AppendEntity(entity As Entity) As ObjectId
            If entity Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidInput)
            If mDb Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "block not in a database")
            Dim id = mDb.AddObject(entity, ObjectId)
            If Not mEntities.Contains(id) Then mEntities.Add(id)
            Return id
        End Function

        Friend Function EntityIds(includeErased As Boolean) As List(Of ObjectId)
            Dim list As New List(Of ObjectId)
            For Each id In mEntities
                If includeErased OrElse Not id.IsErased Then list.Add(id)
            Next
            Return list
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return EntityIds(False).GetEnumerator()
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Property Origin As Point3d
            Get
                Return mOrigin
            End Get
            Set(value As Point3d)
                mOrigin = value
            End Set
        End Property

        Public Property Comments As String
            Get
                Return mComments
            End Get
            Set(value As String)
                mComments = If(value, "")
            End Set
        End Property

        Public Property PathName As String
            Get
                Return mPathName
            End Get
            Set(value As String)
                mPathName = If(value, "")
            End Set
        End Property

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property

        Public Property IsFromExternalReference As Boolean
            Get
                Return mIsXref
            End Get
            Friend Set(value As Boolean)
                mIsXref = value
            End Set
        End Property

        Public Property IsFromOverlayReference As Boolean
            Get
                Return mIsOverlay
            End Get
            Friend Set(value As Boolean)
                mIsOverlay = value
            End Set
        End Property

        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                For Each id In EntityIds(False)
                    If TypeOf id.Db.FindObject(id.HandleValue) Is AttributeDefinition Then Return True
                Next
                Return False
            End Get
        End Property

        ' Inserts of this block (in the whole drawing; nested ones included unless directOnly).
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim res As New ObjectIdCollection()
            If mDb Is Nothing Then Return res
            For Each o In mDb.Objects
                Dim br = TryCast(o, BlockReference)
                If br Is Nothing OrElse br.IsErased Then Continue For
                If br.BlockTableRecord = ObjectId Then res.Add(br.ObjectId)
            Next
            Return res
        End Function

        ' Id of the draw order table kept in the extension dictionary (made when missing).
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                If mDb Is Nothing Then Return ObjectId.Null
                If ExtensionDictionary.IsNull Then CreateExtensionDictionary()
                Dim dict = DirectCast(mDb.GetObjectById(ExtensionDictionary), DBDictionary)
                If dict.Contains("ACAD_SORTENTS") Then Return dict.GetAt("ACAD_SORTENTS")
                Dim t = System.Type.GetType("Teigha.DatabaseServices.DrawOrderTable")
                Dim dot = TryCast(CreateByType(t), DBObject)
                If dot Is Nothing Then Return ObjectId.Null
                Return dict.SetAt("ACAD_SORTENTS", dot)
            End Get
        End Property

        ' A 64 x 64 picture of the block's lines, polylines, arcs and circles (blank when it has none).
        Public ReadOnly Property PreviewIcon As Bitmap
            Get
                Dim bmp As New Bitmap(64, 64)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(System.Drawing.Color.White)
                    Dim paths As New List(Of Point3d())
                    For Each id In EntityIds(False)
                        Dim ent = TryCast(id.Db.FindObject(id.HandleValue), Curve)
                        If ent Is Nothing Then Continue For
                        If TypeOf ent Is Line Then
                            paths.Add({ent.StartPoint, ent.EndPoint})
                        ElseIf TypeOf ent Is Polyline OrElse TypeOf ent Is Arc OrElse TypeOf ent Is Circle Then
                            Dim pts As New List(Of Point3d)
                            Const N As Integer = 48
                            For i = 0 To N
                                pts.Add(ent.GetPointAtParameter(ent.StartParam + (ent.EndParam - ent.StartParam) * i / N))
                            Next
                            paths.Add(pts.ToArray())
                        End If
                    Next
                    If paths.Count > 0 Then
                        Dim minX = Double.MaxValue, minY = Double.MaxValue, maxX = Double.MinValue, maxY = Double.MinValue
                        For Each pth In paths
                            For Each p In pth
                                minX = Math.Min(minX, p.X) : minY = Math.Min(minY, p.Y)
                                maxX = Math.Max(maxX, p.X) : maxY = Math.Max(maxY, p.Y)
                            Next
                        Next
                        Dim size = Math.Max(maxX - minX, maxY - minY)
                        If size <= 0 Then size = 1
                        Dim sc = 56 / size
                        Dim ox = 32 - (minX + maxX) / 2 * sc, oy = 32 + (minY + maxY) / 2 * sc
                        For Each pth In paths
                            Dim pf(pth.Length - 1) As PointF
                            For i = 0 To pth.Length - 1
                                pf(i) = New PointF(CSng(ox + pth(i).X * sc), CSng(oy - pth(i).Y * sc))
                            Next
                            If pf.Length >= 2 Then g.DrawLines(Pens.Black, pf)
                        Next
                    End If
                End Using
                Return bmp
            End Get
        End Property

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            If TypeOf child Is Entity AndAlso Not mEntities.Contains(child.ObjectId) Then mEntities.Add(child.ObjectId)
        End Sub

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            Return mEntities.Contains(id)
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            If Not mOrigin.Equals(Point3d.Origin) Then f.Put("Origin", mOrigin)
            If mComments <> "" Then f.Put("Comments", mComments)
            If mPathName <> "" Then f.Put("PathName", mPathName)
            If mIsXref Then f.Put("IsFromExternalReference", True)
            If mIsOverlay Then f.Put("IsFromOverlayReference", True)
            If Not mExplodable Then f.Put("Explodable", False)
            If mUnits <> UnitsValue.Undefined Then f.Put("Units", mUnits)
            For Each id In mEntities
                If Not id.IsErased Then f.Put("Entity", id)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mOrigin = f.GetPoint3d("Origin")
            mComments = f.GetString("Comments", "")
            mPathName = f.GetString("PathName", "")
            mIsXref = f.GetBool("IsFromExternalReference", mPathName <> "")
            mIsOverlay = f.GetBool("IsFromOverlayReference", False)
            mExplodable = f.GetBool("Explodable", True)
            mUnits = CType(f.GetInt("Units", 0), UnitsValue)
            mEntities = New List(Of ObjectId)
            For Each t In f.GetAll("Entity")
                Dim id = f.ParseId(t)
                If Not id.IsNull AndAlso Not mEntities.Contains(id) Then mEntities.Add(id)
            Next
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Private mColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Private mDescription As String = ""
        Private mFrozen, mLocked, mOff, mHidden As Boolean
        Private mPlottable As Boolean = True
        Private mLinetype As ObjectId
        Private mLineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Private mPlotStyleName As String = "Normal"
        Private mPlotStyleNameId As ObjectId
        Private mTransparency As Transparency = New Transparency(CByte(255))
        Private mVpDefault As Boolean

        Public Sub New()
        End Sub

        Public Property Color As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                mColor = If(value, Color.FromColorIndex(ColorMethod.ByAci, 7))
            End Set
        End Property

        Public Property Description As String
            Get
                Return mDescription
            End Get
            Set(value As String)
                mDescription = If(value, "")
            End Set
        End Property

        Public Property IsFrozen As Boolean
            Get
                Return mFrozen
            End Get
            Set(value As Boolean)
                mFrozen = value
            End Set
        End Property

        Public Property IsLocked As Boolean
            Get
                Return mLocked
            End Get
            Set(value As Boolean)
                mLocked = value
            End Set
        End Property

        Public Property IsOff As Boolean
            Get
                Return mOff
            End Get
            Set(value As Boolean)
                mOff = value
            End Set
        End Property

        Public Property IsPlottable As Boolean
            Get
                Return mPlottable
            End Get
            Set(value As Boolean)
                mPlottable = value
            End Set
        End Property

        ' True when an entity of the drawing is on this layer (or it is layer 0 / the current layer).
        Public ReadOnly Property IsUsed As Boolean
            Get
                If mDb Is Nothing Then Return False
                If ObjectId = mDb.LayerZero OrElse ObjectId = mDb.Clayer Then Return True
                For Each o In mDb.Objects
                    Dim ent = TryCast(o, Entity)
                    If ent IsNot Nothing AndAlso Not ent.IsErased AndAlso ent.LayerId = ObjectId Then Return True
                Next
                Return False
            End Get
        End Property

        Public Property LinetypeObjectId As ObjectId
            Get
                If mLinetype.IsNull AndAlso mDb IsNot Nothing Then Return mDb.ContinuousLinetype
                Return mLinetype
            End Get
            Set(value As ObjectId)
                mLinetype = value
            End Set
        End Property

        Public Property LineWeight As LineWeight
            Get
                Return mLineWeight
            End Get
            Set(value As LineWeight)
                mLineWeight = value
            End Set
        End Property

        Public ReadOnly Property PlotStyleName As String
            Get
                If Not mPlotStyleNameId.IsNull AndAlso mDb IsNot Nothing Then
                    Dim dict = TryCast(mDb.GetObjectById(mDb.PlotStyleNameDictionaryId), DBDictionary)
                    If dict IsNot Nothing Then
                        Dim key = dict.KeyOf(mPlotStyleNameId)
                        If key IsNot Nothing Then Return key
                    End If
                End If
                Return mPlotStyleName
            End Get
        End Property

        Public Property PlotStyleNameId As ObjectId
            Get
                Return mPlotStyleNameId
            End Get
            Set(value As ObjectId)
                mPlotStyleNameId = value
                mPlotStyleName = PlotStyleName
            End Set
        End Property

        Public Property Transparency As Transparency
            Get
                Return mTransparency
            End Get
            Set(value As Transparency)
                mTransparency = value
            End Set
        End Property

        Public Property ViewportVisibilityDefault As Boolean
            Get
                Return mVpDefault
            End Get
            Set(value As Boolean)
                mVpDefault = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Color", mColor)
            If mDescription <> "" Then f.Put("Description", mDescription)
            If mFrozen Then f.Put("IsFrozen", True)
            If mLocked Then f.Put("IsLocked", True)
            If mOff Then f.Put("IsOff", True)
            If mHidden Then f.Put("IsHidden", True)
            If Not mPlottable Then f.Put("IsPlottable", False)
            If Not mLinetype.IsNull Then
                Dim lt = TryCast(mLinetype.Db.FindObject(mLinetype.HandleValue), SymbolTableRecord)
                If lt IsNot Nothing Then f.Put("Linetype", lt.Name)
            End If
            If mLineWeight <> LineWeight.ByLineWeightDefault Then f.Put("LineWeight", mLineWeight)
            f.Put("PlotStyleName", PlotStyleName)
            If Not mTransparency.IsByAlpha OrElse mTransparency.Alpha <> 255 Then f.Put("Transparency", mTransparency.ToString())
            If mVpDefault Then f.Put("ViewportVisibilityDefault", True)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mColor = If(f.Has("Color"), f.GetColor("Color"), Color.FromColorIndex(ColorMethod.ByAci, 7))
            mDescription = f.GetString("Description", "")
            mFrozen = f.GetBool("IsFrozen")
            mLocked = f.GetBool("IsLocked")
            mOff = f.GetBool("IsOff")
            mHidden = f.GetBool("IsHidden")
            mPlottable = f.GetBool("IsPlottable", True)
            mLinetype = ObjectId.Null
            mLinetypeName = f.GetString("Linetype", "")
            mLineWeight = CType(f.GetInt("LineWeight", CInt(LineWeight.ByLineWeightDefault)), LineWeight)
            mPlotStyleName = f.GetString("PlotStyleName", "Normal")
            mPlotStyleNameId = ObjectId.Null
            mTransparency = If(f.Has("Transparency"), Transparency.Parse(f.GetString("Transparency")), New Transparency(CByte(255)))
            mVpDefault = f.GetBool("ViewportVisibilityDefault")
            If f.Database IsNot Nothing AndAlso mDb Is f.Database AndAlso Not f.CreateMissing Then ResolveLinetype(False)
        End Sub

        Private mLinetypeName As String = ""

        ' Linetype named in the file; resolved (or made) once the linetype table exists.
        Friend Sub ResolveLinetype(create As Boolean)
            If mLinetypeName = "" OrElse mDb Is Nothing Then Return
            Dim id = mDb.FindRecord(mDb.LinetypeTableId, mLinetypeName)
            If id.IsNull AndAlso create AndAlso Not mDb.LinetypeTableId.IsNull Then id = mDb.AddRecord(mDb.LinetypeTableId, New LinetypeTableRecord() With {.Name = mLinetypeName})
            If Not id.IsNull Then mLinetype = id
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord

        Private mDescription As String = ""
        Private mPatternLength As Double
        Private mScaledToFit As Boolean

        Public Sub New()
        End Sub

        Public Property AsciiDescription As String
            Get
                Return mDescription
            End Get
            Set(value As String)
                mDescription = If(value, "")
            End Set
        End Property

        Public Property NumDashes As Integer

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            If mDescription <> "" Then f.Put("AsciiDescription", mDescription)
            If mPatternLength <> 0 Then f.Put("PatternLength", mPatternLength)
            If NumDashes <> 0 Then f.Put("NumDashes", NumDashes)
            If mScaledToFit Then f.Put("IsScaledToFit", True)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mDescription = f.GetString("AsciiDescription", "")
            mPatternLength = f.GetDouble("PatternLength", 0)
            NumDashes = f.GetInt("NumDashes", 0)
            mScaledToFit = f.GetBool("IsScaledToFit")
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord

        Private mTextSize As Double
        Private mFileName As String = ""
        Private mBigFont As String = ""
        Private mFont As New Teigha.GraphicsInterface.FontDescriptor("", False, False, 0, 0)
        Private mXScale As Double = 1.0
        Private mOblique As Double
        Private mVertical As Boolean
        Private mShapeFile As Boolean

        Public Sub New()
        End Sub

        Public Property FileName As String
            Get
                Return mFileName
            End Get
            Set(value As String)
                mFileName = If(value, "")
            End Set
        End Property

        Public Property Font As Teigha.GraphicsInterface.FontDescriptor
            Get
                Return mFont
            End Get
            Set(value As Teigha.GraphicsInterface.FontDescriptor)
                mFont = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            If mTextSize <> 0 Then f.Put("TextSize", mTextSize)
            If mFileName <> "" Then f.Put("FileName", mFileName)
            If mBigFont <> "" Then f.Put("BigFontFileName", mBigFont)
            If mFont.TypeFace <> "" Then
                f.Put("FontTypeFace", mFont.TypeFace)
                If mFont.Bold Then f.Put("FontBold", True)
                If mFont.Italic Then f.Put("FontItalic", True)
                If mFont.CharacterSet <> 0 Then f.Put("FontCharacterSet", mFont.CharacterSet)
                If mFont.PitchAndFamily <> 0 Then f.Put("FontPitchAndFamily", mFont.PitchAndFamily)
            End If
            If mXScale <> 1.0 Then f.Put("XScale", mXScale)
            If mOblique <> 0 Then f.Put("ObliquingAngle", mOblique)
            If mVertical Then f.Put("IsVertical", True)
            If mShapeFile Then f.Put("IsShapeFile", True)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mTextSize = f.GetDouble("TextSize", 0)
            mFileName = f.GetString("FileName", "")
            mBigFont = f.GetString("BigFontFileName", "")
            mFont = New Teigha.GraphicsInterface.FontDescriptor(f.GetString("FontTypeFace", ""), f.GetBool("FontBold"), f.GetBool("FontItalic"), f.GetInt("FontCharacterSet", 0), f.GetInt("FontPitchAndFamily", 0))
            mXScale = f.GetDouble("XScale", 1.0)
            mOblique = f.GetDouble("ObliquingAngle", 0)
            mVertical = f.GetBool("IsVertical")
            mShapeFile = f.GetBool("IsShapeFile")
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    Public Class RegAppTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
        End Sub
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
        End Sub
    End Class

    ' A named view; the editor's current view is one of these outside the database.
    Public Class ViewTableRecord
        Inherits SymbolTableRecord

        Private mCenter As Point2d
        Private mWidth As Double = 1
        Private mHeight As Double = 1
        Private mTarget As Point3d
        Private mDirection As Vector3d = Vector3d.ZAxis
        Private mTwist As Double

        Public Sub New()
        End Sub

        Public Property CenterPoint As Point2d
            Get
                Return mCenter
            End Get
            Set(value As Point2d)
                mCenter = value
            End Set
        End Property

        Public Property Width As Double
            Get
                Return mWidth
            End Get
            Set(value As Double)
                mWidth = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return mHeight
            End Get
            Set(value As Double)
                mHeight = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("CenterPoint", mCenter)
            f.Put("Width", mWidth)
            f.Put("Height", mHeight)
            f.Put("Target", mTarget)
            f.Put("ViewDirection", mDirection)
            If mTwist <> 0 Then f.Put("ViewTwist", mTwist)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mCenter = f.GetPoint2d("CenterPoint")
            mWidth = f.GetDouble("Width", 1)
            mHeight = f.GetDouble("Height", 1)
            mTarget = f.GetPoint3d("Target")
            mDirection = f.GetVector3d("ViewDirection", Vector3d.ZAxis)
            mTwist = f.GetDouble("ViewTwist", 0)
        End Sub
    End Class

End Namespace
