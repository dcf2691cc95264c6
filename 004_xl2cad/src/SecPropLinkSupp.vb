' Links drawing quantities to named cells in Excel workbooks. UpdateAll reads the links from
' Xrecords in a named-object dictionary and evaluates each stored expression through
' EvalExpression against the active drawing. It can adjust a numeric result by a stored factor,
' then writes the text into the named range of the target workbook. WrkCol and TmpRec are module
' state rebuilt on every UpdateAll call, so the dictionary is the only lasting store of links.
' Excel is reached by late binding: the code attaches to a running instance or starts a visible
' one.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module SecPropLinkSupp

    ''' <summary>
    ''' One link holds the expression, the workbook path, the defined name of the target cell, a
    ''' factor option and the factor applied to numeric results.
    ''' </summary>
    Private Structure WrkData
        Dim ExpRul As String
        Dim XlsFil As String
        Dim XlsCel As String
        Dim FacOpt As Integer
        Dim FacVal As Single
    End Structure

    ''' <summary>
    ''' EvalExpression declares locals with these names, so it reads and writes none of these
    ''' fields.
    ''' </summary>
    Private ObjKey, ObjTyp, ObjPrp, TmpRul As String
    ''' <summary>
    ''' Key in the drawing's named-object dictionary under which each link is kept as one Xrecord.
    ''' </summary>
    Private Const DicNam As String = "DSXLTOOL3EXP"

    ''' <summary>
    ''' Shared buffer for reading Xrecords, and the loop variable when writing. Because WrkData is a
    ''' structure, adding it to WrkCol stores a copy.
    ''' </summary>
    Private TmpRec As New WrkData
    Private WrkCol As New List(Of WrkData)

    ''' <summary>
    ''' Expressions read "TYPE(KEY).PROPERTY". Text before the last dot is the type, with an
    ''' optional key in parentheses that may hold dots. Text after the last dot is the property. An
    ''' expression without a dot throws. Returns Nothing when the selection fails or nothing
    ''' matches.
    ''' </summary>
    Function EvalExpression(SrcExp As String) As Object

        Dim RetVal As Object = Nothing
        ' Splits at the last dot, so "LAYER(A.B).Length" gives the type "LAYER(A.B)" and the
        ' property "Length".
        Dim NamTok() As String = {SrcExp.Substring(0, SrcExp.LastIndexOf(".")), SrcExp.Substring(SrcExp.LastIndexOf(".") + 1)}
        Dim ObjTyp As String = NamTok(0)
        Dim ObjPrp As String = NamTok(1)
        Dim OpnPrn, ClsPrn As Integer
        Dim ObjKey As String = ""

        ' The key is the text between the first "(" and the first ")". For "LAYER(WALLS)", OpnPrn
        ' is 6 and ClsPrn is 12, so Mid takes 5 characters from position 7, giving "WALLS". The
        ' type is then cut to the OpnPrn - 1 characters before the bracket.
        If InStr(ObjTyp, "(") Then
            OpnPrn = InStr(ObjTyp, "(")
            ClsPrn = InStr(ObjTyp, ")")
            ObjKey = Mid(ObjTyp, OpnPrn + 1, ClsPrn - OpnPrn - 1)
            ObjTyp = SupExtStrings.Left(ObjTyp, OpnPrn - 1, "")
        End If

        Select Case ObjTyp
            ' Counts every block reference in the drawing whose name matches the key (DXF 0 is the
            ' entity type, 2 the block name). The property text is ignored and the result is an
            ' Integer.
            Case "BLOCK" '~ Filtered
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(0, "INSERT"))
                FltLst.Add(New TypedValue(2, ObjKey))
                Dim FltObj As New SelectionFilter(FltLst.ToArray)
                Dim PmtRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(FltObj)
                If PmtRes.Status = PromptStatus.OK Then
                    RetVal = CInt(PmtRes.Value.GetObjectIds.Length)
                End If
            ' Sums a numeric property, read by late-bound name, over every entity on the key layer
            ' (DXF 8). An entity whose read or conversion throws adds nothing, so the result is a
            ' Double that may be 0.
            Case "LAYER" '~ Filtered
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(8, ObjKey))
                Dim FltObj As New SelectionFilter(FltLst.ToArray)
                Dim PmtRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(FltObj)
                If PmtRes.Status = PromptStatus.OK Then
                    Dim TtlDst As Double = 0
                    Dim SrcDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
                        Using SrcTrn As Transaction = SrcDbs.TransactionManager.StartTransaction
                            For Each SrcId As ObjectId In PmtRes.Value.GetObjectIds
                                Dim SrcEnt As Entity = SrcTrn.GetObject(SrcId, OpenMode.ForRead)
                                Try
                                    Dim DstVal As Double = CallByName(SrcEnt, ObjPrp, CallType.Get)
                                    TtlDst += DstVal
                                Catch ex As Exception
                                End Try
                            Next
                        End Using
                    RetVal = TtlDst
                End If
            Case "SYSVAR"
                ' The key is ignored here, and the property text is taken as the system variable
                ' name.
                RetVal = Application.GetSystemVariable(ObjPrp)
            ' Any other type text selects entities carrying DSAC_SRCKEY xdata and keeps those
            ' whose second xdata item equals the key. The type text itself only has to differ from
            ' the cases above.
            Case Else '~ Filtered
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(1001, "DSAC_SRCKEY"))
                Dim FltObj As New SelectionFilter(FltLst.ToArray)
                Dim PmtRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(FltObj)
                If PmtRes.Status = PromptStatus.OK Then
                    Dim SrcIdx() As Short = Nothing
                    Dim DatArr() As Object = Nothing
                    Using SrcTrn As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    For Each SrcId As ObjectId In PmtRes.Value.GetObjectIds
                        Dim SrcEnt As Entity = SrcId.GetObject(OpenMode.ForRead)
                        If XdataGet(SrcEnt, "DSAC_SRCKEY", SrcIdx, DatArr) Then
                            If Not (DatArr(1) = ObjKey) Then Continue For
                            Dim SrcPrb As Dictionary(Of String, String) = Properties(SrcEnt)
                            ' Maps the expression's property to a name in the Properties
                            ' dictionary, and the value stays a String. An unlisted property
                            ' leaves RetVal unchanged, and when several entities match, the last
                            ' one wins.
                            Select Case ObjPrp
                                Case "AREA"
                                    RetVal = SrcPrb("Area")
                                Case "LENGTH"
                                    RetVal = SrcPrb("Length2D")
                                Case "MEASUREMENT"
                                    RetVal = SrcPrb("Measurement")
                                Case "PERIMETER"
                                    RetVal = SrcPrb("Perimeter")
                                Case "TEXTSTRING"
                                    RetVal = SrcPrb("TextString")
                            End Select
                        End If
                    Next
                    End Using
                End If
        End Select
        Return RetVal

    End Function

    ''' <summary>
    ''' Rebuilds WrkCol from the drawing, then pushes each link's current value into its workbook
    ''' cell. With no stored links, Excel is never contacted.
    ''' </summary>
    Sub UpdateAll()

        '---------------------------------------------
        '~ Retrieve Loop Data from Dictionary
        '---------------------------------------------

        WrkCol.Clear()
        Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                Using ActDic As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
                    ' A drawing without the dictionary leaves WrkCol empty, and the rest of the
                    ' method does nothing.
                    If ActDic.Contains(DicNam) Then
                        Using TmpDic As DBDictionary = ActTrn.GetObject(ActDic.GetAt(DicNam), OpenMode.ForRead)
                            Dim DicEnm As DBDictionaryEnumerator = TmpDic.GetEnumerator
                            While DicEnm.MoveNext
                                Using TmpXrc As Xrecord = ActTrn.GetObject(TmpDic.GetAt(DicEnm.Current.Key), OpenMode.ForRead, False)
                                    Dim LstBuf As ResultBufferEnumerator = TmpXrc.Data.GetEnumerator
                                    While LstBuf.MoveNext
                                        Dim TypVal As TypedValue = LstBuf.Current
                                        Dim VarTyp As Short = TypVal.TypeCode
                                        Dim DstVal = TypVal.Value
                                        ' Group codes 300 to 304 fill the expression, workbook,
                                        ' cell name, factor option and factor in turn. Other codes
                                        ' are ignored.
                                        Select Case VarTyp
                                            Case 300
                                                TmpRec.ExpRul = CStr(DstVal)
                                            Case 301
                                                TmpRec.XlsFil = CStr(DstVal)
                                            Case 302
                                                TmpRec.XlsCel = CStr(DstVal)
                                            Case 303
                                                TmpRec.FacOpt = CInt(DstVal)
                                            Case 304
                                                TmpRec.FacVal = CSng(DstVal)
                                        End Select
                                    End While
                                    ' One entry is added per Xrecord, in dictionary order.
                                    WrkCol.Add(TmpRec)
                                End Using
                            End While
                        End Using
                    End If
                End Using
            End Using

        If WrkCol.Count > 0 Then

            Dim XlsApl As Object = Nothing ' Excel.Application

            ' GetObject throws when no Excel instance is running, and the fallback starts one and
            ' makes it visible.
            Try
                XlsApl = GetObject(, "Excel.Application")
            Catch ex As Exception
                XlsApl = CreateObject("Excel.Application")
                XlsApl.Application.Visible = True
            End Try

            ' The module field TmpRec serves as the loop variable here.
            For Each TmpRec In WrkCol

                Dim ValStr As String = ""
                Dim ValObj As Object = EvalExpression(TmpRec.ExpRul)

                Select Case VarType(ValObj)
                    Case VariantType.Single, VariantType.Decimal, VariantType.Double
                        ' Options 1 to 4 add, subtract, multiply or divide by FacVal, and any
                        ' other option leaves the value as is. For an area of 2.5 with option 3
                        ' and factor 1000, the cell gets 2500 written with fifteen decimals.
                        Select Case TmpRec.FacOpt
                            Case 1
                                ValObj += TmpRec.FacVal
                            Case 2
                                ValObj -= TmpRec.FacVal
                            Case 3
                                ValObj *= TmpRec.FacVal
                            Case 4
                                ValObj /= TmpRec.FacVal
                        End Select
                        ValStr = Format(ValObj, "0.000000000000000")
                    ' Booleans, like Nothing from a failed evaluation, leave ValStr empty, so the
                    ' cell is written as empty text.
                    Case VariantType.Boolean
                        '* NO CODE *
                    Case VariantType.Short, VariantType.Integer, VariantType.Long
                        ' Block counts arrive here as Integer and are never scaled.
                        ValStr = Format(ValObj, "0")
                    Case VariantType.String
                        ' Strings, which is what the DSAC_SRCKEY branch returns, are written
                        ' unscaled.
                        ValStr = CStr(ValObj)
                End Select

                Dim WrkIdx As Integer = -1

                ' Workbooks is 1-based. The full path is compared case-insensitively, and the last
                ' match wins.
                For IdxItr As Integer = 1 To XlsApl.Workbooks.Count
                    If XlsApl.Workbooks(IdxItr).FullName.ToUpper = TmpRec.XlsFil.ToUpper Then WrkIdx = IdxItr
                Next

                ' Opening or activating makes the target the active workbook, which the Names
                ' lookup below relies on.
                If WrkIdx = -1 Then
                    XlsApl.Workbooks.Open(TmpRec.XlsFil)
                Else
                    XlsApl.Workbooks(WrkIdx).Activate()
                End If

                ' The named range is selected and written through ActiveCell, so Excel's selection
                ' moves with every link.
                XlsApl.Names(TmpRec.XlsCel).RefersToRange.Select()
                XlsApl.ActiveCell.Value = ValStr

            Next

            ' Only this reference is dropped; Excel and the workbooks stay open and unsaved.
            XlsApl = Nothing

        End If

    End Sub

End Module
