Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>Entity helpers: defining points, property texts, text contents, XData.</summary>
Public Module SupExtEntity

    ''' <summary>Defining points of an entity (vertices, end points, insertion point ...).</summary>
    Public Function Points(ByVal Ent As Entity, ByVal Opt As Integer) As List(Of Point3d)
        Dim Res As New List(Of Point3d)
        If TypeOf Ent Is DBPoint Then
            Res.Add(CType(Ent, DBPoint).Position)
        ElseIf TypeOf Ent Is Line Then
            Res.Add(CType(Ent, Line).StartPoint)
            Res.Add(CType(Ent, Line).EndPoint)
        ElseIf TypeOf Ent Is Polyline Then
            Dim Pli As Polyline = Ent
            For Idx As Integer = 0 To Pli.NumberOfVertices - 1
                Res.Add(Pli.GetPoint3dAt(Idx))
            Next
        ElseIf TypeOf Ent Is Polyline2d OrElse TypeOf Ent Is Polyline3d Then
            SupExtDatabase.InTrn(Ent.Database, Sub(Trn)
                For Each VtxOid As ObjectId In CType(Ent, IEnumerable)
                    If VtxOid.IsErased Then Continue For
                    Dim VtxObj As DBObject = Trn.GetObject(VtxOid, OpenMode.ForRead)
                    If TypeOf VtxObj Is Vertex2d Then Res.Add(CType(VtxObj, Vertex2d).Position)
                    If TypeOf VtxObj Is PolylineVertex3d Then Res.Add(CType(VtxObj, PolylineVertex3d).Position)
                Next
            End Sub)
        ElseIf TypeOf Ent Is Circle Then
            Res.Add(CType(Ent, Circle).Center)
        ElseIf TypeOf Ent Is Arc Then
            Res.Add(CType(Ent, Arc).StartPoint)
            Res.Add(CType(Ent, Arc).EndPoint)
        ElseIf TypeOf Ent Is BlockReference Then
            Res.Add(CType(Ent, BlockReference).Position)
        ElseIf TypeOf Ent Is DBText Then
            Res.Add(CType(Ent, DBText).Position)
        ElseIf TypeOf Ent Is MText Then
            Res.Add(CType(Ent, MText).Location)
        ElseIf TypeOf Ent Is Solid Then
            Res.AddRange(SupExtSolid2d.GetCorners(CType(Ent, Solid)))
        ElseIf TypeOf Ent Is Curve Then
            Res.Add(CType(Ent, Curve).StartPoint)
            Res.Add(CType(Ent, Curve).EndPoint)
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Property texts of an entity: Handle, Type, Layer, Color, Linetype, LineWeight, Area,
    ''' Length, Length2D, Perimeter, Measurement, TextString (numbers in invariant notation;
    ''' properties the entity lacks are "0" or "").
    ''' </summary>
    Public Function Properties(ByVal Ent As Entity) As Dictionary(Of String, String)
        Dim Res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Res("Handle") = Ent.Handle.ToString
        Res("Type") = Ent.GetType.Name
        Res("Layer") = Ent.Layer
        Res("Color") = Ent.Color.ToString
        Res("Linetype") = Ent.Linetype
        Res("LineWeight") = Ent.LineWeight.ToString
        Dim Area As Double = 0, Len As Double = 0, Len2 As Double = 0, Per As Double = 0, Mea As Double = 0
        Dim Txt As String = ""
        Try
            If TypeOf Ent Is Curve Then
                Dim Crv As Curve = Ent
                Len = Crv.GetDistanceAtParameter(Crv.EndParam) - Crv.GetDistanceAtParameter(Crv.StartParam)
                Len2 = Len
                Per = Len
                If TypeOf Ent Is Line Then
                    Dim Lin As Line = Ent
                    Len2 = Math.Sqrt((Lin.EndPoint.X - Lin.StartPoint.X) ^ 2 + (Lin.EndPoint.Y - Lin.StartPoint.Y) ^ 2)
                End If
                If Crv.Closed OrElse TypeOf Ent Is Circle OrElse TypeOf Ent Is Polyline Then Area = Crv.Area
            ElseIf TypeOf Ent Is Region Then
                Area = CType(Ent, Region).Area
                Per = CType(Ent, Region).Perimeter
            ElseIf TypeOf Ent Is Hatch Then
                Area = CType(Ent, Hatch).Area
            ElseIf TypeOf Ent Is Dimension Then
                Mea = CType(Ent, Dimension).Measurement
            ElseIf TypeOf Ent Is DBText Then
                Txt = CType(Ent, DBText).TextString
            ElseIf TypeOf Ent Is MText Then
                Txt = CType(Ent, MText).Text
            End If
        Catch
        End Try
        Res("Area") = Area.ToString(CultureInfo.InvariantCulture)
        Res("Length") = Len.ToString(CultureInfo.InvariantCulture)
        Res("Length2D") = Len2.ToString(CultureInfo.InvariantCulture)
        Res("Perimeter") = Per.ToString(CultureInfo.InvariantCulture)
        Res("Measurement") = Mea.ToString(CultureInfo.InvariantCulture)
        Res("TextString") = Txt
        Return Res
    End Function

    ''' <summary>Sets the text of a text entity (MText contents, text or attribute string).</summary>
    Public Sub SetText(ByRef Ent As Entity, ByVal Text As String)
        If Not Ent.IsWriteEnabled Then Ent.UpgradeOpen()
        If TypeOf Ent Is MText Then
            CType(Ent, MText).Contents = Text
        ElseIf TypeOf Ent Is DBText Then
            CType(Ent, DBText).TextString = Text
        End If
    End Sub

    ''' <summary>Marks the entity's graphics as changed so the display follows its edits.</summary>
    Public Sub Update(ByVal Ent As Entity)
        If Not Ent.IsWriteEnabled Then Ent.UpgradeOpen()
        Ent.RecordGraphicsModified(True)
    End Sub

    ''' <summary>
    ''' XData of application AppName as parallel arrays, the 1001 name first; False when the
    ''' entity has none. Values keeps the element type of the array passed in (e.g. String()).
    ''' </summary>
    Public Function XdataGet(ByVal Ent As Entity, ByVal AppName As String, ByRef Codes As Short(), ByRef Values As Object()) As Boolean
        Using Rbf As ResultBuffer = Ent.GetXDataForApplication(AppName)
            If Rbf Is Nothing Then Return False
            Dim Arr() As TypedValue = Rbf.AsArray()
            If Arr.Length = 0 Then Return False
            Dim EltTyp As Type = GetType(Object)
            If Values IsNot Nothing Then EltTyp = Values.GetType.GetElementType
            Dim ResCod(Arr.Length - 1) As Short
            Dim ResVal As Array = Array.CreateInstance(EltTyp, Arr.Length)
            For Idx As Integer = 0 To Arr.Length - 1
                ResCod(Idx) = Arr(Idx).TypeCode
                Dim Val As Object = Arr(Idx).Value
                If EltTyp Is GetType(String) Then Val = If(Val Is Nothing, "", CStr(Val))
                ResVal.SetValue(Val, Idx)
            Next
            Codes = ResCod
            Values = ResVal
            Return True
        End Using
    End Function

    ''' <summary>Names of the applications that have XData on the entity.</summary>
    Public Function XdataNames(ByVal Ent As Entity) As List(Of String)
        Dim Res As New List(Of String)
        Using Rbf As ResultBuffer = Ent.XData
            If Rbf Is Nothing Then Return Res
            For Each Tvl As TypedValue In Rbf
                If Tvl.TypeCode = DxfCode.ExtendedDataRegAppName Then Res.Add(CStr(Tvl.Value))
            Next
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Writes XData from parallel arrays (first pair: 1001 and the application name, which is
    ''' registered when needed). Only the name removes that application's XData. True on success.
    ''' </summary>
    Public Function XdataSet(ByVal Ent As Entity, ByVal Codes As IList, ByVal Values As IList) As Boolean
        Try
            If Codes Is Nothing OrElse Values Is Nothing OrElse Codes.Count = 0 Then Return False
            Dim AppName As String = CStr(Values(0))
            If Ent.Database IsNot Nothing Then RegAppAdd(Ent.Database, AppName)
            If Not Ent.IsWriteEnabled Then Ent.UpgradeOpen()
            Using Rbf As New ResultBuffer
                For Idx As Integer = 0 To Math.Min(Codes.Count, Values.Count) - 1
                    Dim Cod As Short = CShort(Codes(Idx))
                    Rbf.Add(New TypedValue(Cod, XdataValue(Cod, Values(Idx))))
                Next
                Ent.XData = Rbf
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ' The value converted to the type its XData group code carries.
    Private Function XdataValue(ByVal Cod As Short, ByVal Val As Object) As Object
        Select Case Cod
            Case 1000 To 1009
                Return If(Val Is Nothing, "", CStr(Val))
            Case 1010 To 1059
                If TypeOf Val Is Point3d Then Return Val
                Return Convert.ToDouble(Val, CultureInfo.InvariantCulture)
            Case 1060 To 1070
                Return Convert.ToInt16(Val, CultureInfo.InvariantCulture)
            Case 1071
                Return Convert.ToInt32(Val, CultureInfo.InvariantCulture)
            Case Else
                Return Val
        End Select
    End Function

    ' Registers an application name in the RegApp table when missing.
    Private Sub RegAppAdd(ByVal Dbs As Database, ByVal AppName As String)
        SupExtDatabase.InTrn(Dbs, Sub(Trn)
            Dim RegTbl As RegAppTable = Trn.GetObject(Dbs.RegAppTableId, OpenMode.ForRead)
            If Not RegTbl.Has(AppName) Then
                RegTbl.UpgradeOpen()
                Dim RegRec As New RegAppTableRecord
                RegRec.Name = AppName
                RegTbl.Add(RegRec)
                Trn.AddNewlyCreatedDBObject(RegRec, True)
            End If
        End Sub)
    End Sub

End Module
