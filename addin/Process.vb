Imports System.Text

''' <summary>
''' The macro XL2CAD runs in Excel (Run "xl2cad.xla!Process"): it writes the active selection as the
''' drawing records that PriSupport.DrawToBlock reads. Positions are block-local, X to the right and
''' Y downward from the selection's top-left corner, in points times the scale. The style options come
''' from the values AppSupport.DefaultsPut writes (GetSetting "XL2CAD", "XL2CAD").
''' </summary>
Public Module XlaMacros

    Private Const xlNone As Integer = -4142
    Private Const xlLeft As Integer = -4131
    Private Const xlCenter As Integer = -4108
    Private Const xlRight As Integer = -4152
    Private Const xlTop As Integer = -4160
    Private Const xlBottom As Integer = -4107

    Public Sub Process(ByVal ExlApp As Object, ByVal TmpFil As String, ByVal DwgPth As String, ByVal UseScl As Single, ByVal ShoPrg As Boolean)

        Dim SelRng As Object = ExlApp.Selection
        Dim OrgX As Double = SelRng.Left
        Dim OrgY As Double = SelRng.Top

        Dim FilLay As String = StyleValue("FillLayer", "0")
        Dim LinLay As String = StyleValue("LineLayer", "0")
        Dim TxtLay As String = StyleValue("TextLayer", "0")
        Dim DrwGrd As Boolean = StyleFlag("ExcelGrid", False)
        Dim DrwBrd As Boolean = StyleFlag("CellBord", True)
        Dim DrwFil As Boolean = StyleFlag("FillData", True)
        Dim FntFac As Double = Val(StyleValue("FntScale", "0.65"))
        Dim PadDst As Double = 2.0 * UseScl

        Using BinWrt As New BinaryWriter(File.Create(TmpFil), New UTF8Encoding(False))

            For RowInd As Integer = 1 To SelRng.Rows.Count
                For ColInd As Integer = 1 To SelRng.Columns.Count

                    Dim CelObj As Object = SelRng.Cells(RowInd, ColInd)
                    Dim LftX As Double = (CelObj.Left - OrgX) * UseScl
                    Dim TopY As Double = -(CelObj.Top - OrgY) * UseScl
                    Dim CelWid As Double = CelObj.Width * UseScl
                    Dim CelHgt As Double = CelObj.Height * UseScl

                    ' Filled cells as solids, the corners in the order 1-2-4-3 of a SOLID.
                    If DrwFil AndAlso CInt(CelObj.Interior.ColorIndex) <> xlNone Then
                        BinWrt.Write(CShort(4))
                        WritePoint(BinWrt, LftX, TopY - CelHgt)
                        WritePoint(BinWrt, LftX, TopY)
                        WritePoint(BinWrt, LftX + CelWid, TopY - CelHgt)
                        WritePoint(BinWrt, LftX + CelWid, TopY)
                        BinWrt.Write(CInt(CelObj.Interior.Color))
                        WriteText(BinWrt, FilLay)
                    End If

                    ' The grid, or the cell's own borders: left 7, top 8, bottom 9, right 10.
                    For EdgInd As Integer = 7 To 10
                        Dim EdgObj As Object = CelObj.Borders(EdgInd)
                        Dim HasBrd As Boolean = DrwBrd AndAlso CInt(EdgObj.LineStyle) <> xlNone
                        If HasBrd OrElse DrwGrd Then
                            Dim X1 As Double = LftX, Y1 As Double = TopY, X2 As Double = LftX, Y2 As Double = TopY
                            Select Case EdgInd
                                Case 7 : Y2 = TopY - CelHgt
                                Case 8 : X2 = LftX + CelWid
                                Case 9 : Y1 = TopY - CelHgt : Y2 = Y1 : X2 = LftX + CelWid
                                Case 10 : X1 = LftX + CelWid : X2 = X1 : Y2 = TopY - CelHgt
                            End Select
                            BinWrt.Write(CShort(1))
                            WritePoint(BinWrt, X1, Y1)
                            WritePoint(BinWrt, X2, Y2)
                            BinWrt.Write(If(HasBrd, CInt(EdgObj.Color), -8))
                            WriteText(BinWrt, LinLay)
                            WriteText(BinWrt, "Continuous")
                            BinWrt.Write(CSng(If(HasBrd, LineWeight(CInt(EdgObj.Weight)), 0)))
                        End If
                    Next

                    ' The displayed text of the cell as MText, placed by the cell's alignment.
                    Dim CelTxt As String = CStr(CelObj.Text)
                    If CelTxt.Trim.Length > 0 Then
                        Dim HorAli As Integer = CInt(CelObj.HorizontalAlignment)
                        If HorAli <> xlLeft AndAlso HorAli <> xlCenter AndAlso HorAli <> xlRight Then
                            HorAli = If(IsNumeric(CelObj.Value) AndAlso Not TypeOf CelObj.Value Is String, xlRight, xlLeft)
                        End If
                        Dim VerAli As Integer = CInt(CelObj.VerticalAlignment)
                        Dim AttCol As Integer = If(HorAli = xlLeft, 1, If(HorAli = xlCenter, 2, 3))
                        Dim AttRow As Integer = If(VerAli = xlTop, 0, If(VerAli = xlCenter, 1, 2))
                        Dim PosX As Double = If(AttCol = 1, LftX + PadDst, If(AttCol = 2, LftX + CelWid / 2, LftX + CelWid - PadDst))
                        Dim PosY As Double = If(AttRow = 0, TopY - PadDst, If(AttRow = 1, TopY - CelHgt / 2, TopY - CelHgt + PadDst))
                        BinWrt.Write(CShort(3))
                        WritePoint(BinWrt, PosX, PosY)
                        BinWrt.Write(If(CBool(CelObj.WrapText), CelWid - 2 * PadDst, 0.0))
                        BinWrt.Write(CDbl(CelObj.Font.Size) * FntFac * UseScl)
                        BinWrt.Write(CShort(AttRow * 3 + AttCol))
                        BinWrt.Write(CDbl(0.0))
                        WriteText(BinWrt, "")
                        BinWrt.Write(CShort(0))
                        WriteText(BinWrt, CelTxt.Replace(vbCrLf, "\P").Replace(vbLf, "\P"))
                        WriteText(BinWrt, "")
                        BinWrt.Write(CInt(CelObj.Font.Color))
                        WriteText(BinWrt, TxtLay)
                        BinWrt.Write(CShort(0))
                        WriteText(BinWrt, "")
                    End If

                Next
            Next

            BinWrt.Write(CShort(999))

        End Using

    End Sub

    Private Function StyleValue(ByVal KeyNam As String, ByVal DefVal As String) As String
        Dim KeyVal As String = GetSetting("XL2CAD", "XL2CAD", KeyNam, DefVal)
        Return If(KeyVal.Trim.Length = 0, DefVal, KeyVal)
    End Function

    Private Function StyleFlag(ByVal KeyNam As String, ByVal DefVal As Boolean) As Boolean
        Dim KeyVal As String = StyleValue(KeyNam, DefVal.ToString)
        Return KeyVal = "1" OrElse KeyVal.ToUpper = "TRUE"
    End Function

    ' Excel border weights: hairline 1, thin 2, medium -4138, thick 4; as lineweights in 1/100 mm.
    Private Function LineWeight(ByVal BrdWgt As Integer) As Single
        Select Case BrdWgt
            Case 2 : Return 25
            Case -4138 : Return 50
            Case 4 : Return 100
            Case Else : Return 0
        End Select
    End Function

    Private Sub WritePoint(ByVal BinWrt As BinaryWriter, ByVal PntX As Double, ByVal PntY As Double)
        BinWrt.Write(PntX)
        BinWrt.Write(PntY)
    End Sub

    ' Strings are an Int16 character count and the characters.
    Private Sub WriteText(ByVal BinWrt As BinaryWriter, ByVal TxtStr As String)
        BinWrt.Write(CShort(TxtStr.Length))
        BinWrt.Write(TxtStr.ToCharArray)
    End Sub

End Module
