' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices: Hatch, raster images, draw order); not the real product.
' Further entity classes beside the basic ones; each writes its fields to the stand-in drawing file.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' Shared geometry and file helpers of the further entity classes.
    Friend Module MoreHelp

        ' Centre, radius and angles of the arc between two points with a bulge (bulge <> 0).
        Friend Sub BulgeArc(p1 As Point2d, p2 As Point2d, bulge As Double, ByRef cx As Double, ByRef cy As Double,
                            ByRef radius As Double, ByRef startAng As Double, ByRef sweep As Double)
            Dim Dx As Double = p2.X - p1.X, Dy As Double = p2.Y - p1.Y
            Dim Chord As Double = Math.Sqrt(Dx * Dx + Dy * Dy)
            sweep = 4.0 * Math.Atan(bulge)
            radius = Chord / (2.0 * Math.Abs(Math.Sin(sweep / 2.0)))
            ' Distance from the chord midpoint to the centre, signed to the left of p1->p2.
            Dim Sag As Double = Chord / 2.0 * (1.0 - bulge * bulge) / (2.0 * bulge)
            Dim Mx As Double = (p1.X + p2.X) / 2.0, My As Double = (p1.Y + p2.Y) / 2.0
            cx = Mx - Dy / Chord * Sag
            cy = My + Dx / Chord * Sag
            startAng = Math.Atan2(p1.Y - cy, p1.X - cx)
        End Sub

        ' Points of a (closed) loop of vertices with bulges: vertices plus the extreme points of each arc.
        Friend Function LoopPoints(pts As IList(Of Point2d), bulges As IList(Of Double), closed As Boolean, z As Double) As List(Of Point3d)
            Dim Res As New List(Of Point3d)
            Dim N As Integer = pts.Count
            For I As Integer = 0 To N - 1
                Res.Add(New Point3d(pts(I).X, pts(I).Y, z))
                If I = N - 1 AndAlso Not closed Then Exit For
                Dim B As Double = If(I < bulges.Count, bulges(I), 0.0)
                If B = 0.0 OrElse N < 2 Then Continue For
                Dim P2 As Point2d = pts((I + 1) Mod N)
                If P2.X = pts(I).X AndAlso P2.Y = pts(I).Y Then Continue For
                Dim Cx, Cy, R, A0, Sw As Double
                BulgeArc(pts(I), P2, B, Cx, Cy, R, A0, Sw)
                For Q As Integer = -4 To 4
                    Dim A As Double = Q * Math.PI / 2.0
                    ' Is angle A within the sweep from A0?
                    Dim T As Double = (A - A0) / Sw
                    Dim Rel As Double = If(Sw > 0, A - A0, A0 - A)
                    Rel = Rel Mod (2 * Math.PI)
                    If Rel < 0 Then Rel += 2 * Math.PI
                    If Rel <= Math.Abs(Sw) Then Res.Add(New Point3d(Cx + R * Math.Cos(A), Cy + R * Math.Sin(A), z))
                Next
            Next
            Return Res
        End Function

        ' Signed area of a closed loop with bulges (counter-clockwise positive).
        Friend Function LoopArea(pts As IList(Of Point2d), bulges As IList(Of Double)) As Double
            Dim N As Integer = pts.Count
            If N < 2 Then Return 0.0
            Dim Sum As Double = 0.0
            For I As Integer = 0 To N - 1
                Dim P1 As Point2d = pts(I), P2 As Point2d = pts((I + 1) Mod N)
                Sum += (P1.X * P2.Y - P2.X * P1.Y) / 2.0
                Dim B As Double = If(I < bulges.Count, bulges(I), 0.0)
                If B <> 0.0 AndAlso Not (P1.X = P2.X AndAlso P1.Y = P2.Y) Then
                    Dim Cx, Cy, R, A0, Sw As Double
                    BulgeArc(P1, P2, B, Cx, Cy, R, A0, Sw)
                    ' Circular segment between chord and arc, signed with the sweep.
                    Sum += R * R / 2.0 * (Sw - Math.Sin(Sw))
                End If
            Next
            Return Sum
        End Function

        ' Length of a loop with bulges.
        Friend Function LoopLength(pts As IList(Of Point2d), bulges As IList(Of Double), closed As Boolean) As Double
            Dim N As Integer = pts.Count
            Dim Sum As Double = 0.0
            Dim Last As Integer = If(closed, N - 1, N - 2)
            For I As Integer = 0 To Last
                Dim P1 As Point2d = pts(I), P2 As Point2d = pts((I + 1) Mod N)
                Dim Chord As Double = Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
                Dim B As Double = If(I < bulges.Count, bulges(I), 0.0)
                If B = 0.0 OrElse Chord = 0.0 Then
                    Sum += Chord
                Else
                    Dim Sw As Double = 4.0 * Math.Atan(B)
                    Sum += Math.Abs(Sw) * Chord / (2.0 * Math.Abs(Math.Sin(Sw / 2.0)))
                End If
            Next
            Return Sum
        End Function

        ' Distance along a loop with bulges from its start to a parameter.
        Friend Function LoopDistanceAt(pts As IList(Of Point2d), bulges As IList(Of Double), param As Double) As Double
            Dim N As Integer = pts.Count
            If N < 2 OrElse param <= 0 Then Return 0.0
            Dim Sum As Double = 0.0
            Dim I As Integer = 0
            While I < N AndAlso I + 1 <= param
                Sum += SegLength(pts(I), pts((I + 1) Mod N), If(I < bulges.Count, bulges(I), 0.0))
                I += 1
            End While
            If I < N AndAlso param > I Then Sum += (param - I) * SegLength(pts(I), pts((I + 1) Mod N), If(I < bulges.Count, bulges(I), 0.0))
            Return Sum
        End Function

        Friend Function SegLength(p1 As Point2d, p2 As Point2d, bulge As Double) As Double
            Dim Chord As Double = Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2)
            If bulge = 0.0 OrElse Chord = 0.0 Then Return Chord
            Dim Sw As Double = 4.0 * Math.Atan(bulge)
            Return Math.Abs(Sw) * Chord / (2.0 * Math.Abs(Math.Sin(Sw / 2.0)))
        End Function

        ' Distance along straight segments through points (closed: back to the first) to a parameter.
        Friend Function PathDistanceAt(pts As IList(Of Point3d), closed As Boolean, param As Double) As Double
            Dim N As Integer = pts.Count
            If N < 2 OrElse param <= 0 Then Return 0.0
            Dim Segs As Integer = If(closed, N, N - 1)
            Dim Sum As Double = 0.0
            Dim I As Integer = 0
            While I < Segs AndAlso I + 1 <= param
                Sum += pts(I).DistanceTo(pts((I + 1) Mod N))
                I += 1
            End While
            If I < Segs AndAlso param > I Then Sum += (param - I) * pts(I).DistanceTo(pts((I + 1) Mod N))
            Return Sum
        End Function

        ' Point of a loop at a parameter (whole numbers are vertices; bulged segments follow the arc).
        Friend Function LoopPointAt(pts As IList(Of Point2d), bulges As IList(Of Double), param As Double, z As Double) As Point3d
            Dim N As Integer = pts.Count
            If N = 0 Then Return New Point3d(0, 0, z)
            Dim I As Integer = CInt(Math.Floor(param))
            If I < 0 Then I = 0
            If I >= N Then I = N - 1
            Dim T As Double = param - I
            Dim P1 As Point2d = pts(I), P2 As Point2d = pts((I + 1) Mod N)
            Dim B As Double = If(I < bulges.Count, bulges(I), 0.0)
            If T <= 0.0 Then Return New Point3d(P1.X, P1.Y, z)
            If B = 0.0 OrElse (P1.X = P2.X AndAlso P1.Y = P2.Y) Then
                Return New Point3d(P1.X + (P2.X - P1.X) * T, P1.Y + (P2.Y - P1.Y) * T, z)
            End If
            Dim Cx, Cy, R, A0, Sw As Double
            BulgeArc(P1, P2, B, Cx, Cy, R, A0, Sw)
            Return New Point3d(Cx + R * Math.Cos(A0 + Sw * T), Cy + R * Math.Sin(A0 + Sw * T), z)
        End Function

        ' Even-odd test of a point against a polygon (bulges ignored).
        Friend Function InsideLoop(p As Point2d, pts As IList(Of Point2d)) As Boolean
            Dim Inside As Boolean = False
            Dim N As Integer = pts.Count
            Dim J As Integer = N - 1
            For I As Integer = 0 To N - 1
                If (pts(I).Y > p.Y) <> (pts(J).Y > p.Y) Then
                    Dim X As Double = pts(J).X + (p.Y - pts(J).Y) * (pts(I).X - pts(J).X) / (pts(I).Y - pts(J).Y)
                    If p.X < X Then Inside = Not Inside
                End If
                J = I
            Next
            Return Inside
        End Function

        ' Free text goes to the file as is (the filer escapes line breaks and end spaces).
        Friend Function Quote(s As String) As String
            Return If(s, "")
        End Function

        Friend Function Unquote(s As String) As String
            Return If(s, "")
        End Function

        ' A list of ids written with repeated Put(key, id).
        Friend Function ReadIdList(f As DwgFiler, key As String) As List(Of ObjectId)
            Dim Res As New List(Of ObjectId)
            For Each S As String In f.GetAll(key)
                Dim Id As ObjectId = f.ParseId(S)
                If Not Id.IsNull Then Res.Add(Id)
            Next
            Return Res
        End Function

        Friend Function Num(s As String) As Double
            Return Double.Parse(s.Trim(), Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Function Txt(d As Double) As String
            Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
        End Function

        ' Uniform scale and mirror flag of a transform, taken from its X and Y unit vectors.
        Friend Function ScaleOf(m As Matrix3d) As Double
            Return Vector3d.XAxis.TransformBy(m).Length
        End Function

        Friend Function Mirrors(m As Matrix3d) As Boolean
            Dim Xv As Vector3d = Vector3d.XAxis.TransformBy(m)
            Dim Yv As Vector3d = Vector3d.YAxis.TransformBy(m)
            Return Xv.X * Yv.Y - Xv.Y * Yv.X < 0
        End Function

        Friend Function AngleOfX(m As Matrix3d) As Double
            Dim Xv As Vector3d = Vector3d.XAxis.TransformBy(m)
            Return Math.Atan2(Xv.Y, Xv.X)
        End Function

        ' Object of an id in its database, or Nothing.
        Friend Function ObjOf(id As ObjectId) As DBObject
            If id.IsNull OrElse id.Database Is Nothing Then Return Nothing
            Return id.Database.GetObjectById(id)
        End Function

    End Module

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
        NotClosed = 32
        SelfIntersecting = 64
        TextIsland = 128
        Duplicate = 256
    End Enum

    Public Enum HatchStyle
        Normal = 0
        Outer = 1
        Ignore = 2
    End Enum

    ' Hatch: pattern settings plus boundary loops in the XY plane at Elevation.
    Public Class Hatch
        Inherits Entity

        Private Class LoopData
            Public LoopType As HatchLoopTypes
            Public Pts As New List(Of Point2d)
            Public Bulges As New List(Of Double)
        End Class

        Private mLoops As New List(Of LoopData)
        Private mPatternName As String = "SOLID"
        Private mPatternType As HatchPatternType = HatchPatternType.PreDefined
        Private mPatternScale As Double = 1.0
        Private mPatternAngle As Double = 0.0
        Private mPatternSpace As Double = 1.0
        Private mPatternDouble As Boolean = False
        Private mAssociative As Boolean = False
        Private mStyle As HatchStyle = HatchStyle.Normal
        Private mElevation As Double = 0.0

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbHatch"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "HATCH"
            End Get
        End Property

        Public Sub SetHatchPattern(patternType As HatchPatternType, patternName As String)
            mPatternType = patternType
            mPatternName = If(patternName, "")
        End Sub

        Public ReadOnly Property IsSolidFill As Boolean
            Get
                Return String.Equals(mPatternName, "SOLID", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public Property PatternScale As Double
            Get
                Return mPatternScale
            End Get
            Set(value As Double)
                mPatternScale = value
            End Set
        End Property

        Public Property PatternAngle As Double
            Get
                Return mPatternAngle
            End Get
            Set(value As Double)
                mPatternAngle = value
            End Set
        End Property

        Public Property PatternSpace As Double
            Get
                Return mPatternSpace
            End Get
            Set(value As Double)
                mPatternSpace = value
            End Set
        End Property

        Public Property PatternDouble As Boolean
            Get
                Return mPatternDouble
            End Get
            Set(value As Boolean)
                mPatternDouble = value
            End Set
        End Property

        Public Property Associative As Boolean
            Get
                Return mAssociative
            End Get
            Set(value As Boolean)
                mAssociative = value
            End Set
        End Property

        Public Property Elevation As Double
            Get
                Return mElevation
            End Get
            Set(value As Double)
                mElevation = value
            End Set
        End Property

        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return mLoops.Count
            End Get
        End Property

        ' Loop from vertices and bulges (bulges may be Nothing or shorter than the vertices).
        Public Sub AppendLoop(loopType As HatchLoopTypes, vertices As IEnumerable(Of Point2d), bulges As IEnumerable(Of Double))
            Dim L As New LoopData With {.LoopType = loopType}
            If vertices IsNot Nothing Then L.Pts.AddRange(vertices)
            If bulges IsNot Nothing Then L.Bulges.AddRange(bulges)
            While L.Bulges.Count < L.Pts.Count : L.Bulges.Add(0.0) : End While
            ' A repeated closing vertex is dropped; the loop is closed anyway.
            If L.Pts.Count > 2 AndAlso L.Pts(0).X = L.Pts(L.Pts.Count - 1).X AndAlso L.Pts(0).Y = L.Pts(L.Pts.Count - 1).Y Then
                L.Pts.RemoveAt(L.Pts.Count - 1)
                L.Bulges.RemoveAt(L.Bulges.Count - 1)
            End If
            mLoops.Add(L)
        End Sub

        ' The stand-in draws nothing, so there is nothing to evaluate.
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub

        ' Net area: loops nested an odd number of times are holes.
        Public ReadOnly Property Area As Double
            Get
                Dim Sum As Double = 0.0
                For I As Integer = 0 To mLoops.Count - 1
                    Dim Depth As Integer = 0
                    If mLoops(I).Pts.Count = 0 Then Continue For
                    For J As Integer = 0 To mLoops.Count - 1
                        If J <> I AndAlso InsideLoop(mLoops(I).Pts(0), mLoops(J).Pts) Then Depth += 1
                    Next
                    Dim A As Double = Math.Abs(LoopArea(mLoops(I).Pts, mLoops(I).Bulges))
                    If Depth Mod 2 = 0 Then Sum += A Else Sum -= A
                Next
                Return Math.Abs(Sum)
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim All As New List(Of Point3d)
            For Each L As LoopData In mLoops
                All.AddRange(LoopPoints(L.Pts, L.Bulges, True, mElevation))
            Next
            Return ExtentsOf(All)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            Dim Flip As Boolean = Mirrors(m)
            Dim NewZ As Double = mElevation
            For Each L As LoopData In mLoops
                For I As Integer = 0 To L.Pts.Count - 1
                    Dim P As Point3d = New Point3d(L.Pts(I).X, L.Pts(I).Y, mElevation).TransformBy(m)
                    L.Pts(I) = New Point2d(P.X, P.Y)
                    NewZ = P.Z
                    If Flip Then L.Bulges(I) = -L.Bulges(I)
                Next
            Next
            mElevation = NewZ
            mPatternScale *= ScaleOf(m)
            mPatternAngle += AngleOfX(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("PatternName", mPatternName)
            f.Put("PatternType", mPatternType)
            f.Put("PatternScale", mPatternScale)
            f.Put("PatternAngle", mPatternAngle)
            f.Put("PatternSpace", mPatternSpace)
            f.Put("PatternDouble", mPatternDouble)
            f.Put("Associative", mAssociative)
            f.Put("HatchStyle", mStyle)
            f.Put("Elevation", mElevation)
            ' One line per loop: type, then x,y,bulge triples separated by ";".
            For Each L As LoopData In mLoops
                Dim Parts As New List(Of String)
                Parts.Add(CInt(L.LoopType).ToString())
                For I As Integer = 0 To L.Pts.Count - 1
                    Parts.Add(Txt(L.Pts(I).X) & "," & Txt(L.Pts(I).Y) & "," & Txt(L.Bulges(I)))
                Next
                f.Put("Loop", String.Join(";", Parts))
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPatternName = f.GetString("PatternName", "SOLID")
            mPatternType = CType(EnumValue(GetType(HatchPatternType), f.GetString("PatternType", "PreDefined")), HatchPatternType)
            mPatternScale = f.GetDouble("PatternScale", 1.0)
            mPatternAngle = f.GetDouble("PatternAngle", 0.0)
            mPatternSpace = f.GetDouble("PatternSpace", 1.0)
            mPatternDouble = f.GetBool("PatternDouble", False)
            mAssociative = f.GetBool("Associative", False)
            mStyle = CType(EnumValue(GetType(HatchStyle), f.GetString("HatchStyle", "Normal")), HatchStyle)
            mElevation = f.GetDouble("Elevation", 0.0)
            mLoops = New List(Of LoopData)
            For Each S As String In f.GetAll("Loop")
                Dim Parts() As String = S.Split(";"c)
                Dim L As New LoopData With {.LoopType = CType(CInt(Parts(0).Trim()), HatchLoopTypes)}
                For I As Integer = 1 To Parts.Length - 1
                    Dim V() As String = Parts(I).Split(","c)
                    If V.Length < 2 Then Continue For
                    L.Pts.Add(New Point2d(Num(V(0)), Num(V(1))))
                    L.Bulges.Add(If(V.Length > 2, Num(V(2)), 0.0))
                Next
                mLoops.Add(L)
            Next
        End Sub

        ' Enum written by name or number.
        Friend Shared Function EnumValue(t As Type, s As String) As Object
            s = s.Trim()
            Dim N As Integer
            If Integer.TryParse(s, N) Then Return [Enum].ToObject(t, N)
            Return [Enum].Parse(t, s, True)
        End Function
    End Class

    Public Enum ImageDisplayOptions
        Show = 1
        ShowUnAligned = 2
        Clip = 4
        Transparent = 8
    End Enum

    ' Raster image definition: the image file an image entity shows, kept in ACAD_IMAGE_DICT.
    Public Class RasterImageDef
        Inherits DBObject

        Private mSource As String = ""
        Private mLoaded As Boolean = False
        Private mWidth As Double = 0.0
        Private mHeight As Double = 0.0
        Private mResX As Double = 0.0
        Private mResY As Double = 0.0

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRasterImageDef"
            End Get
        End Property

        Public Property SourceFileName As String
            Get
                Return mSource
            End Get
            Set(value As String)
                mSource = If(value, "")
            End Set
        End Property

        ' The file found for the source name: as given, else beside the drawing.
        Public ReadOnly Property ActiveFileName As String
            Get
                If mSource = "" Then Return ""
                Try
                    If IO.File.Exists(mSource) Then Return IO.Path.GetFullPath(mSource)
                    If Database IsNot Nothing AndAlso Not String.IsNullOrEmpty(Database.Filename) Then
                        Dim Dir As String = IO.Path.GetDirectoryName(Database.Filename)
                        Dim Cand As String = IO.Path.Combine(Dir, mSource.TrimStart("."c, "\"c, "/"c))
                        If IO.File.Exists(Cand) Then Return IO.Path.GetFullPath(Cand)
                        Cand = IO.Path.Combine(Dir, IO.Path.GetFileName(mSource.Replace("\", "/")))
                        If IO.File.Exists(Cand) Then Return IO.Path.GetFullPath(Cand)
                    End If
                Catch
                End Try
                Return mSource
            End Get
        End Property

        ' Reads the pixel size and resolution from the file when it exists; otherwise stays unloaded.
        Public Sub Load()
            Dim Fil As String = ActiveFileName
            mLoaded = False
            If Fil = "" OrElse Not IO.File.Exists(Fil) Then Exit Sub
            Try
                Using Ms As New IO.MemoryStream(IO.File.ReadAllBytes(Fil))
                    Using Img As System.Drawing.Image = System.Drawing.Image.FromStream(Ms)
                        mWidth = Img.Width
                        mHeight = Img.Height
                        mResX = If(Img.HorizontalResolution > 0, 25.4 / Img.HorizontalResolution, 0.0)
                        mResY = If(Img.VerticalResolution > 0, 25.4 / Img.VerticalResolution, 0.0)
                    End Using
                End Using
                mLoaded = True
            Catch
                mLoaded = False
            End Try
        End Sub

        Public Sub Unload(modifyDatabase As Boolean)
            mLoaded = False
        End Sub

        Public ReadOnly Property Size As Vector2d
            Get
                Return New Vector2d(mWidth, mHeight)
            End Get
        End Property

        Public Shared Function GetImageDictionary(db As Database) As ObjectId
            Dim Nod As DBDictionary = TryCast(db.GetObjectById(db.NamedObjectsDictionaryId), DBDictionary)
            If Nod Is Nothing OrElse Not Nod.Contains("ACAD_IMAGE_DICT") Then Return ObjectId.Null
            Return Nod.GetAt("ACAD_IMAGE_DICT")
        End Function

        Public Shared Function CreateImageDictionary(db As Database) As ObjectId
            Dim Id As ObjectId = GetImageDictionary(db)
            If Not Id.IsNull Then Return Id
            Dim Nod As DBDictionary = DirectCast(db.GetObjectById(db.NamedObjectsDictionaryId), DBDictionary)
            Return Nod.SetAt("ACAD_IMAGE_DICT", New DBDictionary())
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("SourceFileName", Quote(mSource))
            f.Put("Loaded", mLoaded)
            f.Put("SizeX", mWidth)
            f.Put("SizeY", mHeight)
            f.Put("ResolutionX", mResX)
            f.Put("ResolutionY", mResY)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mSource = Unquote(f.GetString("SourceFileName", ""))
            mLoaded = f.GetBool("Loaded", False)
            mWidth = f.GetDouble("SizeX", 0.0)
            mHeight = f.GetDouble("SizeY", 0.0)
            mResX = f.GetDouble("ResolutionX", 0.0)
            mResY = f.GetDouble("ResolutionY", 0.0)
        End Sub
    End Class

    ' Links an image entity to its definition; the stand-in only keeps its owner.
    Public Class RasterImageDefReactor
        Inherits DBObject

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRasterImageDefReactor"
            End Get
        End Property
    End Class

    ' Raster image entity: a picture placed by its orientation (origin, width vector, height vector).
    Public Class RasterImage
        Inherits Entity

        Private mDefId As ObjectId = ObjectId.Null
        Private mOrigin As Point3d = New Point3d(0, 0, 0)
        Private mU As Vector3d = New Vector3d(1, 0, 0)
        Private mV As Vector3d = New Vector3d(0, 1, 0)
        Private mShow As Boolean = True
        Private mTransparent As Boolean = False
        Private mOptions As ImageDisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.Clip

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbRasterImage"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "IMAGE"
            End Get
        End Property

        Public Property ImageDefId As ObjectId
            Get
                Return mDefId
            End Get
            Set(value As ObjectId)
                mDefId = value
            End Set
        End Property

        Public Sub AssociateRasterDef(imageDef As RasterImageDef)
            mDefId = If(imageDef Is Nothing, ObjectId.Null, imageDef.ObjectId)
        End Sub

        Public Property Orientation As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(mOrigin, mU, mV)
            End Get
            Set(value As CoordinateSystem3d)
                mOrigin = value.Origin
                mU = value.Xaxis
                mV = value.Yaxis
            End Set
        End Property

        ' Angle of the width vector in the XY plane; setting it keeps width and height.
        Public Property Rotation As Double
            Get
                Dim A As Double = Math.Atan2(mU.Y, mU.X)
                If A < 0 Then A += 2 * Math.PI
                Return A
            End Get
            Set(value As Double)
                Dim W As Double = mU.Length, H As Double = mV.Length
                mU = New Vector3d(W * Math.Cos(value), W * Math.Sin(value), 0)
                mV = New Vector3d(-H * Math.Sin(value), H * Math.Cos(value), 0)
            End Set
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return mU.Length
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return mV.Length
            End Get
        End Property

        Public Property ShowImage As Boolean
            Get
                Return mShow
            End Get
            Set(value As Boolean)
                mShow = value
            End Set
        End Property

        Public Property ImageTransparency As Boolean
            Get
                Return mTransparent
            End Get
            Set(value As Boolean)
                mTransparent = value
            End Set
        End Property

        ' Corners counter-clockwise from the origin.
        Friend Function Corners() As List(Of Point3d)
            Return New List(Of Point3d) From {mOrigin, mOrigin + mU, mOrigin + mU + mV, mOrigin + mV}
        End Function

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(Corners())
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            mOrigin = mOrigin.TransformBy(m)
            mU = mU.TransformBy(m)
            mV = mV.TransformBy(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("ImageDefId", mDefId)
            f.Put("Origin", mOrigin)
            f.Put("WidthVector", mU)
            f.Put("HeightVector", mV)
            f.Put("ShowImage", mShow)
            f.Put("ImageTransparency", mTransparent)
            f.Put("DisplayOptions", CInt(mOptions))
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mDefId = f.GetObjectId("ImageDefId")
            mOrigin = f.GetPoint3d("Origin")
            mU = f.GetVector3d("WidthVector", New Vector3d(1, 0, 0))
            mV = f.GetVector3d("HeightVector", New Vector3d(0, 1, 0))
            mShow = f.GetBool("ShowImage", True)
            mTransparent = f.GetBool("ImageTransparency", False)
            mOptions = CType(f.GetInt("DisplayOptions", 5), ImageDisplayOptions)
        End Sub
    End Class

    ' Draw order of the entities of one block record; entities not listed keep their append order.
    Public Class DrawOrderTable
        Inherits DBObject

        Private mOrder As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbSortentsTable"
            End Get
        End Property

        ' The block record whose extension dictionary holds this table.
        Public ReadOnly Property BlockId As ObjectId
            Get
                Dim Own As DBObject = ObjOf(OwnerId)
                If TypeOf Own Is BlockTableRecord OrElse Own Is Nothing Then Return OwnerId
                Return Own.OwnerId
            End Get
        End Property

        Private Function FullOrder() As List(Of ObjectId)
            Dim Lst As New List(Of ObjectId)
            Dim Btr As BlockTableRecord = TryCast(ObjOf(BlockId), BlockTableRecord)
            If Btr IsNot Nothing Then
                For Each Id As ObjectId In Btr
                    If Not Id.IsErased Then Lst.Add(Id)
                Next
            End If
            ' Entities with a stored position come in that order; the others stay where they are.
            Dim Known As New List(Of ObjectId)
            For Each Id As ObjectId In mOrder
                If Lst.Contains(Id) Then Known.Add(Id)
            Next
            Dim Res As New List(Of ObjectId)
            Dim K As Integer = 0
            For Each Id As ObjectId In Lst
                If Known.Contains(Id) Then
                    Res.Add(Known(K)) : K += 1
                Else
                    Res.Add(Id)
                End If
            Next
            Return Res
        End Function

        Private Sub Reorder(ids As ObjectIdCollection, toTop As Boolean)
            Dim Lst As List(Of ObjectId) = FullOrder()
            Dim Moved As New List(Of ObjectId)
            For Each Id As ObjectId In Lst
                If ids.Contains(Id) Then Moved.Add(Id)
            Next
            For Each Id As ObjectId In Moved
                Lst.Remove(Id)
            Next
            If toTop Then Lst.AddRange(Moved) Else Lst.InsertRange(0, Moved)
            mOrder = Lst
        End Sub

        Public Sub MoveToBottom(objectIds As ObjectIdCollection)
            Reorder(objectIds, False)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For Each Id As ObjectId In mOrder
                f.Put("Order", Id)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mOrder = ReadIdList(f, "Order")
        End Sub
    End Class

End Namespace
