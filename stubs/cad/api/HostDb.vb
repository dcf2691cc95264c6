' Stand-in for the CAD host's entity picking and selection-filter engine (behind Bricscad.EditorInput);
' not the real product. Reaches the drawing only through the database API, Entity.DxfName and Database.Objects.

Imports System.Collections.Generic
Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace CadHostStandIn

    Friend Module HostDb

        ''' <summary>Parses "x,y[,z]" (invariant culture).</summary>
        Friend Function TryParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts As String() = text.Trim().Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i As Integer = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        ''' <summary>The live object with this handle (hex text), or Nothing.</summary>
        Friend Function ObjectByHandle(db As Database, hex As String) As DBObject
            Dim value As Long
            hex = hex.Trim()
            If hex.StartsWith("(") AndAlso hex.EndsWith(")") Then hex = hex.Substring(1, hex.Length - 2)
            If Not Long.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, value) Then Return Nothing
            For Each o As DBObject In db.Objects
                If o.Handle.Value = value Then
                    If o.IsErased Then Return Nothing
                    Return o
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>"handle [x,y[,z]]": the entity (a picked point after the handle is not kept).</summary>
        Friend Function EntityFromAnswer(db As Database, line As String) As Entity
            Dim parts As String() = line.Trim().Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Return Nothing
            Return TryCast(ObjectByHandle(db, parts(0)), Entity)
        End Function

        ''' <summary>True when the entity lies directly in model space or a paper-space layout.</summary>
        Friend Function IsInLayout(ent As Entity) As Boolean
            Dim owner As BlockTableRecord = TryCast(ent.Database.GetObjectById(ent.OwnerId), BlockTableRecord)
            Return owner IsNot Nothing AndAlso owner.IsLayout
        End Function

        ''' <summary>Entities of the current space (model space).</summary>
        Friend Function SpaceEntities(db As Database) As List(Of Entity)
            Dim space As ObjectId = db.CurrentSpaceId
            If space.IsNull Then space = db.ModelSpaceId
            Dim list As New List(Of Entity)
            For Each o As DBObject In db.Objects
                Dim ent As Entity = TryCast(o, Entity)
                If ent IsNot Nothing AndAlso Not ent.IsErased AndAlso ent.OwnerId = space Then list.Add(ent)
            Next
            Return list
        End Function

        ''' <summary>Entities of every layout (model and paper space).</summary>
        Friend Function LayoutEntities(db As Database) As List(Of Entity)
            Dim list As New List(Of Entity)
            For Each o As DBObject In db.Objects
                Dim ent As Entity = TryCast(o, Entity)
                If ent IsNot Nothing AndAlso Not ent.IsErased AndAlso IsInLayout(ent) Then list.Add(ent)
            Next
            Return list
        End Function

        ''' <summary>All filter conditions hold (DXF 0, 2, 8, 1001, 1000; other codes are ignored).</summary>
        Friend Function Matches(ent As Entity, values As TypedValue()) As Boolean
            For Each tv As TypedValue In values
                Dim pattern As String = If(tv.Value Is Nothing, "", tv.Value.ToString())
                Select Case CInt(tv.TypeCode)
                    Case 0
                        If Not WildMatch(ent.DxfName, pattern) Then Return False
                    Case 2
                        Dim br As BlockReference = TryCast(ent, BlockReference)
                        If br Is Nothing Then Return False
                        If Not WildMatch(BlockName(br), pattern) Then Return False
                    Case 8
                        If Not WildMatch(ent.Layer, pattern) Then Return False
                    Case 1001
                        Dim hit As Boolean = False
                        For Each x As TypedValue In XDataOf(ent)
                            If x.TypeCode = 1001 AndAlso WildMatch(CStr(x.Value), pattern) Then hit = True : Exit For
                        Next
                        If Not hit Then Return False
                    Case 1000
                        Dim hit As Boolean = False
                        For Each x As TypedValue In XDataOf(ent)
                            If x.TypeCode = 1000 AndAlso x.Value IsNot Nothing AndAlso WildMatch(x.Value.ToString(), pattern) Then hit = True : Exit For
                        Next
                        If Not hit Then Return False
                End Select
            Next
            Return True
        End Function

        Private Function BlockName(br As BlockReference) As String
            Dim btr As BlockTableRecord = TryCast(br.Database.GetObjectById(br.BlockTableRecord), BlockTableRecord)
            If btr Is Nothing Then Return ""
            Return btr.Name
        End Function

        Private Function XDataOf(ent As Entity) As List(Of TypedValue)
            Dim list As New List(Of TypedValue)
            Dim rb As ResultBuffer = ent.XData
            If rb Is Nothing Then Return list
            For Each tv As TypedValue In rb
                list.Add(tv)
            Next
            Return list
        End Function

        ''' <summary>AutoCAD wildcard match, case-insensitive: comma lists, * ? # @ . ~ [..] and ` escapes.</summary>
        Friend Function WildMatch(text As String, pattern As String) As Boolean
            If text Is Nothing Then text = ""
            Dim upper As String = text.ToUpperInvariant()
            For Each alt As String In SplitPattern(pattern)
                Dim p As String = alt
                Dim negate As Boolean = False
                If p.StartsWith("~") Then negate = True : p = p.Substring(1)
                Dim hit As Boolean = upper Like ToLike(p.ToUpperInvariant())
                If hit Xor negate Then Return True
            Next
            Return False
        End Function

        Private Function SplitPattern(pattern As String) As List(Of String)
            Dim list As New List(Of String)
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            While i < pattern.Length
                Dim c As Char = pattern(i)
                If c = "`"c AndAlso i + 1 < pattern.Length Then
                    sb.Append(c).Append(pattern(i + 1)) : i += 2 : Continue While
                End If
                If c = ","c Then
                    list.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            list.Add(sb.ToString())
            Return list
        End Function

        Private Function ToLike(p As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            While i < p.Length
                Dim c As Char = p(i)
                Select Case c
                    Case "`"c
                        If i + 1 < p.Length Then sb.Append("[" & p(i + 1) & "]") : i += 1
                    Case "@"c
                        sb.Append("[A-Z]")
                    Case "."c
                        sb.Append("[!A-Z0-9]")
                    Case "#"c, "*"c, "?"c
                        sb.Append(c)
                    Case "["c
                        Dim close As Integer = p.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            sb.Append("[[]")
                        Else
                            Dim body As String = p.Substring(i + 1, close - i - 1)
                            If body.StartsWith("~") Then body = "!" & body.Substring(1)
                            sb.Append("[" & body & "]")
                            i = close
                        End If
                    Case Else
                        sb.Append(c)
                End Select
                i += 1
            End While
            Return sb.ToString()
        End Function

        ''' <summary>Name of the database's current layer (CLAYER).</summary>
        Friend Function CurrentLayerName(db As Database) As String
            Dim rec As SymbolTableRecord = TryCast(db.GetObjectById(db.Clayer), SymbolTableRecord)
            If rec Is Nothing Then Return "0"
            Return rec.Name
        End Function

        Friend Sub SetCurrentLayer(db As Database, name As String)
            For Each o As DBObject In db.Objects
                Dim rec As LayerTableRecord = TryCast(o, LayerTableRecord)
                If rec IsNot Nothing AndAlso Not rec.IsErased AndAlso String.Equals(rec.Name, name, StringComparison.OrdinalIgnoreCase) Then
                    db.Clayer = rec.ObjectId
                    Return
                End If
            Next
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "Layer not found: " & name)
        End Sub

    End Module

End Namespace
