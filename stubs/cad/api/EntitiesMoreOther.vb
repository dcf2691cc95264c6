' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices: MLeader, Mline, Spline, Face, PdfReference, Ellipse);
' not the real product.

Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    Public Enum ContentType
        NoneContent = 0
        BlockContent = 1
        MTextContent = 2
        ToleranceContent = 3
    End Enum

    ' Multileader: leaders (clusters) of leader lines, each line a list of vertices from the arrow.
    Public Class MLeader
        Inherits Entity

        Private Class LeaderLine
            Public LeaderIndex As Integer
            Public Pts As New List(Of Point3d)
        End Class

        Private mLines As New List(Of LeaderLine)
        Private mLeaders As New List(Of Integer)
        Private mContents As String = ""
        Private mTextLocation As Point3d = New Point3d(0, 0, 0)
        Private mContent As ContentType = ContentType.MTextContent

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbMLeader"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MULTILEADER"
            End Get
        End Property

        Public Function GetLeaderIndexes() As ArrayList
            Return New ArrayList(mLeaders)
        End Function

        Public ReadOnly Property LeaderLineCount As Integer
            Get
                Return mLines.Count
            End Get
        End Property

        Private Function LineAt(leaderLineIndex As Integer) As LeaderLine
            If leaderLineIndex < 0 OrElse leaderLineIndex >= mLines.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return mLines(leaderLineIndex)
        End Function

        Public Function GetVertex(leaderLineIndex As Integer, index As Integer) As Point3d
            Dim L As LeaderLine = LineAt(leaderLineIndex)
            If index < 0 OrElse index >= L.Pts.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return L.Pts(index)
        End Function

        Public Sub SetFirstVertex(leaderLineIndex As Integer, point As Point3d)
            Dim L As LeaderLine = LineAt(leaderLineIndex)
            If L.Pts.Count = 0 Then L.Pts.Add(point) Else L.Pts(0) = point
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim All As New List(Of Point3d)
            For Each L As LeaderLine In mLines
                All.AddRange(L.Pts)
            Next
            If mContents <> "" OrElse All.Count = 0 Then All.Add(mTextLocation)
            Return ExtentsOf(All)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For Each L As LeaderLine In mLines
                For I As Integer = 0 To L.Pts.Count - 1
                    L.Pts(I) = L.Pts(I).TransformBy(m)
                Next
            Next
            mTextLocation = mTextLocation.TransformBy(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("ContentType", CInt(mContent))
            f.Put("Text", Quote(mContents))
            f.Put("TextLocation", mTextLocation)
            For Each Ld As Integer In mLeaders
                f.Put("Leader", Ld)
            Next
            ' One line per leader line: leader index, then the vertices separated by ";".
            For Each L As LeaderLine In mLines
                Dim Parts As New List(Of String) From {L.LeaderIndex.ToString()}
                For Each P As Point3d In L.Pts
                    Parts.Add(Txt(P.X) & "," & Txt(P.Y) & "," & Txt(P.Z))
                Next
                f.Put("LeaderLine", String.Join(";", Parts))
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mContent = CType(f.GetInt("ContentType", 2), ContentType)
            mContents = Unquote(f.GetString("Text", ""))
            mTextLocation = If(f.Has("TextLocation"), f.GetPoint3d("TextLocation"), New Point3d(0, 0, 0))
            mLeaders = New List(Of Integer)
            For Each S As String In f.GetAll("Leader")
                mLeaders.Add(CInt(S.Trim()))
            Next
            mLines = New List(Of LeaderLine)
            For Each S As String In f.GetAll("LeaderLine")
                Dim Parts() As String = S.Split(";"c)
                Dim L As New LeaderLine With {.LeaderIndex = CInt(Parts(0).Trim())}
                For I As Integer = 1 To Parts.Length - 1
                    If Parts(I).Trim() <> "" Then L.Pts.Add(DwgFiler.ParsePoint3d(Parts(I)))
                Next
                If Not mLeaders.Contains(L.LeaderIndex) Then mLeaders.Add(L.LeaderIndex)
                mLines.Add(L)
            Next
        End Sub
    End Class

    Public Enum MlineJustification
        Top = 0
        Zero = 1
        Bottom = 2
    End Enum

    ' Multiline: a vertex list drawn with the lines of its style (only the vertices are kept).
    Public Class Mline
        Inherits Entity

        Private mPts As New List(Of Point3d)
        Private mClosed As Boolean
        Private mScale As Double = 1.0
        Private mJust As MlineJustification = MlineJustification.Top

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbMline"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MLINE"
            End Get
        End Property

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return mPts.Count
            End Get
        End Property

        Public Function VertexAt(index As Integer) As Point3d
            If index < 0 OrElse index >= mPts.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return mPts(index)
        End Function

        Public Sub MoveVertexAt(index As Integer, newPosition As Point3d)
            If index < 0 OrElse index >= mPts.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            mPts(index) = newPosition
        End Sub

        Public Property IsClosed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public Property Scale As Double
            Get
                Return mScale
            End Get
            Set(value As Double)
                mScale = value
            End Set
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mPts)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For I As Integer = 0 To mPts.Count - 1
                mPts(I) = mPts(I).TransformBy(m)
            Next
            mScale *= ScaleOf(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Closed", mClosed)
            f.Put("Scale", mScale)
            f.Put("Justification", CInt(mJust))
            For Each P As Point3d In mPts
                f.Put("Vertex", P)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mClosed = f.GetBool("Closed", False)
            mScale = f.GetDouble("Scale", 1.0)
            mJust = CType(f.GetInt("Justification", 0), MlineJustification)
            mPts = New List(Of Point3d)
            For Each S As String In f.GetAll("Vertex")
                mPts.Add(DwgFiler.ParsePoint3d(S))
            Next
        End Sub
    End Class

    ' Spline kept by its fit points; the curve is taken as the polyline through them.
    Public Class Spline
        Inherits Curve

        Private mFit As New List(Of Point3d)
        Private mDegree As Integer = 3
        Private mClosed As Boolean

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbSpline"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "SPLINE"
            End Get
        End Property

        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return mFit.Count
            End Get
        End Property

        Public ReadOnly Property HasFitData As Boolean
            Get
                Return mFit.Count > 0
            End Get
        End Property

        Public Function GetFitPointAt(index As Integer) As Point3d
            If index < 0 OrElse index >= mFit.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return mFit(index)
        End Function

        Public Sub SetFitPointAt(index As Integer, point As Point3d)
            If index < 0 OrElse index >= mFit.Count Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            mFit(index) = point
        End Sub

        Public ReadOnly Property NumControlPoints As Integer
            Get
                Return mFit.Count
            End Get
        End Property

        Public ReadOnly Property Degree As Integer
            Get
                Return mDegree
            End Get
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                If mFit.Count = 0 Then Return 0
                Return If(mClosed, mFit.Count, mFit.Count - 1)
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            If mFit.Count = 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DegenerateGeometry)
            Dim N As Integer = mFit.Count
            Dim I As Integer = CInt(Math.Floor(value))
            If I < 0 Then I = 0
            If Not mClosed AndAlso I >= N - 1 Then Return mFit(N - 1)
            If mClosed AndAlso I >= N Then Return mFit(0)
            Dim A As Point3d = mFit(I), B As Point3d = mFit((I + 1) Mod N)
            Return A + (B - A) * (value - I)
        End Function

        Public Overrides Function GetDistanceAtParameter(value As Double) As Double
            Return PathDistanceAt(mFit, mClosed, Math.Min(value, EndParam))
        End Function

        Public Overrides ReadOnly Property Length As Double
            Get
                Dim Sum As Double = 0
                For I As Integer = 1 To mFit.Count - 1
                    Sum += mFit(I - 1).DistanceTo(mFit(I))
                Next
                If mClosed AndAlso mFit.Count > 1 Then Sum += mFit(mFit.Count - 1).DistanceTo(mFit(0))
                Return Sum
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mFit)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For I As Integer = 0 To mFit.Count - 1
                mFit(I) = mFit(I).TransformBy(m)
            Next
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Degree", mDegree)
            f.Put("Closed", mClosed)
            For Each P As Point3d In mFit
                f.Put("FitPoint", P)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mDegree = f.GetInt("Degree", 3)
            mClosed = f.GetBool("Closed", False)
            mFit = New List(Of Point3d)
            For Each S As String In f.GetAll("FitPoint")
                mFit.Add(DwgFiler.ParsePoint3d(S))
            Next
        End Sub
    End Class

    ' 3D face: four corner points (the fourth equals the third for a triangle).
    Public Class Face
        Inherits Entity

        Private mPts() As Point3d = {New Point3d(0, 0, 0), New Point3d(0, 0, 0), New Point3d(0, 0, 0), New Point3d(0, 0, 0)}
        Private mVisible() As Boolean = {True, True, True, True}

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbFace"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "3DFACE"
            End Get
        End Property

        Public Function GetVertexAt(vertexIndex As Short) As Point3d
            If vertexIndex < 0 OrElse vertexIndex > 3 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            Return mPts(vertexIndex)
        End Function

        Public Sub SetVertexAt(vertexIndex As Short, point As Point3d)
            If vertexIndex < 0 OrElse vertexIndex > 3 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidIndex)
            mPts(vertexIndex) = point
        End Sub

        Protected Overrides Function ComputeExtents() As Extents3d
            Return ExtentsOf(mPts)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            For I As Integer = 0 To 3
                mPts(I) = mPts(I).TransformBy(m)
            Next
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For I As Integer = 0 To 3
                f.Put("Vertex", mPts(I))
            Next
            f.Put("EdgeVisibility", String.Join(",", mVisible.Select(Function(B) If(B, "1", "0"))))
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPts = {New Point3d(0, 0, 0), New Point3d(0, 0, 0), New Point3d(0, 0, 0), New Point3d(0, 0, 0)}
            Dim Raw As List(Of String) = f.GetAll("Vertex")
            For I As Integer = 0 To Math.Min(4, Raw.Count) - 1
                mPts(I) = DwgFiler.ParsePoint3d(Raw(I))
            Next
            If Raw.Count = 3 Then mPts(3) = mPts(2)
            Dim Vs() As String = f.GetString("EdgeVisibility", "1,1,1,1").Split(","c)
            mVisible = New Boolean() {True, True, True, True}
            For I As Integer = 0 To Math.Min(3, Vs.Length - 1)
                mVisible(I) = Vs(I).Trim() <> "0"
            Next
        End Sub
    End Class

    ' PDF underlay reference: placed at Position with a rotation and a uniform scale.
    Public Class PdfReference
        Inherits Entity

        Private mPosition As Point3d = New Point3d(0, 0, 0)
        Private mRotation As Double
        Private mScale As Double = 1.0
        Private mDefId As ObjectId = ObjectId.Null

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbPdfReference"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "PDFUNDERLAY"
            End Get
        End Property

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        ' The page size is unknown here, so the extents are the insertion point alone.
        Protected Overrides Function ComputeExtents() As Extents3d
            Return New Extents3d(mPosition, mPosition)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            mPosition = mPosition.TransformBy(m)
            mScale *= ScaleOf(m)
            mRotation += AngleOfX(m)
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Position", mPosition)
            f.Put("Rotation", mRotation)
            f.Put("Scale", mScale)
            If Not mDefId.IsNull Then f.Put("DefinitionId", mDefId)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mPosition = If(f.Has("Position"), f.GetPoint3d("Position"), New Point3d(0, 0, 0))
            mRotation = f.GetDouble("Rotation", 0.0)
            mScale = f.GetDouble("Scale", 1.0)
            mDefId = If(f.Has("DefinitionId"), f.GetObjectId("DefinitionId"), ObjectId.Null)
        End Sub
    End Class

    ' Ellipse (or elliptical arc): centre, major axis vector, minor/major ratio, start and end angles.
    Public Class Ellipse
        Inherits Curve

        Private mCenter As Point3d = New Point3d(0, 0, 0)
        Private mNormal As Vector3d = New Vector3d(0, 0, 1)
        Private mMajor As Vector3d = New Vector3d(1, 0, 0)
        Private mRatio As Double = 1.0
        Private mStart As Double = 0.0
        Private mEnd As Double = 2 * Math.PI

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbEllipse"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ELLIPSE"
            End Get
        End Property

        Public ReadOnly Property MinorAxis As Vector3d
            Get
                Return mNormal.GetNormal().CrossProduct(mMajor) * mRatio
            End Get
        End Property

        Public Property RadiusRatio As Double
            Get
                Return mRatio
            End Get
            Set(value As Double)
                mRatio = value
            End Set
        End Property

        Public ReadOnly Property MajorRadius As Double
            Get
                Return mMajor.Length
            End Get
        End Property

        Public ReadOnly Property MinorRadius As Double
            Get
                Return mMajor.Length * mRatio
            End Get
        End Property

        Public Property StartAngle As Double
            Get
                Return mStart
            End Get
            Set(value As Double)
                mStart = value
            End Set
        End Property

        Public Property EndAngle As Double
            Get
                Return mEnd
            End Get
            Set(value As Double)
                mEnd = value
            End Set
        End Property

        Public Overrides Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value
            End Set
        End Property

        Private ReadOnly Property IsFull As Boolean
            Get
                Return Math.Abs(mEnd - mStart - 2 * Math.PI) < 0.000000001
            End Get
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return IsFull
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return mStart
            End Get
        End Property

        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return mEnd
            End Get
        End Property

        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Return mCenter + mMajor * Math.Cos(value) + MinorAxis * Math.Sin(value)
        End Function

        Public Overrides ReadOnly Property Length As Double
            Get
                Dim A As Double = MajorRadius, B As Double = MinorRadius
                If IsFull Then
                    ' Ramanujan's approximation of the full perimeter.
                    Dim H As Double = ((A - B) / (A + B)) ^ 2
                    Return Math.PI * (A + B) * (1 + 3 * H / (10 + Math.Sqrt(4 - 3 * H)))
                End If
                Return GetDistanceAtParameter(mEnd)
            End Get
        End Property

        Public Overrides ReadOnly Property Area As Double
            Get
                Dim A As Double = MajorRadius, B As Double = MinorRadius
                If IsFull Then Return Math.PI * A * B
                ' Sector area between the parameters plus the closing chord triangle.
                Dim Sector As Double = A * B * (mEnd - mStart) / 2.0
                Dim Tri As Double = A * B * Math.Sin(mEnd - mStart) / 2.0
                Return Math.Abs(Sector - Tri)
            End Get
        End Property

        Protected Overrides Function ComputeExtents() As Extents3d
            Dim Pts As New List(Of Point3d)
            Const N As Integer = 360
            For I As Integer = 0 To N
                Pts.Add(GetPointAtParameter(mStart + (mEnd - mStart) * I / N))
            Next
            Return ExtentsOf(Pts)
        End Function

        Protected Overrides Sub TransformCore(m As Matrix3d)
            mCenter = mCenter.TransformBy(m)
            mMajor = mMajor.TransformBy(m)
            Dim Nv As Vector3d = mNormal.TransformBy(m)
            If Nv.Length > 0 Then mNormal = Nv.GetNormal()
        End Sub

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("Center", mCenter)
            f.Put("Normal", mNormal)
            f.Put("MajorAxis", mMajor)
            f.Put("RadiusRatio", mRatio)
            f.Put("StartAngle", mStart)
            f.Put("EndAngle", mEnd)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mCenter = If(f.Has("Center"), f.GetPoint3d("Center"), New Point3d(0, 0, 0))
            mNormal = f.GetVector3d("Normal", New Vector3d(0, 0, 1))
            mMajor = f.GetVector3d("MajorAxis", New Vector3d(1, 0, 0))
            mRatio = f.GetDouble("RadiusRatio", 1.0)
            mStart = f.GetDouble("StartAngle", 0.0)
            mEnd = f.GetDouble("EndAngle", 2 * Math.PI)
        End Sub
    End Class

End Namespace
