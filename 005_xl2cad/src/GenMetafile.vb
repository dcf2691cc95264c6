Imports System.IO
Imports System.Text
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports CadColor = Teigha.Colors.Color

''' <summary>Reads a placeable Windows metafile (WMF) into drawing entities.</summary>
Public Module GenMetafile

    ' Record functions handled; every other record is skipped.
    Private Const META_EOF As Integer = &H0
    Private Const META_SETTEXTCOLOR As Integer = &H209
    Private Const META_SETWINDOWORG As Integer = &H20B
    Private Const META_SETWINDOWEXT As Integer = &H20C
    Private Const META_LINETO As Integer = &H213
    Private Const META_MOVETO As Integer = &H214
    Private Const META_SELECTOBJECT As Integer = &H12D
    Private Const META_DELETEOBJECT As Integer = &H1F0
    Private Const META_ELLIPSE As Integer = &H418
    Private Const META_RECTANGLE As Integer = &H41B
    Private Const META_TEXTOUT As Integer = &H521
    Private Const META_POLYGON As Integer = &H324
    Private Const META_POLYLINE As Integer = &H325
    Private Const META_EXTTEXTOUT As Integer = &HA32
    Private Const META_CREATEPENINDIRECT As Integer = &H2FA
    Private Const META_CREATEFONTINDIRECT As Integer = &H2FB
    Private Const META_CREATEBRUSHINDIRECT As Integer = &H2FC
    ' Other object-creating records: they only take a slot in the object table.
    Private ReadOnly OtherCreates As Integer() = {&HF7, &H142, &H1F9, &H6FF}

    ' A graphics object of the metafile's object table.
    Private Class GdiObject
        Public Kind As Integer          ' 1 pen, 2 brush, 3 font, 0 other
        Public Style As Integer
        Public Width As Integer
        Public Color As Integer         ' COLORREF 0x00BBGGRR
        Public Height As Integer
    End Class

    ' Current drawing state while the records are read.
    Private Class PlayState
        Public Pen As New GdiObject With {.Kind = 1, .Style = 0, .Width = 0, .Color = 0}
        Public Brush As New GdiObject With {.Kind = 2, .Style = 0, .Color = &HFFFFFF}
        Public Font As New GdiObject With {.Kind = 3, .Height = 12}
        Public TextColor As Integer = 0
        Public OrgX As Double = 0, OrgY As Double = 0
        Public ExtX As Double = 0, ExtY As Double = 0
        Public PosX As Integer = 0, PosY As Integer = 0
        Public Objects As New List(Of GdiObject)
        ' Placeable header: bounding box in logical units and units per inch.
        Public Left As Double, Top As Double, Right As Double, Bottom As Double, Inch As Double
        Public Scale As Double
    End Class

    ''' <summary>
    ''' Converts a placeable WMF into entities that are not yet in a database. Units are points
    ''' (1/72 inch) times Scale, Y up, the lower left of the metafile's bounding box at the origin.
    ''' Handles polylines, polygons, lines, rectangles, ellipses and text; outlines use the
    ''' current pen, fills (solids or hatches) the current brush.
    ''' </summary>
    Public Function ImportWMF(ByVal WmfFile As String, ByVal Scale As Double) As List(Of Entity)
        Dim Res As New List(Of Entity)
        Dim Sta As New PlayState With {.Scale = If(Scale = 0, 1.0, Scale)}
        Using Rdr As New BinaryReader(File.OpenRead(WmfFile))
            If Rdr.BaseStream.Length < 40 OrElse Rdr.ReadUInt32() <> &H9AC6CDD7UI Then Return Res
            Rdr.ReadInt16()
            Sta.Left = Rdr.ReadInt16() : Sta.Top = Rdr.ReadInt16()
            Sta.Right = Rdr.ReadInt16() : Sta.Bottom = Rdr.ReadInt16()
            Sta.Inch = Rdr.ReadUInt16()
            If Sta.Inch = 0 Then Sta.Inch = 1440
            Rdr.ReadUInt32() : Rdr.ReadUInt16()
            ' META_HEADER: type, header size in words, then the rest of the header.
            Rdr.ReadUInt16()
            Dim HdrWords As Integer = Rdr.ReadUInt16()
            Rdr.BaseStream.Seek(22 + HdrWords * 2, SeekOrigin.Begin)
            Do While Rdr.BaseStream.Position + 6 <= Rdr.BaseStream.Length
                Dim RecPos As Long = Rdr.BaseStream.Position
                Dim RecWords As Long = Rdr.ReadUInt32()
                Dim Fun As Integer = Rdr.ReadUInt16()
                If Fun = META_EOF OrElse RecWords < 3 Then Exit Do
                Dim Prm As Integer() = ReadParams(Rdr, CInt(Math.Min(RecWords - 3, (Rdr.BaseStream.Length - Rdr.BaseStream.Position) \ 2)))
                Try
                    PlayRecord(Fun, Prm, Sta, Res)
                Catch
                    ' A malformed record is skipped.
                End Try
                Rdr.BaseStream.Seek(RecPos + RecWords * 2, SeekOrigin.Begin)
            Loop
        End Using
        Return Res
    End Function

    Private Function ReadParams(ByVal Rdr As BinaryReader, ByVal Cnt As Integer) As Integer()
        Dim Res(Math.Max(Cnt, 0) - 1) As Integer
        For Idx As Integer = 0 To Cnt - 1
            Res(Idx) = Rdr.ReadInt16()
        Next
        Return Res
    End Function

    Private Sub PlayRecord(ByVal Fun As Integer, ByVal Prm As Integer(), ByVal Sta As PlayState, ByVal Res As List(Of Entity))
        Select Case Fun
            Case META_SETWINDOWORG
                Sta.OrgY = Prm(0) : Sta.OrgX = Prm(1)
            Case META_SETWINDOWEXT
                Sta.ExtY = Prm(0) : Sta.ExtX = Prm(1)
            Case META_SETTEXTCOLOR
                Sta.TextColor = Dword(Prm, 0)
            Case META_MOVETO
                Sta.PosY = Prm(0) : Sta.PosX = Prm(1)
            Case META_LINETO
                Dim Pts As New List(Of Point3d) From {Map(Sta, Sta.PosX, Sta.PosY), Map(Sta, Prm(1), Prm(0))}
                Outline(Sta, Res, Pts, False)
                Sta.PosY = Prm(0) : Sta.PosX = Prm(1)
            Case META_POLYLINE, META_POLYGON
                Dim Cnt As Integer = Prm(0)
                Dim Pts As New List(Of Point3d)
                For Idx As Integer = 0 To Cnt - 1
                    Pts.Add(Map(Sta, Prm(1 + Idx * 2), Prm(2 + Idx * 2)))
                Next
                If Fun = META_POLYGON Then
                    Fill(Sta, Res, Pts)
                    Outline(Sta, Res, Pts, True)
                Else
                    Outline(Sta, Res, Pts, False)
                End If
            Case META_RECTANGLE
                ' bottom, right, top, left
                Dim Pts As New List(Of Point3d) From {
                    Map(Sta, Prm(3), Prm(0)), Map(Sta, Prm(1), Prm(0)), Map(Sta, Prm(1), Prm(2)), Map(Sta, Prm(3), Prm(2))}
                Fill(Sta, Res, Pts)
                Outline(Sta, Res, Pts, True)
            Case META_ELLIPSE
                Ellipse(Sta, Res, Map(Sta, Prm(3), Prm(2)), Map(Sta, Prm(1), Prm(0)))
            Case META_TEXTOUT
                Dim Len As Integer = Prm(0)
                Dim Txt As String = ParamString(Prm, 1, Len)
                Dim Idx As Integer = 1 + (Len + 1) \ 2
                AddText(Sta, Res, Prm(Idx + 1), Prm(Idx), Txt)
            Case META_EXTTEXTOUT
                Dim Len As Integer = Prm(2)
                Dim Opt As Integer = Prm(3)
                Dim Idx As Integer = 4
                ' ETO_OPAQUE or ETO_CLIPPED: a rectangle comes before the string.
                If (Opt And &H6) <> 0 Then Idx += 4
                AddText(Sta, Res, Prm(1), Prm(0), ParamString(Prm, Idx, Len))
            Case META_CREATEPENINDIRECT
                AddObject(Sta, New GdiObject With {.Kind = 1, .Style = Prm(0) And &HFF, .Width = Prm(1), .Color = Dword(Prm, 3)})
            Case META_CREATEBRUSHINDIRECT
                AddObject(Sta, New GdiObject With {.Kind = 2, .Style = Prm(0), .Color = Dword(Prm, 1)})
            Case META_CREATEFONTINDIRECT
                AddObject(Sta, New GdiObject With {.Kind = 3, .Height = Math.Abs(Prm(0))})
            Case META_SELECTOBJECT
                Dim Idx As Integer = Prm(0)
                If Idx >= 0 AndAlso Idx < Sta.Objects.Count AndAlso Sta.Objects(Idx) IsNot Nothing Then
                    Dim Obj As GdiObject = Sta.Objects(Idx)
                    Select Case Obj.Kind
                        Case 1 : Sta.Pen = Obj
                        Case 2 : Sta.Brush = Obj
                        Case 3 : Sta.Font = Obj
                    End Select
                End If
            Case META_DELETEOBJECT
                Dim Idx As Integer = Prm(0)
                If Idx >= 0 AndAlso Idx < Sta.Objects.Count Then Sta.Objects(Idx) = Nothing
            Case Else
                If Array.IndexOf(OtherCreates, Fun) >= 0 Then AddObject(Sta, New GdiObject With {.Kind = 0})
        End Select
    End Sub

    ' A new object takes the lowest free slot of the object table.
    Private Sub AddObject(ByVal Sta As PlayState, ByVal Obj As GdiObject)
        Dim Idx As Integer = Sta.Objects.IndexOf(Nothing)
        If Idx < 0 Then
            Sta.Objects.Add(Obj)
        Else
            Sta.Objects(Idx) = Obj
        End If
    End Sub

    Private Function Dword(ByVal Prm As Integer(), ByVal Idx As Integer) As Integer
        Return (Prm(Idx) And &HFFFF) Or ((Prm(Idx + 1) And &HFFFF) << 16)
    End Function

    ' Bytes packed two per parameter word, as ANSI text.
    Private Function ParamString(ByVal Prm As Integer(), ByVal First As Integer, ByVal Len As Integer) As String
        Dim Bts(Math.Max(Len, 0) - 1) As Byte
        For Idx As Integer = 0 To Len - 1
            Dim Wrd As Integer = Prm(First + Idx \ 2) And &HFFFF
            Bts(Idx) = CByte(If(Idx Mod 2 = 0, Wrd And &HFF, (Wrd >> 8) And &HFF))
        Next
        Dim Enc As Encoding
        Try
            Enc = Encoding.GetEncoding(1252)
        Catch
            Enc = Encoding.GetEncoding(28591)
        End Try
        Return Enc.GetString(Bts).TrimEnd(ChrW(0))
    End Function

    ' Logical coordinates to drawing units (points * scale, Y up, box lower left at 0,0).
    Private Function Map(ByVal Sta As PlayState, ByVal X As Double, ByVal Y As Double) As Point3d
        Dim Dx As Double = X, Dy As Double = Y
        If Sta.ExtX <> 0 AndAlso Sta.ExtY <> 0 Then
            Dx = (X - Sta.OrgX) * (Sta.Right - Sta.Left) / Sta.ExtX + Sta.Left
            Dy = (Y - Sta.OrgY) * (Sta.Bottom - Sta.Top) / Sta.ExtY + Sta.Top
        End If
        Dim Fac As Double = 72.0 / Sta.Inch * Sta.Scale
        Return New Point3d((Dx - Sta.Left) * Fac, (Sta.Bottom - Dy) * Fac, 0)
    End Function

    ' A length in logical X units to drawing units.
    Private Function MapLen(ByVal Sta As PlayState, ByVal Len As Double) As Double
        Dim Fac As Double = 72.0 / Sta.Inch * Sta.Scale
        If Sta.ExtX <> 0 Then Len = Len * Math.Abs((Sta.Right - Sta.Left) / Sta.ExtX)
        Return Math.Abs(Len) * Fac
    End Function

    Private Function RgbColor(ByVal ColRef As Integer) As CadColor
        Return CadColor.FromRgb(CByte(ColRef And &HFF), CByte((ColRef >> 8) And &HFF), CByte((ColRef >> 16) And &HFF))
    End Function

    ' Draws an outline with the current pen (PS_NULL draws nothing).
    Private Sub Outline(ByVal Sta As PlayState, ByVal Res As List(Of Entity), ByVal Pts As List(Of Point3d), ByVal Closed As Boolean)
        If Sta.Pen.Style = 5 OrElse Pts.Count < 2 Then Return
        Dim Ent As Entity
        If Pts.Count = 2 AndAlso Not Closed AndAlso Sta.Pen.Width <= 1 Then
            Ent = New Line(Pts(0), Pts(1))
        Else
            Dim Pli As Polyline = SupExtBlockRec.MakePolyline(Pts, Nothing)
            Pli.Closed = Closed
            If Sta.Pen.Width > 1 Then Pli.ConstantWidth = MapLen(Sta, Sta.Pen.Width)
            Ent = Pli
        End If
        Ent.Color = RgbColor(Sta.Pen.Color)
        Res.Add(Ent)
    End Sub

    ' Fills an area with the current brush (BS_NULL fills nothing): solids up to four corners,
    ' a solid hatch beyond.
    Private Sub Fill(ByVal Sta As PlayState, ByVal Res As List(Of Entity), ByVal Pts As List(Of Point3d))
        If Sta.Brush.Style = 1 OrElse Pts.Count < 3 Then Return
        Dim Ent As Entity
        If Pts.Count = 3 Then
            Ent = SupExtBlockRec.MakeSolid(Pts)
        ElseIf Pts.Count = 4 Then
            ' Solid corners run 0,1,3,2 around the outline.
            Ent = SupExtBlockRec.MakeSolid(New List(Of Point3d) From {Pts(0), Pts(1), Pts(3), Pts(2)})
        Else
            Dim HatObj As New Hatch
            SupExtBlockRec.FillHatch(HatObj, Pts, "SOLID", 1.0, 0.0, False, False)
            Ent = HatObj
        End If
        Ent.Color = RgbColor(Sta.Brush.Color)
        Res.Add(Ent)
    End Sub

    ' An ellipse in the box P1..P2: a circle when round, else a closed polyline.
    Private Sub Ellipse(ByVal Sta As PlayState, ByVal Res As List(Of Entity), ByVal P1 As Point3d, ByVal P2 As Point3d)
        Dim Cen As New Point3d((P1.X + P2.X) / 2, (P1.Y + P2.Y) / 2, 0)
        Dim Rx As Double = Math.Abs(P2.X - P1.X) / 2
        Dim Ry As Double = Math.Abs(P2.Y - P1.Y) / 2
        If Rx <= 0 OrElse Ry <= 0 Then Return
        Dim Pts As New List(Of Point3d)
        For Idx As Integer = 0 To 35
            Dim Ang As Double = Idx * Math.PI / 18
            Pts.Add(New Point3d(Cen.X + Rx * Math.Cos(Ang), Cen.Y + Ry * Math.Sin(Ang), 0))
        Next
        Dim Round As Boolean = Math.Abs(Rx - Ry) <= Math.Max(Rx, Ry) * 0.01
        If Sta.Brush.Style <> 1 Then
            Dim HatObj As New Hatch
            SupExtBlockRec.FillHatch(HatObj, Pts, "SOLID", 1.0, 0.0, False, False)
            HatObj.Color = RgbColor(Sta.Brush.Color)
            Res.Add(HatObj)
        End If
        If Sta.Pen.Style = 5 Then Return
        If Round Then
            Dim CirObj As New Circle(Cen, Vector3d.ZAxis, (Rx + Ry) / 2)
            CirObj.Color = RgbColor(Sta.Pen.Color)
            Res.Add(CirObj)
        Else
            Outline(Sta, Res, Pts, True)
        End If
    End Sub

    ' A text at logical X,Y (top left), height from the current font.
    Private Sub AddText(ByVal Sta As PlayState, ByVal Res As List(Of Entity), ByVal X As Integer, ByVal Y As Integer, ByVal Txt As String)
        If String.IsNullOrEmpty(Txt) OrElse Txt.Trim.Length = 0 Then Return
        Dim Mtx As New MText
        Mtx.Location = Map(Sta, X, Y)
        Mtx.Attachment = AttachmentPoint.TopLeft
        Dim Hgt As Double = MapLen(Sta, If(Sta.Font.Height > 0, Sta.Font.Height, 12))
        Mtx.TextHeight = If(Hgt > 0, Hgt * 0.75, 1.0)
        Mtx.Width = 0
        Mtx.Contents = Txt.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
        Mtx.Color = RgbColor(Sta.TextColor)
        Res.Add(Mtx)
    End Sub

End Module
