' Stand-in for the CAD host's drawing files (Teigha.DatabaseServices, Database.ReadDwgFile / SaveAs);
' not the real product. Drawings are plain text in the stand-in's own format:
'
'   STANDIN-DRAWING 1
'   Version = AC1032                 header values (key = value) until the first OBJECT
'   FingerprintGuid = {...}
'   OBJECT Line                      OBJECT <ClassName> [handle-hex] [owner=handle-hex] [key=dictionary key]
'     Layer = Walls                  fields, one "key = value" a line, invariant culture
'     StartPoint = 0,0,0
'     EndPoint = 10,0,0
'     XData = 1001 DSTP_XL2CAD       xdata: "<group code> <value>"
'     XData = 1000 6.00
'   END
'
' Rules:
' - <ClassName> is the class name in Teigha.DatabaseServices (Line, Arc, Circle, Polyline, DBText, MText,
'   BlockReference, AttributeDefinition, AttributeReference, DBPoint, Solid, BlockTableRecord,
'   LayerTableRecord, LinetypeTableRecord, TextStyleTableRecord, RegAppTableRecord, DBDictionary,
'   Xrecord, ... and the tables BlockTable, LayerTable, ...).
' - An object without a handle gets one. An entity without owner goes to model space; a table record
'   without owner goes to its table. A DBDictionary or Xrecord with owner=<dictionary> and key=<name>
'   becomes that dictionary's entry <name>; without an owner a dictionary entry goes to the named
'   objects dictionary (key required).
' - A layer, linetype or text style an entity names but the file does not define is created.
' - The standard tables, model/paper space, layer 0, linetypes ByBlock/ByLayer/Continuous, text style
'   Standard, regapp ACAD and the named objects dictionary are created when the file lacks them.
'   Standard handles: BlockTable 1, LayerTable 2, TextStyleTable 3, LinetypeTable 5, ViewTable 6,
'   RegAppTable 9, DimStyleTable A, named objects dictionary C.
' - Values: numbers (1.5), points "x,y" / "x,y,z", booleans True/False, colors "ByLayer", "ByBlock",
'   "7" (ACI) or "255,0,0"; object references as the handle in hex (0 = none); enums as numbers.
'   Text is the rest of the line; characters below 32, and spaces at either end, are written &#N;.
' - A key given several times is a list (Sub, Entity, Record, Entry, Vertex, XData, Data ...).
'   Xrecord data: "Data = <group code> <value>".
' - Record = <h> (tables), Entity = <h> (block records), Entry = <h> <key> (dictionaries) list the
'   children; written files have them, hand-written files may rely on owner= instead.
' - A BlockReference may name its block ("Name = DOOR") instead of "BlockTableRecord = <h>"; an
'   AttributeReference with owner=<insert> becomes one of that insert's attributes ("Sub" lists them).
' - Applications named in xdata that the file does not register are added to the RegAppTable.
' - Lines starting with # or ; are comments; blank lines are ignored.

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Teigha.Colors
Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    ' Fields of one object as key/value texts; used by the drawing file, clones and snapshots.
    Public Class DwgFiler
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Private ReadOnly mItems As New List(Of KeyValuePair(Of String, String))
        Private ReadOnly mDb As Database

        Friend Sub New(db As Database)
            mDb = db
        End Sub

        ' The drawing object ids resolve against.
        Friend ReadOnly Property Database As Database
            Get
                Return mDb
            End Get
        End Property

        ' Set while a file is read: names of missing layers/linetypes/styles are created.
        Friend Property CreateMissing As Boolean

        Friend ReadOnly Property Items As List(Of KeyValuePair(Of String, String))
            Get
                Return mItems
            End Get
        End Property

        Friend Sub PutRaw(key As String, text As String)
            mItems.Add(New KeyValuePair(Of String, String)(key, If(text, "")))
        End Sub

        Public Sub Put(key As String, value As Object)
            PutRaw(key, Format(value))
        End Sub

        ' Text of a value of one of the filer's kinds.
        Friend Shared Function Format(value As Object) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is String Then Return CStr(value)
            If TypeOf value Is Double Then Return DirectCast(value, Double).ToString("R", Inv)
            If TypeOf value Is Single Then Return DirectCast(value, Single).ToString("R", Inv)
            If TypeOf value Is Boolean Then Return If(DirectCast(value, Boolean), "True", "False")
            If TypeOf value Is [Enum] Then Return Convert.ToInt64(value, Inv).ToString(Inv)
            If TypeOf value Is Point3d Then
                Dim p = DirectCast(value, Point3d)
                Return Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z)
            End If
            If TypeOf value Is Point2d Then
                Dim p = DirectCast(value, Point2d)
                Return Num(p.X) & "," & Num(p.Y)
            End If
            If TypeOf value Is Vector3d Then
                Dim v = DirectCast(value, Vector3d)
                Return Num(v.X) & "," & Num(v.Y) & "," & Num(v.Z)
            End If
            If TypeOf value Is Vector2d Then
                Dim v = DirectCast(value, Vector2d)
                Return Num(v.X) & "," & Num(v.Y)
            End If
            If TypeOf value Is Scale3d Then
                Dim v = DirectCast(value, Scale3d)
                Return Num(v.X) & "," & Num(v.Y) & "," & Num(v.Z)
            End If
            If TypeOf value Is ObjectId Then
                Dim id = DirectCast(value, ObjectId)
                Return If(id.IsNull, "0", id.HandleValue.ToString("X"))
            End If
            If TypeOf value Is Handle Then Return DirectCast(value, Handle).Value.ToString("X")
            If TypeOf value Is Color Then Return value.ToString()
            If TypeOf value Is IFormattable Then Return DirectCast(value, IFormattable).ToString(Nothing, Inv)
            Return value.ToString()
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", Inv)
        End Function

        Public Function Has(key As String) As Boolean
            For Each kv In mItems
                If String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Private Function Find(key As String, ByRef text As String) As Boolean
            For Each kv In mItems
                If String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) Then
                    text = kv.Value
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetAll(key As String) As List(Of String)
            Dim res As New List(Of String)
            For Each kv In mItems
                If String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) Then res.Add(kv.Value)
            Next
            Return res
        End Function

        Public Function GetString(key As String, Optional def As String = "") As String
            Dim t As String = Nothing
            Return If(Find(key, t), t, def)
        End Function

        Public Function GetDouble(key As String, Optional def As Double = 0) As Double
            Dim t As String = Nothing
            If Not Find(key, t) Then Return def
            Return ParseDouble(t, def)
        End Function

        Friend Shared Function ParseDouble(t As String, def As Double) As Double
            Dim d As Double
            If Double.TryParse(t.Trim(), NumberStyles.Float, Inv, d) Then Return d
            Return def
        End Function

        Public Function GetInt(key As String, Optional def As Integer = 0) As Integer
            Dim t As String = Nothing
            If Not Find(key, t) Then Return def
            Dim d As Double
            t = t.Trim()
            If Double.TryParse(t, NumberStyles.Float, Inv, d) Then Return CInt(d)
            If String.Equals(t, "True", StringComparison.OrdinalIgnoreCase) Then Return 1
            If String.Equals(t, "False", StringComparison.OrdinalIgnoreCase) Then Return 0
            Return def
        End Function

        ' Enum value by number or by name.
        Friend Function GetEnum(Of T As Structure)(key As String, def As T) As T
            Dim text As String = Nothing
            If Not Find(key, text) Then Return def
            Dim v As T
            If [Enum].TryParse(text.Trim(), True, v) Then Return v
            Return def
        End Function

        Public Function GetBool(key As String, Optional def As Boolean = False) As Boolean
            Dim t As String = Nothing
            If Not Find(key, t) Then Return def
            t = t.Trim()
            If String.Equals(t, "True", StringComparison.OrdinalIgnoreCase) OrElse t = "1" Then Return True
            If String.Equals(t, "False", StringComparison.OrdinalIgnoreCase) OrElse t = "0" Then Return False
            Return def
        End Function

        Public Function GetPoint2d(key As String) As Point2d
            Dim t As String = Nothing
            If Not Find(key, t) Then Return Point2d.Origin
            Return ParsePoint2d(t)
        End Function

        Public Function GetPoint3d(key As String) As Point3d
            Return GetPoint3d(key, Point3d.Origin)
        End Function

        Public Function GetPoint3d(key As String, def As Point3d) As Point3d
            Dim t As String = Nothing
            If Not Find(key, t) Then Return def
            Return ParsePoint3d(t)
        End Function

        Public Function GetVector3d(key As String, def As Vector3d) As Vector3d
            Dim t As String = Nothing
            If Not Find(key, t) Then Return def
            Dim p = ParsePoint3d(t)
            Return New Vector3d(p.X, p.Y, p.Z)
        End Function

        Public Function GetObjectId(key As String) As ObjectId
            Dim t As String = Nothing
            If Not Find(key, t) Then Return ObjectId.Null
            Return ParseId(t)
        End Function

        ' Handle text ("2A") to an id of the filer's database.
        Friend Function ParseId(text As String) As ObjectId
            Dim h = ParseHandle(text)
            If h = 0 OrElse mDb Is Nothing Then Return ObjectId.Null
            Return mDb.IdOf(h)
        End Function

        Friend Shared Function ParseHandle(text As String) As Long
            Dim h As Long
            If text Is Nothing Then Return 0
            text = text.Trim()
            If Long.TryParse(text, NumberStyles.HexNumber, Inv, h) Then Return h
            Return 0
        End Function

        Public Function GetColor(key As String) As Color
            Dim t As String = Nothing
            If Not Find(key, t) Then Return Color.FromColorIndex(ColorMethod.ByLayer, 256)
            Return Color.Parse(t.Trim())
        End Function

        Public Shared Function ParsePoint2d(text As String) As Point2d
            Dim v = ParseNumbers(text)
            Return New Point2d(If(v.Length > 0, v(0), 0), If(v.Length > 1, v(1), 0))
        End Function

        Public Shared Function ParsePoint3d(text As String) As Point3d
            Dim v = ParseNumbers(text)
            Return New Point3d(If(v.Length > 0, v(0), 0), If(v.Length > 1, v(1), 0), If(v.Length > 2, v(2), 0))
        End Function

        Friend Shared Function ParseNumbers(text As String) As Double()
            If String.IsNullOrWhiteSpace(text) Then Return New Double() {}
            Dim parts = text.Trim().Trim("("c, ")"c).Split(","c)
            Dim res(parts.Length - 1) As Double
            For i = 0 To parts.Length - 1
                res(i) = ParseDouble(parts(i), 0)
            Next
            Return res
        End Function

        ' --- typed values (xdata, xrecord data): "<code> <value>" ---
        Friend Shared Function FormatTypedValue(tv As TypedValue) As String
            Return tv.TypeCode.ToString(Inv) & " " & Format(tv.Value)
        End Function

        Friend Function ParseTypedValue(text As String) As TypedValue
            text = text.TrimStart()
            Dim sp = text.IndexOf(" "c)
            Dim codeText = If(sp < 0, text, text.Substring(0, sp))
            Dim rest = If(sp < 0, "", text.Substring(sp + 1))
            Dim code As Integer
            Integer.TryParse(codeText, NumberStyles.Integer, Inv, code)
            Return New TypedValue(code, ValueForCode(code, rest))
        End Function

        ' The value of a group code in its CLR type.
        Private Function ValueForCode(code As Integer, text As String) As Object
            Select Case TypedValue.KindOf(code)
                Case TypedValue.ValueKind.Point
                    Return ParsePoint3d(text)
                Case TypedValue.ValueKind.Real
                    Return ParseDouble(text, 0)
                Case TypedValue.ValueKind.Int16
                    Dim d = ParseDouble(text, 0)
                    Return CShort(d)
                Case TypedValue.ValueKind.Int32
                    Return CInt(ParseDouble(text, 0))
                Case TypedValue.ValueKind.Int64
                    Return CLng(ParseDouble(text, 0))
                Case TypedValue.ValueKind.Bool
                    Return String.Equals(text.Trim(), "True", StringComparison.OrdinalIgnoreCase) OrElse text.Trim() = "1"
                Case TypedValue.ValueKind.Id
                    Return ParseId(text)
                Case Else
                    Return text
            End Select
        End Function
    End Class

    ' Reads and writes the stand-in drawing file.
    Friend NotInheritable Class DwgFile
        Private Const Magic As String = "STANDIN-DRAWING"

        Private Class Pending
            Public Obj As DBObject
            Public Owner As Long
            Public HasOwner As Boolean
            Public Key As String
            Public Filer As DwgFiler
            Public Line As Integer
        End Class

        Private Sub New()
        End Sub

        ' --- text escapes ---
        Friend Shared Function Escape(s As String) As String
            If s Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            For i = 0 To s.Length - 1
                Dim c = s(i)
                If AscW(c) < 32 OrElse (c = " "c AndAlso (i = 0 OrElse i = s.Length - 1)) OrElse (c = "&"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "#"c) Then
                    sb.Append("&#").Append(AscW(c).ToString(CultureInfo.InvariantCulture)).Append(";"c)
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function Unescape(s As String) As String
            If s.IndexOf("&#", StringComparison.Ordinal) < 0 Then Return s
            Return RegularExpressions.Regex.Replace(s, "&#(\d+);", Function(m) ChrW(Integer.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)).ToString())
        End Function

        ' --- reading ---
        Friend Shared Sub Read(db As Database, path As String)
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.FileNotFound, "eFileNotFound: " & path)
            End If
            Dim lines = File.ReadAllLines(path, Encoding.UTF8)
            Dim first = 0
            While first < lines.Length AndAlso lines(first).Trim() = ""
                first += 1
            End While
            If first >= lines.Length OrElse Not lines(first).Trim().StartsWith(Magic, StringComparison.OrdinalIgnoreCase) Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DwgNeedsRecovery, "Not a stand-in drawing: " & path)
            End If

            db.ClearAll()
            Dim header As New DwgFiler(db)
            Dim items As New List(Of Pending)
            Dim cur As Pending = Nothing
            For n = first + 1 To lines.Length - 1
                Dim raw = lines(n)
                Dim t = raw.Trim()
                If t = "" OrElse t.StartsWith("#") OrElse t.StartsWith(";") Then Continue For
                If t.StartsWith("OBJECT ", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t, "OBJECT", StringComparison.OrdinalIgnoreCase) Then
                    cur = StartObject(db, t, n + 1)
                    items.Add(cur)
                    Continue For
                End If
                If String.Equals(t, "END", StringComparison.OrdinalIgnoreCase) Then
                    cur = Nothing
                    Continue For
                End If
                Dim eq = t.IndexOf("="c)
                If eq <= 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DwgNeedsRecovery, String.Format("{0}({1}): expected key = value", path, n + 1))
                Dim key = t.Substring(0, eq).Trim()
                Dim value = Unescape(t.Substring(eq + 1).Trim())
                If cur Is Nothing Then header.PutRaw(key, value) Else cur.Filer.PutRaw(key, value)
            Next

            ' Header values.
            db.mVersion = header.GetString("Version", "AC1032")
            If header.Has("FingerprintGuid") Then db.mFingerprint = header.GetString("FingerprintGuid")
            If header.Has("VersionGuid") Then db.mVersionGuid = header.GetString("VersionGuid")
            db.mPlotStyleMode = header.GetBool("PlotStyleMode", True)
            db.mInsunits = CType(header.GetInt("Insunits", CInt(UnitsValue.Millimeters)), UnitsValue)

            ' Objects without a handle get one after the given handles are known.
            For Each p In items
                If p.Obj.mHandle <> 0 Then
                    If db.FindObject(p.Obj.mHandle) IsNot Nothing Then
                        Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DuplicateKey, String.Format("{0}({1}): handle {2:X} used twice", path, p.Line, p.Obj.mHandle))
                    End If
                    db.PlaceObject(p.Obj, p.Obj.mHandle)
                End If
            Next
            For Each p In items
                If p.Obj.mHandle = 0 Then db.PlaceObject(p.Obj, db.NewHandle())
                p.Obj.mOwner = db.IdOf(p.Owner)
                p.Filer.CreateMissing = True
            Next

            ' Tables, records and dictionaries first (names are needed to resolve the rest).
            For Each p In items
                If TypeOf p.Obj Is SymbolTable OrElse TypeOf p.Obj Is SymbolTableRecord OrElse TypeOf p.Obj Is DBDictionary Then ReadObject(p)
            Next
            ' Records without an owner belong to their table.
            db.EnsureStandardTablesOnly()
            For Each p In items
                Dim rec = TryCast(p.Obj, SymbolTableRecord)
                If rec IsNot Nothing AndAlso Not p.HasOwner Then rec.mOwner = db.TableIdFor(rec)
            Next
            AttachAll(db, items, Function(o) TypeOf o Is SymbolTableRecord)
            db.mClayer = db.FindRecord(db.LayerTableId, header.GetString("Clayer", "0"))
            db.mTextstyle = db.FindRecord(db.TextStyleTableId, header.GetString("Textstyle", "Standard"))
            db.mCeltype = db.FindRecord(db.LinetypeTableId, header.GetString("Celtype", "ByLayer"))
            Dim nodH = DwgFiler.ParseHandle(header.GetString("NamedObjectsDictionary", "0"))
            If nodH <> 0 AndAlso TypeOf db.FindObject(nodH) Is DBDictionary Then db.mNod = db.IdOf(nodH)
            db.EnsureStandard()
            For Each p In items
                Dim lay = TryCast(p.Obj, LayerTableRecord)
                If lay IsNot Nothing Then lay.ResolveLinetype(True)
            Next

            ' Owners: entities without one go to model space, dictionary entries to the named objects dictionary.
            For Each p In items
                If Not p.HasOwner Then
                    If TypeOf p.Obj Is Entity Then
                        p.Obj.mOwner = db.ModelSpaceId()
                    ElseIf p.Key IsNot Nothing Then
                        p.Obj.mOwner = db.NamedObjectsDictionaryId
                    End If
                End If
            Next
            For Each p In items
                If Not (TypeOf p.Obj Is SymbolTable OrElse TypeOf p.Obj Is SymbolTableRecord OrElse TypeOf p.Obj Is DBDictionary) Then ReadObject(p)
            Next
            AttachAll(db, items, Function(o) Not TypeOf o Is SymbolTableRecord)
            ' Applications named in xdata are registered.
            For Each p In items
                For Each g In p.Obj.mXData
                    Dim app = CStr(g(0).Value)
                    If Not db.IsRegApp(app) Then db.AddRecord(db.RegAppTableId, New RegAppTableRecord() With {.Name = app})
                Next
            Next
            For Each o In db.Objects
                o.mWriteEnabled = False
            Next
            For Each p In items
                p.Obj.mWriteEnabled = False
            Next
            db.SetFilename(IO.Path.GetFullPath(path))
        End Sub

        Private Shared Sub ReadObject(p As Pending)
            p.Obj.ReadFields(p.Filer)
            Dim x As New List(Of List(Of TypedValue))
            Dim grp As List(Of TypedValue) = Nothing
            For Each t In p.Filer.GetAll("XData")
                Dim tv = p.Filer.ParseTypedValue(t)
                If tv.TypeCode = 1001 Then
                    grp = New List(Of TypedValue) From {tv}
                    x.Add(grp)
                ElseIf grp IsNot Nothing Then
                    grp.Add(tv)
                End If
            Next
            p.Obj.mXData = x
            p.Obj.mExtDict = p.Filer.GetObjectId("ExtensionDictionary")
            p.Obj.mErased = False
        End Sub

        ' Adds each object to its owner's list when the owner does not list it yet.
        Private Shared Sub AttachAll(db As Database, items As List(Of Pending), which As Func(Of DBObject, Boolean))
            For Each p In items
                If Not which(p.Obj) OrElse p.Obj.mOwner.IsNull Then Continue For
                Dim owner = db.FindObject(p.Obj.mOwner.HandleValue)
                If owner Is Nothing Then Continue For
                If Not owner.HasChild(p.Obj.ObjectId) Then owner.AttachChild(p.Obj, p.Key)
            Next
        End Sub

        Private Shared Function StartObject(db As Database, line As String, lineNo As Integer) As Pending
            Dim rest = line.Substring(6).Trim()
            Dim key As String = Nothing
            Dim k = rest.IndexOf("key=", StringComparison.OrdinalIgnoreCase)
            If k >= 0 Then
                key = Unescape(rest.Substring(k + 4).Trim())
                rest = rest.Substring(0, k).Trim()
            End If
            Dim parts = rest.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.DwgNeedsRecovery, "line " & lineNo & ": OBJECT without class")
            Dim type = System.Type.GetType("Teigha.DatabaseServices." & parts(0), False, True)
            Dim obj = TryCast(DBObject.CreateByType(type), DBObject)
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.WrongObjectType, "line " & lineNo & ": unknown class " & parts(0))
            Dim p As New Pending With {.Obj = obj, .Filer = New DwgFiler(db), .Line = lineNo, .Key = key}
            For i = 1 To parts.Length - 1
                If parts(i).StartsWith("owner=", StringComparison.OrdinalIgnoreCase) Then
                    p.Owner = DwgFiler.ParseHandle(parts(i).Substring(6))
                    p.HasOwner = p.Owner <> 0
                Else
                    obj.mHandle = DwgFiler.ParseHandle(parts(i))
                End If
            Next
            Return p
        End Function

        ' --- writing ---
        Friend Shared Sub Write(db As Database, path As String)
            Dim sb As New StringBuilder()
            sb.AppendLine(Magic & " 1")
            sb.AppendLine("Version = " & db.mVersion)
            sb.AppendLine("FingerprintGuid = " & db.mFingerprint)
            sb.AppendLine("VersionGuid = " & db.mVersionGuid)
            sb.AppendLine("NamedObjectsDictionary = " & db.NamedObjectsDictionaryId.HandleValue.ToString("X"))
            sb.AppendLine("PlotStyleMode = " & If(db.mPlotStyleMode, "True", "False"))
            sb.AppendLine("Insunits = " & CInt(db.mInsunits).ToString(CultureInfo.InvariantCulture))
            Dim cl = TryCast(db.GetObjectById(db.Clayer), SymbolTableRecord)
            If cl IsNot Nothing Then sb.AppendLine("Clayer = " & Escape(cl.Name))
            Dim ts = TryCast(db.GetObjectById(db.Textstyle), SymbolTableRecord)
            If ts IsNot Nothing Then sb.AppendLine("Textstyle = " & Escape(ts.Name))
            Dim lt = TryCast(db.GetObjectById(db.Celtype), SymbolTableRecord)
            If lt IsNot Nothing Then sb.AppendLine("Celtype = " & Escape(lt.Name))
            For Each obj In db.Objects
                If obj.IsErased Then Continue For
                sb.Append("OBJECT ").Append(obj.GetType().Name).Append(" "c).Append(obj.mHandle.ToString("X"))
                If Not obj.mOwner.IsNull Then sb.Append(" owner=").Append(obj.mOwner.HandleValue.ToString("X"))
                sb.AppendLine()
                Dim f As New DwgFiler(db)
                obj.WriteFields(f)
                If Not obj.ExtensionDictionary.IsNull Then f.Put("ExtensionDictionary", obj.ExtensionDictionary)
                For Each g In obj.mXData
                    For Each tv In g
                        f.PutRaw("XData", DwgFiler.FormatTypedValue(tv))
                    Next
                Next
                For Each kv In f.Items
                    sb.Append("  ").Append(kv.Key).Append(" = ").AppendLine(Escape(kv.Value))
                Next
                sb.AppendLine("END")
            Next
            Dim dir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            File.WriteAllText(path, sb.ToString(), New UTF8Encoding(False))
            db.SetFilename(IO.Path.GetFullPath(path))
        End Sub
    End Class

End Namespace
