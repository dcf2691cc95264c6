' Stand-in for the CAD host's .NET API (Teigha.Runtime base classes, Teigha.DatabaseServices database,
' objects, ids and transactions); not the real product.
' The drawing lives in memory: a Database holds its live objects by handle. A transaction keeps a
' snapshot of each object it changes and puts the snapshots back when it is aborted.

Imports System.Reflection
Imports Teigha.Colors
Imports Teigha.Geometry

Namespace Teigha.Runtime

    ' Base of every API object; Dispose is harmless here.
    Public Class DisposableWrapper
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            DisposeCore()
        End Sub

        ' Subclasses that own something (a transaction) act on Dispose here.
        Protected Overridable Sub DisposeCore()
        End Sub
    End Class

    Public Class RXObject
        Inherits DisposableWrapper

        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

    ' Runtime class of an object; Name is the ObjectARX class name ("AcDbLine").
    Public Class RXClass
        Inherits RXObject

        Private ReadOnly mName As String

        Friend Sub New(name As String)
            mName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mName
        End Function
    End Class

End Namespace

Namespace Teigha.GraphicsInterface

    Public MustInherit Class Drawable
        Inherits Teigha.Runtime.RXObject
    End Class

    ' Font of a text style.
    Public Structure FontDescriptor
        Private mTypeFace As String
        Private mBold As Boolean
        Private mItalic As Boolean
        Private mCharacterSet As Integer
        Private mPitchAndFamily As Integer

        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            mTypeFace = typeFace
            mBold = bold
            mItalic = italic
            mCharacterSet = characterSet
            mPitchAndFamily = pitchAndFamily
        End Sub

        Public ReadOnly Property TypeFace As String
            Get
                Return If(mTypeFace, "")
            End Get
        End Property

        Public ReadOnly Property Bold As Boolean
            Get
                Return mBold
            End Get
        End Property

        Public ReadOnly Property Italic As Boolean
            Get
                Return mItalic
            End Get
        End Property

        Public ReadOnly Property CharacterSet As Integer
            Get
                Return mCharacterSet
            End Get
        End Property

        Public ReadOnly Property PitchAndFamily As Integer
            Get
                Return mPitchAndFamily
            End Get
        End Property
    End Structure

End Namespace

Namespace Teigha.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum DwgVersion
        AC1009 = 16
        AC1014 = 23
        AC1015 = 25
        AC1018 = 27
        AC1021 = 29
        AC1024 = 31
        AC1027 = 33
        AC1032 = 35
        Current = 35
        Newest = 35
        MC0To0 = 1
    End Enum

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Miles = 3
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    ' ----------------------------------------------------------------------------------------------
    ' Handle: the object's number in its drawing (hex in text).
    Public Structure Handle
        Private ReadOnly mValue As Long

        Public Sub New(value As Long)
            mValue = value
        End Sub

        Public ReadOnly Property Value As Long
            Get
                Return mValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mValue.ToString("X")
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Handle AndAlso DirectCast(obj, Handle).mValue = mValue
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mValue.GetHashCode()
        End Function

    End Structure

    ' ----------------------------------------------------------------------------------------------
    ' ObjectId: a database and a handle. OldIdPtr is a process-wide number given out on demand.
    Public Structure ObjectId
        Friend ReadOnly Db As Database
        Friend ReadOnly HandleValue As Long

        Private Shared ReadOnly PtrList As New List(Of ObjectId)
        Private Shared ReadOnly PtrMap As New Dictionary(Of ObjectId, Integer)

        Friend Sub New(db As Database, handle As Long)
            Me.Db = db
            HandleValue = handle
        End Sub

        Public Sub New(oldId As IntPtr)
            Dim n = oldId.ToInt64()
            SyncLock PtrList
                If n > 0 AndAlso n <= PtrList.Count Then
                    Me.Db = PtrList(CInt(n) - 1).Db
                    HandleValue = PtrList(CInt(n) - 1).HandleValue
                End If
            End SyncLock
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Db Is Nothing OrElse HandleValue = 0
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Not IsNull AndAlso Db.FindObject(HandleValue) IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                If IsNull Then Return False
                Dim obj = Db.FindObject(HandleValue)
                Return obj Is Nothing OrElse obj.IsErased
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property

        Public ReadOnly Property ObjectClass As Teigha.Runtime.RXClass
            Get
                If IsNull Then Return Nothing
                Dim obj = Db.FindObject(HandleValue)
                If obj Is Nothing Then Return Nothing
                Return New Teigha.Runtime.RXClass(obj.RxName)
            End Get
        End Property

        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                If IsNull Then Return IntPtr.Zero
                SyncLock PtrList
                    Dim n As Integer
                    If Not PtrMap.TryGetValue(Me, n) Then
                        PtrList.Add(Me)
                        n = PtrList.Count
                        PtrMap(Me) = n
                    End If
                    Return New IntPtr(n)
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property OldId As Long
            Get
                Return OldIdPtr.ToInt64()
            End Get
        End Property

        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function

        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function

        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayers As Boolean) As DBObject
            If IsNull Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NullObjectId)
            Dim tr = Db.TransactionManager.TopTransaction
            If tr IsNot Nothing Then Return tr.GetObject(Me, mode, openErased, forceOpenOnLockedLayers)
            ' No transaction: Teigha opens the object directly (open/close model; Dispose closes it).
            Dim obj = Db.FindObject(HandleValue)
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eUnknownHandle")
            If obj.mErased AndAlso Not openErased Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then obj.mWriteEnabled = True
            Return obj
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is ObjectId Then Return False
            Dim o = DirectCast(obj, ObjectId)
            If IsNull AndAlso o.IsNull Then Return True
            Return o.Db Is Db AndAlso o.HandleValue = HandleValue
        End Function

        Public Overloads Function Equals(other As ObjectId) As Boolean
            Return Equals(CObj(other))
        End Function

        Public Overrides Function GetHashCode() As Integer
            If IsNull Then Return 0
            Return HandleValue.GetHashCode() Xor System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Db)
        End Function

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Equals(b)
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a.Equals(b)
        End Operator

        ' "(n)" with n the OldId, as the real API prints it; New ObjectId(New IntPtr(n)) gives the id back.
        Public Overrides Function ToString() As String
            Return "(" & OldId.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    ' ----------------------------------------------------------------------------------------------
    Public Class ObjectIdCollection
        Inherits Teigha.Runtime.DisposableWrapper
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly mList As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub New(ids As ObjectId())
            If ids IsNot Nothing Then mList.AddRange(ids)
        End Sub

        Public Function Add(id As ObjectId) As Integer
            mList.Add(id)
            Return mList.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public Property Item(index As Integer) As ObjectId
            Get
                Return mList(index)
            End Get
            Set(value As ObjectId)
                mList(index) = value
            End Set
        End Property

        Public Function Contains(id As ObjectId) As Boolean
            Return mList.Contains(id)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return mList.GetEnumerator()
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Bounding box.
    Public Structure Extents3d
        Private mMin As Point3d
        Private mMax As Point3d
        Private mSet As Boolean

        Public Sub New(min As Point3d, max As Point3d)
            mMin = New Point3d(Math.Min(min.X, max.X), Math.Min(min.Y, max.Y), Math.Min(min.Z, max.Z))
            mMax = New Point3d(Math.Max(min.X, max.X), Math.Max(min.Y, max.Y), Math.Max(min.Z, max.Z))
            mSet = True
        End Sub

        Public ReadOnly Property MinPoint As Point3d
            Get
                Return mMin
            End Get
        End Property

        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return mMax
            End Get
        End Property

        Friend ReadOnly Property IsSet As Boolean
            Get
                Return mSet
            End Get
        End Property

        Public Sub AddPoint(pt As Point3d)
            If Not mSet Then
                mMin = pt
                mMax = pt
                mSet = True
            Else
                mMin = New Point3d(Math.Min(mMin.X, pt.X), Math.Min(mMin.Y, pt.Y), Math.Min(mMin.Z, pt.Z))
                mMax = New Point3d(Math.Max(mMax.X, pt.X), Math.Max(mMax.Y, pt.Y), Math.Max(mMax.Z, pt.Z))
            End If
        End Sub

        Public Sub AddExtents(ext As Extents3d)
            If Not ext.mSet AndAlso ext.mMin.Equals(ext.mMax) AndAlso ext.mMin.X = 0 AndAlso ext.mMin.Y = 0 AndAlso ext.mMin.Z = 0 Then Return
            AddPoint(ext.mMin)
            AddPoint(ext.mMax)
        End Sub

        Public Sub TransformBy(m As Matrix3d)
            Dim e As New Extents3d()
            For Each p In Corners()
                e.AddPoint(p.TransformBy(m))
            Next
            mMin = e.mMin
            mMax = e.mMax
            mSet = e.mSet
        End Sub

        Friend Function Corners() As Point3d()
            Return {New Point3d(mMin.X, mMin.Y, mMin.Z), New Point3d(mMax.X, mMin.Y, mMin.Z),
                    New Point3d(mMin.X, mMax.Y, mMin.Z), New Point3d(mMax.X, mMax.Y, mMin.Z),
                    New Point3d(mMin.X, mMin.Y, mMax.Z), New Point3d(mMax.X, mMin.Y, mMax.Z),
                    New Point3d(mMin.X, mMax.Y, mMax.Z), New Point3d(mMax.X, mMax.Y, mMax.Z)}
        End Function

        Public Overrides Function ToString() As String
            Return "(" & mMin.ToString() & "," & mMax.ToString() & ")"
        End Function
    End Structure

    ' ----------------------------------------------------------------------------------------------
    ' DBObject: base of everything stored in a drawing.
    Public MustInherit Class DBObject
        Inherits Teigha.GraphicsInterface.Drawable

        Friend mDb As Database
        Friend mHandle As Long
        Friend mOwner As ObjectId
        Friend mErased As Boolean
        Friend mWriteEnabled As Boolean
        Friend mExtDict As ObjectId
        ' XData by application, in order: each list starts with the 1001 app entry.
        Friend mXData As New List(Of List(Of TypedValue))

        ' ObjectARX class name ("AcDbLine"); ObjectId.ObjectClass.Name returns it.
        Friend Overridable ReadOnly Property RxName As String
            Get
                Return "AcDb" & Me.GetType().Name
            End Get
        End Property

        ' Makes an instance of a stand-in class through its parameterless constructor (Public or Friend).
        Friend Shared Function CreateByType(type As Type) As Object
            If type Is Nothing OrElse type.IsAbstract Then Return Nothing
            Dim ctor = type.GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing)
            If ctor Is Nothing Then Return Nothing
            Return ctor.Invoke(Nothing)
        End Function

        Public ReadOnly Property ObjectId As ObjectId
            Get
                If mDb Is Nothing Then Return ObjectId.Null
                Return New ObjectId(mDb, mHandle)
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(mHandle)
            End Get
        End Property

        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return mOwner
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return mDb
            End Get
        End Property

        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return mDb Is Nothing OrElse mWriteEnabled
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return mErased
            End Get
        End Property

        Public Sub UpgradeOpen()
            If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
            mWriteEnabled = True
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub

        Public Sub [Erase](eraseIt As Boolean)
            If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
            mErased = eraseIt
        End Sub

        ' --- xdata ---
        Public Property XData As ResultBuffer
            Get
                If mXData.Count = 0 Then Return Nothing
                Dim rb As New ResultBuffer()
                For Each grp In mXData
                    For Each tv In grp
                        rb.Add(tv)
                    Next
                Next
                Return rb
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
                Dim grp As List(Of TypedValue) = Nothing
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv In value.AsArray()
                    If tv.TypeCode = 1001 Then
                        grp = New List(Of TypedValue) From {tv}
                        groups.Add(grp)
                    ElseIf grp IsNot Nothing Then
                        grp.Add(tv)
                    End If
                Next
                For Each g In groups
                    Dim app = CStr(g(0).Value)
                    If mDb IsNot Nothing AndAlso Not mDb.IsRegApp(app) Then
                        Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eRegappIdNotFound: " & app)
                    End If
                    Dim at = FindXDataApp(app)
                    If g.Count = 1 Then
                        If at >= 0 Then mXData.RemoveAt(at)
                    ElseIf at >= 0 Then
                        mXData(at) = g
                    Else
                        mXData.Add(g)
                    End If
                Next
            End Set
        End Property

        Private Function FindXDataApp(app As String) As Integer
            For i = 0 To mXData.Count - 1
                If String.Equals(CStr(mXData(i)(0).Value), app, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim at = FindXDataApp(applicationName)
            If at < 0 Then Return Nothing
            Return New ResultBuffer(mXData(at).ToArray())
        End Function

        ' --- extension dictionary ---
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                If mExtDict.IsErased Then Return ObjectId.Null
                Return mExtDict
            End Get
        End Property

        Public Sub CreateExtensionDictionary()
            If mDb Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable)
            If Not ExtensionDictionary.IsNull Then Return
            mDb.TouchForWrite(Me)
            mExtDict = mDb.AddObject(New DBDictionary(), ObjectId)
        End Sub

        ' A copy outside any database, with the same fields.
        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(CreateByType(Me.GetType()), DBObject)
            Dim f As New DwgFiler(mDb)
            WriteFields(f)
            copy.ReadFields(f)
            For Each g In mXData
                copy.mXData.Add(New List(Of TypedValue)(g))
            Next
            Return copy
        End Function

        ' --- serialization hooks (drawing file, clone, transaction snapshots) ---
        Protected Friend Overridable Sub WriteFields(f As DwgFiler)
        End Sub

        Protected Friend Overridable Sub ReadFields(f As DwgFiler)
        End Sub

        ' Children listed by a container (block record entities, table records, dictionary entries);
        ' the drawing file reader adds an object whose owner does not list it yet.
        Friend Overridable Sub AttachChild(child As DBObject, key As String)
        End Sub

        Friend Overridable Function HasChild(id As ObjectId) As Boolean
            Return True
        End Function

        Public Overrides Function ToString() As String
            Return Me.GetType().FullName
        End Function
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Entity: an object drawn in a block record.
    Public MustInherit Class Entity
        Inherits DBObject

        Private mLayerName As String = "0"
        Private mLayerId As ObjectId
        Private mColor As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
        Private mLinetypeName As String = "ByLayer"
        Private mLinetypeId As ObjectId
        Private mLineWeight As LineWeight = LineWeight.ByLayer
        Private mTransparency As Transparency = New Transparency(TransparencyMethod.ByLayer)
        Private mVisible As Boolean = True
        Private mLinetypeScale As Double = 1.0

        ' DXF type name used by selection filters.
        Friend Overridable ReadOnly Property DxfName As String
            Get
                Return Me.GetType().Name.ToUpperInvariant()
            End Get
        End Property

        Public Property Layer As String
            Get
                Dim rec = If(mDb Is Nothing OrElse mLayerId.IsNull, Nothing, TryCast(mDb.FindObject(mLayerId.HandleValue), SymbolTableRecord))
                Return If(rec Is Nothing, mLayerName, rec.Name)
            End Get
            Set(value As String)
                mLayerName = value
                mLayerId = ObjectId.Null
                If mDb IsNot Nothing Then ResolveNames(False)
            End Set
        End Property

        Public Property LayerId As ObjectId
            Get
                If mLayerId.IsNull AndAlso mDb IsNot Nothing Then ResolveNames(False)
                Return mLayerId
            End Get
            Set(value As ObjectId)
                mLayerId = value
                Dim rec = If(value.IsNull, Nothing, TryCast(value.Db.FindObject(value.HandleValue), SymbolTableRecord))
                If rec IsNot Nothing Then mLayerName = rec.Name
            End Set
        End Property

        Public Property Linetype As String
            Get
                Dim rec = If(mDb Is Nothing OrElse mLinetypeId.IsNull, Nothing, TryCast(mDb.FindObject(mLinetypeId.HandleValue), SymbolTableRecord))
                Return If(rec Is Nothing, mLinetypeName, rec.Name)
            End Get
            Set(value As String)
                mLinetypeName = value
                mLinetypeId = ObjectId.Null
                If mDb IsNot Nothing Then ResolveNames(False)
            End Set
        End Property

        Public Property LinetypeId As ObjectId
            Get
                If mLinetypeId.IsNull AndAlso mDb IsNot Nothing Then ResolveNames(False)
                Return mLinetypeId
            End Get
            Set(value As ObjectId)
                mLinetypeId = value
                Dim rec = If(value.IsNull, Nothing, TryCast(value.Db.FindObject(value.HandleValue), SymbolTableRecord))
                If rec IsNot Nothing Then mLinetypeName = rec.Name
            End Set
        End Property

        ' Finds (or, when create is set, makes) the layer and linetype records named by this entity.
        Friend Overridable Sub ResolveNames(create As Boolean)
            If mDb Is Nothing Then Return
            If mLayerId.IsNull OrElse mLayerId.Db IsNot mDb Then
                Dim id = mDb.FindRecord(mDb.LayerTableId, mLayerName)
                If id.IsNull AndAlso create Then id = mDb.AddRecord(mDb.LayerTableId, New LayerTableRecord() With {.Name = mLayerName})
                If Not id.IsNull Then mLayerId = id
            End If
            If mLinetypeId.IsNull OrElse mLinetypeId.Db IsNot mDb Then
                Dim id = mDb.FindRecord(mDb.LinetypeTableId, mLinetypeName)
                If id.IsNull AndAlso create Then id = mDb.AddRecord(mDb.LinetypeTableId, New LinetypeTableRecord() With {.Name = mLinetypeName})
                If Not id.IsNull Then mLinetypeId = id
            End If
        End Sub

        Public Property Color As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                mColor = If(value, Color.FromColorIndex(ColorMethod.ByLayer, 256))
            End Set
        End Property

        Public Property ColorIndex As Integer
            Get
                Return mColor.ColorIndex
            End Get
            Set(value As Integer)
                If value = 256 Then
                    mColor = Color.FromColorIndex(ColorMethod.ByLayer, 256)
                ElseIf value = 0 Then
                    mColor = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                Else
                    mColor = Color.FromColorIndex(ColorMethod.ByAci, CShort(value))
                End If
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

        Public Property LinetypeScale As Double
            Get
                Return mLinetypeScale
            End Get
            Set(value As Double)
                mLinetypeScale = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
            End Set
        End Property

        Public Sub Highlight()
        End Sub

        Public Sub Unhighlight()
        End Sub

        ' Nothing is displayed here, so there is no graphics cache to refresh.
        Public Sub RecordGraphicsModified(setModified As Boolean)
        End Sub

        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(If(mDb, HostApplicationServices.WorkingDatabase))
        End Sub

        Public Sub SetDatabaseDefaults(db As Database)
            mColor = Color.FromColorIndex(ColorMethod.ByLayer, 256)
            mLineWeight = LineWeight.ByLayer
            mLinetypeScale = 1.0
            mTransparency = New Transparency(TransparencyMethod.ByLayer)
            mLinetypeName = "ByLayer"
            mLinetypeId = ObjectId.Null
            mLayerId = ObjectId.Null
            mLayerName = "0"
            If db IsNot Nothing Then
                If Not db.Clayer.IsNull Then LayerId = db.Clayer
                If Not db.ByLayerLinetype.IsNull Then LinetypeId = db.ByLayerLinetype
            End If
            SetDefaultsCore(db)
        End Sub

        ' Subclasses set their own defaults (text style) here.
        Protected Overridable Sub SetDefaultsCore(db As Database)
        End Sub

        Public Sub SetPropertiesFrom(entity As Entity)
            If entity Is Nothing Then Return
            mLayerName = entity.Layer
            mLayerId = entity.LayerId
            mLinetypeName = entity.Linetype
            mLinetypeId = entity.LinetypeId
            mColor = entity.mColor
            mLineWeight = entity.mLineWeight
            mTransparency = entity.mTransparency
            mVisible = entity.mVisible
            mLinetypeScale = entity.mLinetypeScale
        End Sub

        Public Sub TransformBy(transform As Matrix3d)
            If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
            TransformCore(transform)
        End Sub

        Protected Overridable Sub TransformCore(transform As Matrix3d)
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable)
        End Sub

        Public Function GetTransformedCopy(transform As Matrix3d) As Entity
            Dim copy = DirectCast(Clone(), Entity)
            copy.TransformCore(transform)
            Return copy
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return ComputeExtents()
            End Get
        End Property

        Protected Overridable Function ComputeExtents() As Extents3d
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidExtents)
        End Function

        ' Extents of a set of points (helper for subclasses).
        Friend Shared Function ExtentsOf(points As IEnumerable(Of Point3d)) As Extents3d
            Dim e As New Extents3d()
            For Each p In points
                e.AddPoint(p)
            Next
            If Not e.IsSet Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidExtents)
            Return e
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Layer", Layer)
            If Not mColor.IsByLayer Then f.Put("Color", mColor)
            If Not String.Equals(Linetype, "ByLayer", StringComparison.OrdinalIgnoreCase) Then f.Put("Linetype", Linetype)
            If mLineWeight <> LineWeight.ByLayer Then f.Put("LineWeight", CInt(mLineWeight))
            If Not mTransparency.IsByLayer Then f.Put("Transparency", mTransparency.ToString())
            If mLinetypeScale <> 1.0 Then f.Put("LinetypeScale", mLinetypeScale)
            If Not mVisible Then f.Put("Visible", False)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mLayerName = f.GetString("Layer", "0")
            mLayerId = ObjectId.Null
            mColor = If(f.Has("Color"), f.GetColor("Color"), Color.FromColorIndex(ColorMethod.ByLayer, 256))
            mLinetypeName = f.GetString("Linetype", "ByLayer")
            mLinetypeId = ObjectId.Null
            mLineWeight = CType(f.GetInt("LineWeight", CInt(LineWeight.ByLayer)), LineWeight)
            mTransparency = If(f.Has("Transparency"), Transparency.Parse(f.GetString("Transparency")), New Transparency(TransparencyMethod.ByLayer))
            mLinetypeScale = f.GetDouble("LinetypeScale", 1.0)
            mVisible = f.GetBool("Visible", True)
            If f.Database IsNot Nothing AndAlso mDb Is f.Database Then ResolveNames(f.CreateMissing)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' Curve: an entity with a start and an end (parameters run from StartParam to EndParam).
    Public MustInherit Class Curve
        Inherits Entity

        Public Overridable Property StartPoint As Point3d
            Get
                Return GetPointAtParameter(StartParam)
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public Overridable Property EndPoint As Point3d
            Get
                Return GetPointAtParameter(EndParam)
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public Overridable Property Closed As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Public Overridable ReadOnly Property IsPeriodic As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property

        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return 1
            End Get
        End Property

        Public Overridable ReadOnly Property Length As Double
            Get
                Return GetDistanceAtParameter(EndParam)
            End Get
        End Property

        Public Overridable ReadOnly Property Area As Double
            Get
                Return 0
            End Get
        End Property

        Public Overridable Property Normal As Vector3d
            Get
                Return Vector3d.ZAxis
            End Get
            Set(value As Vector3d)
            End Set
        End Property

        Public Overridable Function GetPointAtParameter(value As Double) As Point3d
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotImplementedYet)
        End Function

        Public Overridable Function GetDistanceAtParameter(value As Double) As Double
            Dim total = 0.0
            Const N As Integer = 256
            Dim prev = GetPointAtParameter(StartParam)
            For i = 1 To N
                Dim p = GetPointAtParameter(StartParam + (value - StartParam) * i / N)
                total += prev.DistanceTo(p)
                prev = p
            Next
            Return total
        End Function

        Public Overridable Sub ReverseCurve()
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotImplementedYet)
        End Sub
    End Class

    ' ----------------------------------------------------------------------------------------------
    ' One open transaction: objects it opened and the state they had before it changed them.
    Public Class Transaction
        Inherits Teigha.Runtime.RXObject

        Private ReadOnly mManager As TransactionManager
        Private ReadOnly mSnapshots As New Dictionary(Of DBObject, ObjectSnapshot)
        Private ReadOnly mNewObjects As New List(Of DBObject)
        Private ReadOnly mOpened As New HashSet(Of DBObject)
        Private mEnded As Boolean

        Friend Sub New(manager As TransactionManager)
            mManager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayers As Boolean) As DBObject
            If mEnded Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NoActiveTransactions)
            If id.IsNull Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NullObjectId)
            Dim obj = id.Db.FindObject(id.HandleValue)
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eUnknownHandle")
            If obj.mErased AndAlso Not openErased Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.WasErased)
            mOpened.Add(obj)
            If mode = OpenMode.ForWrite Then
                Snapshot(obj)
                obj.mWriteEnabled = True
            End If
            Return obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If obj Is Nothing Then Return
            If add Then
                If Not mNewObjects.Contains(obj) AndAlso Not FindOwnerOfNew(obj) Then mNewObjects.Add(obj)
                mOpened.Add(obj)
                obj.mWriteEnabled = True
            Else
                obj.mErased = True
            End If
        End Sub

        Private Function FindOwnerOfNew(obj As DBObject) As Boolean
            Dim t = mManager.FindNewIn(obj)
            Return t IsNot Nothing
        End Function

        ' Records obj's state the first time this transaction changes it.
        Friend Sub Snapshot(obj As DBObject)
            If mSnapshots.ContainsKey(obj) OrElse mNewObjects.Contains(obj) Then Return
            mSnapshots(obj) = New ObjectSnapshot(obj)
            mOpened.Add(obj)
        End Sub

        Friend Sub RegisterNew(obj As DBObject)
            If Not mNewObjects.Contains(obj) Then mNewObjects.Add(obj)
            mOpened.Add(obj)
        End Sub

        Friend Function HasNew(obj As DBObject) As Boolean
            Return mNewObjects.Contains(obj)
        End Function

        Public Sub Commit()
            If mEnded Then Return
            mEnded = True
            Dim outer = mManager.OuterOf(Me)
            If outer IsNot Nothing Then
                ' Changes become part of the enclosing transaction.
                For Each kv In mSnapshots
                    If Not outer.mSnapshots.ContainsKey(kv.Key) AndAlso Not outer.mNewObjects.Contains(kv.Key) Then outer.mSnapshots(kv.Key) = kv.Value
                Next
                For Each o In mNewObjects
                    outer.RegisterNew(o)
                Next
            End If
            CloseAll()
            mManager.Ended(Me)
        End Sub

        Public Sub Abort()
            If mEnded Then Return
            mEnded = True
            For Each kv In mSnapshots
                kv.Value.Restore(kv.Key)
            Next
            For Each o In mNewObjects
                If o.mDb IsNot Nothing Then o.mDb.RemoveObject(o)
                o.mErased = True
            Next
            CloseAll()
            mManager.Ended(Me)
        End Sub

        Private Sub CloseAll()
            For Each o In mOpened
                o.mWriteEnabled = False
            Next
            mOpened.Clear()
        End Sub

        Protected Overrides Sub DisposeCore()
            If Not mEnded Then Abort()
        End Sub
    End Class

    ' State of an object as the drawing file would hold it, put back on abort.
    Friend Class ObjectSnapshot
        Private ReadOnly mFields As DwgFiler
        Private ReadOnly mErased As Boolean
        Private ReadOnly mOwner As ObjectId
        Private ReadOnly mExtDict As ObjectId
        Private ReadOnly mXData As List(Of List(Of TypedValue))

        Friend Sub New(obj As DBObject)
            mFields = New DwgFiler(obj.mDb)
            obj.WriteFields(mFields)
            mErased = obj.mErased
            mOwner = obj.mOwner
            mExtDict = obj.mExtDict
            mXData = New List(Of List(Of TypedValue))
            For Each g In obj.mXData
                mXData.Add(New List(Of TypedValue)(g))
            Next
        End Sub

        Friend Sub Restore(obj As DBObject)
            ' Read into a fresh instance, then copy the subclass fields over, so nothing the
            ' transaction added to lists survives.
            Dim fresh = DirectCast(DBObject.CreateByType(obj.GetType()), DBObject)
            fresh.mDb = obj.mDb
            fresh.mHandle = obj.mHandle
            fresh.ReadFields(mFields)
            Dim t = obj.GetType()
            While t IsNot Nothing AndAlso t IsNot GetType(DBObject)
                For Each fi In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    fi.SetValue(obj, fi.GetValue(fresh))
                Next
                t = t.BaseType
            End While
            obj.mErased = mErased
            obj.mOwner = mOwner
            obj.mExtDict = mExtDict
            obj.mXData = New List(Of List(Of TypedValue))
            For Each g In mXData
                obj.mXData.Add(New List(Of TypedValue)(g))
            Next
        End Sub
    End Class

    Public Class TransactionManager
        Inherits Teigha.Runtime.RXObject

        Private ReadOnly mStack As New List(Of Transaction)

        Friend Sub New()
        End Sub

        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me)
            mStack.Add(tr)
            Return tr
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                If mStack.Count = 0 Then Return Nothing
                Return mStack(mStack.Count - 1)
            End Get
        End Property

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.GetObject(mode, openErased)
        End Function

        Friend Function OuterOf(tr As Transaction) As Transaction
            Dim i = mStack.IndexOf(tr)
            If i <= 0 Then Return Nothing
            Return mStack(i - 1)
        End Function

        Friend Function FindNewIn(obj As DBObject) As Transaction
            For Each t In mStack
                If t.HasNew(obj) Then Return t
            Next
            Return Nothing
        End Function

        Friend Sub Ended(tr As Transaction)
            mStack.Remove(tr)
        End Sub
    End Class


    ' ----------------------------------------------------------------------------------------------
    ' Database: the drawing, its live objects by handle, its tables and header values.
    Public Class Database
        Inherits Teigha.Runtime.RXObject

        Private mObjects As New SortedDictionary(Of Long, DBObject)
        Private mNextHandle As Long = &H20
        Private ReadOnly mTm As TransactionManager
        Private mFilename As String = ""

        Friend mBlockTable, mLayerTable, mLinetypeTable, mTextStyleTable, mRegAppTable, mDimStyleTable, mViewTable As ObjectId
        Friend mNod, mModelSpace, mLayerZero, mByBlock, mByLayer, mContinuous, mStandardStyle As ObjectId
        Friend mClayer, mTextstyle, mCeltype, mDimstyle As ObjectId
        Friend mFingerprint As String = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        Friend mVersionGuid As String = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        Friend mVersion As String = "AC1032"
        Friend mPlotStyleMode As Boolean = True
        Friend mInsunits As UnitsValue = UnitsValue.Millimeters
        Friend mHeader As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            Me.New(True, False)
        End Sub

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            mTm = New TransactionManager()
            If buildDefaultDrawing Then EnsureStandard()
        End Sub

        ' --- object store (used by the other stand-in files) ---

        ' Adds obj to this drawing, owned by ownerId; gives it a handle unless the reader set one.
        Friend Function AddObject(obj As DBObject, ownerId As ObjectId) As ObjectId
            If obj Is Nothing Then Throw New ArgumentNullException(NameOf(obj))
            If obj.mDb Is Me AndAlso mObjects.ContainsKey(obj.mHandle) Then
                obj.mOwner = ownerId
                Return obj.ObjectId
            End If
            If obj.mDb IsNot Nothing AndAlso obj.mDb IsNot Me Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.WrongObjectType, "eWrongDatabase")
            If Not ownerId.IsNull Then
                Dim owner = FindObject(ownerId.HandleValue)
                If owner IsNot Nothing Then TouchForWrite(owner)
            End If
            If obj.mHandle = 0 OrElse mObjects.ContainsKey(obj.mHandle) Then
                obj.mHandle = mNextHandle
            End If
            If obj.mHandle >= mNextHandle Then mNextHandle = obj.mHandle + 1
            obj.mDb = Me
            obj.mOwner = ownerId
            obj.mErased = False
            obj.mWriteEnabled = True
            mObjects(obj.mHandle) = obj
            Dim tr = mTm.TopTransaction
            If tr IsNot Nothing Then tr.RegisterNew(obj)
            Dim ent = TryCast(obj, Entity)
            If ent IsNot Nothing AndAlso Not mLayerTable.IsNull Then ent.ResolveNames(True)
            Return obj.ObjectId
        End Function

        ' Puts an object read from a file under its own handle (no transaction, no owner touch).
        Friend Sub PlaceObject(obj As DBObject, handle As Long)
            obj.mDb = Me
            obj.mHandle = handle
            mObjects(handle) = obj
            If handle >= mNextHandle Then mNextHandle = handle + 1
        End Sub

        Friend Function NewHandle() As Long
            Dim h = mNextHandle
            mNextHandle += 1
            Return h
        End Function

        Friend Function GetObjectById(id As ObjectId) As DBObject
            If id.IsNull OrElse id.Db IsNot Me Then Return Nothing
            Return FindObject(id.HandleValue)
        End Function

        Friend Function FindObject(handle As Long) As DBObject
            Dim obj As DBObject = Nothing
            mObjects.TryGetValue(handle, obj)
            Return obj
        End Function

        Friend Function IdOf(handle As Long) As ObjectId
            If handle = 0 Then Return ObjectId.Null
            Return New ObjectId(Me, handle)
        End Function

        Friend Sub RemoveObject(obj As DBObject)
            Dim cur As DBObject = Nothing
            If mObjects.TryGetValue(obj.mHandle, cur) AndAlso cur Is obj Then mObjects.Remove(obj.mHandle)
        End Sub

        ' All objects of the drawing (erased ones too; check IsErased), in handle order.
        Friend ReadOnly Property Objects As IEnumerable(Of DBObject)
            Get
                Return New List(Of DBObject)(mObjects.Values)
            End Get
        End Property

        ' The top transaction keeps obj's state before it is changed.
        Friend Sub TouchForWrite(obj As DBObject)
            Dim tr = mTm.TopTransaction
            If tr IsNot Nothing Then tr.Snapshot(obj)
        End Sub

        Friend Sub ClearAll()
            mObjects = New SortedDictionary(Of Long, DBObject)
            mNextHandle = &H20
            mBlockTable = Nothing : mLayerTable = Nothing : mLinetypeTable = Nothing : mTextStyleTable = Nothing
            mRegAppTable = Nothing : mDimStyleTable = Nothing : mViewTable = Nothing : mNod = Nothing
            mModelSpace = Nothing : mLayerZero = Nothing : mByBlock = Nothing
            mByLayer = Nothing : mContinuous = Nothing : mStandardStyle = Nothing
            mClayer = Nothing : mTextstyle = Nothing : mCeltype = Nothing : mDimstyle = Nothing
            mHeader.Clear()
        End Sub

        ' Record named name in a symbol table, or Null.
        Friend Function FindRecord(tableId As ObjectId, name As String) As ObjectId
            Dim tbl = TryCast(GetObjectById(tableId), SymbolTable)
            If tbl Is Nothing OrElse name Is Nothing Then Return ObjectId.Null
            Return tbl.Find(name)
        End Function

        Friend Function AddRecord(tableId As ObjectId, rec As SymbolTableRecord) As ObjectId
            Dim tbl = TryCast(GetObjectById(tableId), SymbolTable)
            If tbl Is Nothing Then Return ObjectId.Null
            Return tbl.Add(rec)
        End Function

        Friend Function IsRegApp(name As String) As Boolean
            Return Not FindRecord(mRegAppTable, name).IsNull
        End Function

        ' Creates every standard table, record and dictionary that is missing.
        Friend Sub EnsureStandard()
            mBlockTable = EnsureTable(Of BlockTable)(mBlockTable, 1)
            mLayerTable = EnsureTable(Of LayerTable)(mLayerTable, 2)
            mTextStyleTable = EnsureTable(Of TextStyleTable)(mTextStyleTable, 3)
            mLinetypeTable = EnsureTable(Of LinetypeTable)(mLinetypeTable, 5)
            mViewTable = EnsureTable(Of ViewTable)(mViewTable, 6)
            mRegAppTable = EnsureTable(Of RegAppTable)(mRegAppTable, 9)
            mDimStyleTable = EnsureTable(Of DimStyleTable)(mDimStyleTable, &HA)
            If mNod.IsNull AndAlso TypeOf FindObject(&HC) Is DBDictionary AndAlso FindObject(&HC).mOwner.IsNull Then mNod = IdOf(&HC)
            If mNod.IsNull Then mNod = PlaceNew(New DBDictionary(), If(FindObject(&HC) Is Nothing, &HC, 0))
            mByBlock = EnsureRecord(mLinetypeTable, "ByBlock", Function() New LinetypeTableRecord())
            mByLayer = EnsureRecord(mLinetypeTable, "ByLayer", Function() New LinetypeTableRecord())
            mContinuous = EnsureRecord(mLinetypeTable, "Continuous", Function() New LinetypeTableRecord() With {.AsciiDescription = "Solid line"})
            mLayerZero = EnsureRecord(mLayerTable, "0", Function() New LayerTableRecord())
            mStandardStyle = EnsureRecord(mTextStyleTable, "Standard", Function() New TextStyleTableRecord() With {.FileName = "txt"})
            EnsureRecord(mRegAppTable, "ACAD", Function() New RegAppTableRecord())
            EnsureRecord(mDimStyleTable, "Standard", Function() New DimStyleTableRecord())
            mModelSpace = EnsureRecord(mBlockTable, BlockTableRecord.ModelSpace, Function() New BlockTableRecord())
            EnsureRecord(mBlockTable, BlockTableRecord.PaperSpace, Function() New BlockTableRecord())
            If mClayer.IsNull OrElse FindObject(mClayer.HandleValue) Is Nothing Then mClayer = mLayerZero
            If mTextstyle.IsNull OrElse FindObject(mTextstyle.HandleValue) Is Nothing Then mTextstyle = mStandardStyle
            If mCeltype.IsNull OrElse FindObject(mCeltype.HandleValue) Is Nothing Then mCeltype = mByLayer
            If mDimstyle.IsNull OrElse FindObject(mDimstyle.HandleValue) Is Nothing Then mDimstyle = FindRecord(mDimStyleTable, "Standard")
            ' Plot style names: a dictionary in the named objects dictionary with the entry "Normal".
            Dim nod = DirectCast(FindObject(mNod.HandleValue), DBDictionary)
            If Not nod.Contains("ACAD_PLOTSTYLENAME") Then
                Dim ps As New DictionaryWithDefaultDictionary()
                nod.SetAtCore("ACAD_PLOTSTYLENAME", PlaceNew(ps, 0))
                ps.mOwner = mNod
                Dim normal As New Xrecord()
                ps.SetAtCore("Normal", PlaceNew(normal, 0))
                normal.mOwner = ps.ObjectId
                ps.DefaultId = normal.ObjectId
            End If
        End Sub

        ' Only the tables (the file reader needs them before the records are attached).
        Friend Sub EnsureStandardTablesOnly()
            mBlockTable = EnsureTable(Of BlockTable)(mBlockTable, 1)
            mLayerTable = EnsureTable(Of LayerTable)(mLayerTable, 2)
            mTextStyleTable = EnsureTable(Of TextStyleTable)(mTextStyleTable, 3)
            mLinetypeTable = EnsureTable(Of LinetypeTable)(mLinetypeTable, 5)
            mViewTable = EnsureTable(Of ViewTable)(mViewTable, 6)
            mRegAppTable = EnsureTable(Of RegAppTable)(mRegAppTable, 9)
            mDimStyleTable = EnsureTable(Of DimStyleTable)(mDimStyleTable, &HA)
        End Sub

        ' The table a record of this kind belongs in.
        Friend Function TableIdFor(rec As SymbolTableRecord) As ObjectId
            If TypeOf rec Is BlockTableRecord Then Return mBlockTable
            If TypeOf rec Is LayerTableRecord Then Return mLayerTable
            If TypeOf rec Is TextStyleTableRecord Then Return mTextStyleTable
            If TypeOf rec Is LinetypeTableRecord Then Return mLinetypeTable
            If TypeOf rec Is ViewTableRecord Then Return mViewTable
            If TypeOf rec Is RegAppTableRecord Then Return mRegAppTable
            If TypeOf rec Is DimStyleTableRecord Then Return mDimStyleTable
            Return ObjectId.Null
        End Function

        Private Function PlaceNew(obj As DBObject, handle As Long) As ObjectId
            PlaceObject(obj, If(handle = 0, NewHandle(), handle))
            Return obj.ObjectId
        End Function

        Private Function EnsureTable(Of T As SymbolTable)(current As ObjectId, handle As Long) As ObjectId
            If Not current.IsNull AndAlso FindObject(current.HandleValue) IsNot Nothing Then Return current
            For Each o In mObjects.Values
                If TypeOf o Is T AndAlso Not o.mErased Then Return o.ObjectId
            Next
            Dim tbl = DirectCast(DBObject.CreateByType(GetType(T)), DBObject)
            Return PlaceNew(tbl, If(FindObject(handle) Is Nothing, handle, 0))
        End Function

        Private Function EnsureRecord(tableId As ObjectId, name As String, make As Func(Of SymbolTableRecord)) As ObjectId
            Dim id = FindRecord(tableId, name)
            If Not id.IsNull Then Return id
            Dim rec = make()
            rec.Name = name
            Dim tbl = DirectCast(FindObject(tableId.HandleValue), SymbolTable)
            PlaceNew(rec, 0)
            rec.mOwner = tableId
            tbl.AttachChild(rec, Nothing)
            Return rec.ObjectId
        End Function

        ' --- public API ---
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTm
            End Get
        End Property

        Public ReadOnly Property Filename As String
            Get
                Return mFilename
            End Get
        End Property

        Friend Sub SetFilename(path As String)
            mFilename = If(path, "")
        End Sub

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return mBlockTable
            End Get
        End Property

        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return mLayerTable
            End Get
        End Property

        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return mLinetypeTable
            End Get
        End Property

        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return mTextStyleTable
            End Get
        End Property

        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return mRegAppTable
            End Get
        End Property

        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return mNod
            End Get
        End Property

        Public ReadOnly Property PlotStyleNameDictionaryId As ObjectId
            Get
                Dim nod = TryCast(GetObjectById(mNod), DBDictionary)
                If nod Is Nothing OrElse Not nod.Contains("ACAD_PLOTSTYLENAME") Then Return ObjectId.Null
                Return nod.GetAt("ACAD_PLOTSTYLENAME")
            End Get
        End Property

        Public ReadOnly Property LayerZero As ObjectId
            Get
                Return mLayerZero
            End Get
        End Property

        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return mContinuous
            End Get
        End Property

        Public ReadOnly Property ByLayerLinetype As ObjectId
            Get
                Return mByLayer
            End Get
        End Property

        Public ReadOnly Property ByBlockLinetype As ObjectId
            Get
                Return mByBlock
            End Get
        End Property

        Friend Function ModelSpaceId() As ObjectId
            Return mModelSpace
        End Function

        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return mModelSpace
            End Get
        End Property

        Public Property Clayer As ObjectId
            Get
                Return mClayer
            End Get
            Set(value As ObjectId)
                mClayer = value
            End Set
        End Property

        Public Property Textstyle As ObjectId
            Get
                Return mTextstyle
            End Get
            Set(value As ObjectId)
                mTextstyle = value
            End Set
        End Property

        Public Property Celtype As ObjectId
            Get
                Return mCeltype
            End Get
            Set(value As ObjectId)
                mCeltype = value
            End Set
        End Property

        Public ReadOnly Property PlotStyleMode As Boolean
            Get
                Return mPlotStyleMode
            End Get
        End Property

        Public Property FingerprintGuid As String
            Get
                Return mFingerprint
            End Get
            Set(value As String)
                mFingerprint = value
            End Set
        End Property

        Public ReadOnly Property OriginalFileVersion As DwgVersion
            Get
                Dim v As DwgVersion
                If [Enum].TryParse(mVersion, v) Then Return v
                Return DwgVersion.Current
            End Get
        End Property

        Public Property RetainOriginalThumbnailBitmap As Boolean

        ' A saved drawing carries a preview; here it is drawn from model space when none was set.
        Private mThumbnail As System.Drawing.Bitmap
        Public Property ThumbnailBitmap As System.Drawing.Bitmap
            Get
                If mThumbnail Is Nothing AndAlso Not mModelSpace.IsNull Then
                    Dim ms = TryCast(GetObjectById(mModelSpace), BlockTableRecord)
                    If ms IsNot Nothing Then Return ms.PreviewIcon
                End If
                Return mThumbnail
            End Get
            Set(value As System.Drawing.Bitmap)
                mThumbnail = value
            End Set
        End Property

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            If FindObject(objHandle.Value) IsNot Nothing Then Return New ObjectId(Me, objHandle.Value)
            If createIfNotFound AndAlso objHandle.Value <> 0 Then Return New ObjectId(Me, objHandle.Value)
            Return ObjectId.Null
        End Function

        ' --- files ---
        Public Sub ReadDwgFile(fileName As String, fileSharing As IO.FileShare, allowCPConversion As Boolean, password As String)
            DwgFile.Read(Me, fileName)
        End Sub

        Public Sub SaveAs(fileName As String, version As DwgVersion)
            SetSaveVersion(version)
            DwgFile.Write(Me, fileName)
        End Sub

        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As Object)
            SetSaveVersion(version)
            DwgFile.Write(Me, fileName)
        End Sub

        ' The file takes the format it is saved in ("AC1032" for Current).
        Private Sub SetSaveVersion(version As DwgVersion)
            For Each n As String In [Enum].GetNames(GetType(DwgVersion))
                If n.StartsWith("AC") AndAlso CType([Enum].Parse(GetType(DwgVersion), n), DwgVersion) = version Then mVersion = n : Exit Sub
            Next
        End Sub
    End Class

End Namespace
