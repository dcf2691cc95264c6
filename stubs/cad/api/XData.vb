' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices ResultBuffer, TypedValue, DxfCode);
' not the real product.

Imports System.Globalization
Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' DXF group codes (the ones xdata, xrecords and selection filters use).
    Public Enum DxfCode
        Invalid = -9999
        XDictionary = -6
        PReactors = -5
        [Operator] = -4
        XDataStart = -3
        FirstEntityId = -2
        HeaderId = -2
        [End] = -1
        Start = 0
        Text = 1
        XRefPath = 1
        ShapeName = 2
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        MstyleName = 2
        SymTableRecName = 2
        AttributePrompt = 3
        DimStyleName = 3
        LinetypeProse = 3
        TextFontFile = 3
        Description = 3
        DimPostString = 3
        TextBigFontFile = 4
        DimensionAlternativePrefixSuffix = 4
        CLShapeName = 4
        SymTableRecComments = 4
        Handle = 5
        DimensionBlock = 5
        LinetypeName = 6
        DimBlk1 = 6
        TextStyleName = 7
        DimBlk2 = 7
        LayerName = 8
        CLShapeText = 9
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        ViewportHeight = 40
        TxtStyleXScale = 41
        ViewWidth = 41
        TxtStylePSize = 42
        ViewLensLength = 42
        ViewFrontClip = 43
        ViewBackClip = 44
        ShapeXOffset = 44
        ShapeYOffset = 45
        ViewHeight = 45
        ShapeScale = 46
        PixelScale = 47
        LinetypeScale = 48
        DashLength = 49
        MlineOffset = 49
        LinetypeElement = 49
        Angle = 50
        ViewportSnapAngle = 50
        ViewportTwist = 51
        Visibility = 60
        LayerLinetype = 61
        Color = 62
        HasSubentities = 66
        ViewportVisibility = 67
        ViewportActive = 68
        ViewportNumber = 69
        Int16 = 70
        ViewMode = 71
        TxtStyleFlags = 71
        RegAppFlags = 71
        Int32 = 90
        Subclass = 100
        EmbeddedObjectStart = 101
        ControlString = 102
        DimVarHandle = 105
        UcsOrg = 110
        UcsOrientationX = 111
        UcsOrientationY = 112
        Real2 = 140
        Int64 = 160
        Int8 = 280
        RenderMode = 281
        Bool = 290
        XTextString = 300
        BinaryChunk = 310
        ArbitraryHandle = 320
        SoftPointerId = 330
        HardPointerId = 340
        SoftOwnershipId = 350
        HardOwnershipId = 360
        LineWeight = 370
        PlotStyleNameType = 380
        PlotStyleNameId = 390
        ExtendedInt16 = 400
        LayoutName = 410
        ColorRgb = 420
        ColorName = 430
        Alpha = 440
        GradientObjType = 450
        GradientAngle = 460
        GradientName = 470
        Comment = 999
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataYCoordinate = 1020
        ExtendedDataWorldYCoordinate = 1021
        ExtendedDataWorldYDisp = 1022
        ExtendedDataWorldYDir = 1023
        ExtendedDataZCoordinate = 1030
        ExtendedDataWorldZCoordinate = 1031
        ExtendedDataWorldZDisp = 1032
        ExtendedDataWorldZDir = 1033
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    ' A group code and its value.
    Public Structure TypedValue
        Private ReadOnly mCode As Short
        Private ReadOnly mValue As Object

        Public Sub New(typeCode As Integer, value As Object)
            mCode = CShort(typeCode)
            mValue = value
        End Sub

        Public ReadOnly Property TypeCode As Short
            Get
                Return mCode
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return mValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "(" & mCode.ToString(CultureInfo.InvariantCulture) & "," & If(mValue Is Nothing, "", Convert.ToString(mValue, CultureInfo.InvariantCulture)) & ")"
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is TypedValue Then Return False
            Dim o = DirectCast(obj, TypedValue)
            Return o.mCode = mCode AndAlso Object.Equals(o.mValue, mValue)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mCode.GetHashCode() Xor If(mValue Is Nothing, 0, mValue.GetHashCode())
        End Function

        Friend Enum ValueKind
            Text
            Point
            Real
            Int16
            Int32
            Int64
            Bool
            Id
        End Enum

        ' The kind of value a group code carries (DXF ranges).
        Friend Shared Function KindOf(code As Integer) As ValueKind
            Select Case code
                Case 10 To 39, 110 To 119, 210 To 239, 1010 To 1039
                    Return ValueKind.Point
                Case 40 To 59, 140 To 149, 460 To 469, 1040 To 1042
                    Return ValueKind.Real
                Case 60 To 79, 170 To 179, 270 To 289, 370 To 389, 400 To 409, 1060 To 1070
                    Return ValueKind.Int16
                Case 90 To 99, 420 To 429, 440 To 459, 1071
                    Return ValueKind.Int32
                Case 160 To 169
                    Return ValueKind.Int64
                Case 290 To 299
                    Return ValueKind.Bool
                Case 330 To 369, 390 To 399
                    Return ValueKind.Id
                Case Else
                    Return ValueKind.Text
            End Select
        End Function
    End Structure

    Public Class ResultBufferEnumerator
        Implements IEnumerator(Of TypedValue)

        Private ReadOnly mItems As TypedValue()
        Private mIndex As Integer = -1

        Friend Sub New(items As TypedValue())
            mItems = items
        End Sub

        Public ReadOnly Property Current As TypedValue Implements IEnumerator(Of TypedValue).Current
            Get
                Return mItems(mIndex)
            End Get
        End Property

        Private ReadOnly Property CurrentObj As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mItems.Length
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' A list of typed values (xdata, xrecord data, filters). For Each yields TypedValue.
    Public Class ResultBuffer
        Inherits Teigha.Runtime.DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then mItems.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            mItems.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return mItems.ToArray()
        End Function

        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(mItems.ToArray())
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Overrides Function ToString() As String
            Dim parts As New List(Of String)
            For Each tv In mItems
                parts.Add(tv.ToString())
            Next
            Return "(" & String.Join(",", parts) & ")"
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, ResultBuffer)
            If o Is Nothing OrElse o.mItems.Count <> mItems.Count Then Return False
            For i = 0 To mItems.Count - 1
                If Not mItems(i).Equals(o.mItems(i)) Then Return False
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mItems.Count
        End Function
    End Class

End Namespace
