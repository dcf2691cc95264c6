' Evaluates rule strings stored in the active drawing and writes each result into a named cell of
' an Excel workbook. UpdateAll loads the Xrecords under the DicNam dictionary into WrkCol. It then
' attaches to a running Excel or starts one, and for each record calls EvalExpression. Numeric
' results can be adjusted by a factor, and every result is turned into text before it is written.
' EvalExpression reads rules of the form PREFIX(arg).CMD and picks a selection filter, a property
' sum or a system variable by the prefix.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Module SecPropLinkSupp

	''' <summary>
	''' Key in the named objects dictionary whose sub-dictionary holds one Xrecord per link.
	''' </summary>
	Const DicNam = "DSXLTOOL3EXP"

	Dim ObjKey As String
	Dim ObjTyp As String
	Dim ObjPrp As String
	Dim TmpRul As String
	''' <summary>
	''' One link: rule (group 300), workbook path (301), defined name (302), factor operation (303)
	''' and factor value (304).
	''' </summary>
	Private Structure WrkData
		Dim ExpRul As String
		Dim XlsFil As String
		Dim XlsCel As String
		Dim FacOpt As Integer
		Dim FacVal As Single
	End Structure
	''' <summary>
	''' Shared across Xrecords and never reset, so a group missing from one Xrecord keeps the
	''' previous record's value; UpdateAll also reuses it as its loop variable.
	''' </summary>
	Dim TmpRec As New WrkData
	Dim WrkCol As New List(Of WrkData)

	Public Function EvalExpression(ByVal SrcExp As String) As Object

		' The rule needs at least one dot, otherwise TmpExp(1) throws. For example,
		' "LAYER(Walls).Area" gives ArgPrp "LAYER(Walls)" and ArgCmd "Area". Text after a second
		' dot is ignored.
		Dim TmpExp As String() = SrcExp.Split("."c)
		Dim ArgPrp As String = TmpExp(0)
		Dim ArgCmd As String = TmpExp(1)
		Dim ArgVlu As String = ""
		' InStr is 1-based. For "BLOCK(Door)", i=6 and j=11, so Mid takes 4 characters from
		' position 7, giving "Door", and ArgPrp keeps the text before the parenthesis.
		If InStr(ArgPrp, "(") Then
			Dim i = InStr(ArgPrp, "(")
			Dim j = InStr(ArgPrp, ")")
			ArgVlu = Mid(ArgPrp, i + 1, j - i - 1)
			ArgPrp = Left(ArgPrp, i - 1, "")
		End If

		' Stays Nothing when the selection fails, the prefix is unmatched or no entity matches,
		' which leaves the cell text empty.
		EvalExpression = Nothing
		Select Case ArgPrp

			Case "BLOCK"
				Dim WrkTyp As New List(Of TypedValue)
				WrkTyp.Add(New TypedValue(DxfCode.Start, "INSERT"))
				WrkTyp.Add(New TypedValue(DxfCode.BlockName, ArgVlu))
				Dim FltTbl As New SelectionFilter(WrkTyp.ToArray())
				Dim SetInf As PromptSelectionResult = ActEdt().SelectAll(FltTbl)
				If SetInf.Status = PromptStatus.OK Then
					' The count is an Integer, so UpdateAll formats it with no decimals and skips
					' the factor.
					EvalExpression = SetInf.Value.GetObjectIds.Length
				End If

			Case "LAYER"
				Dim WrkTyp As New List(Of TypedValue)
				WrkTyp.Add(New TypedValue(DxfCode.LayerName, ArgVlu))
				Dim FltTbl As New SelectionFilter(WrkTyp.ToArray())
				Dim SetInf As PromptSelectionResult = ActEdt().SelectAll(FltTbl)
				If SetInf.Status = PromptStatus.OK Then
					Dim WrkVal As Double = 0
					Dim eWrk = Application.DocumentManager.MdiActiveDocument.Database
						Using tr As Transaction = eWrk.TransactionManager.StartTransaction()
							For Each ObjId As ObjectId In SetInf.Value.GetObjectIds()
								Dim WrkEnt As Entity = DirectCast(tr.GetObject(ObjId, OpenMode.ForRead), Entity)
								Try
									' Reads the property named by ArgCmd through late binding;
									' entities without it, or with a non-numeric value, are
									' skipped by the empty Catch.
									Dim LocVal As Double = CallByName(WrkEnt, ArgCmd, CallType.Get)
									WrkVal += LocVal
								Catch ex As Exception
								End Try
							Next
						End Using
					EvalExpression = WrkVal
				End If

			Case "SYSVAR"
				' The parenthesised argument is ignored here; ArgCmd is the variable name, as in
				' "SYSVAR.LTSCALE".
				EvalExpression = Application.GetSystemVariable(ArgCmd)

			Case Else
				Dim WrkTyp As New List(Of TypedValue)
				WrkTyp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSAC_SRCKEY"))
				Dim FltTbl As New SelectionFilter(WrkTyp.ToArray())
				Dim SetInf As PromptSelectionResult = ActEdt().SelectAll(FltTbl)
				If SetInf.Status = PromptStatus.OK Then
					Dim ResTyp() As Short = Nothing
					Dim ResBuf() As Object = Nothing
					Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
					For Each ObjId As ObjectId In SetInf.Value.GetObjectIds()
						Dim ObjRef As Entity = DirectCast(ObjId.GetObject(OpenMode.ForRead), Entity)
						' An entity matches when element 1 of its DSAC_SRCKEY xdata equals the
						' parenthesised argument. The loop continues, so the last matching
						' entity's value is kept.
						If XdataGet(ObjRef, "DSAC_SRCKEY", ResTyp, ResBuf) AndAlso ResBuf(1) = ArgVlu Then
							Dim PntTbl As Dictionary(Of String, String) = Properties(ObjRef)
							' An unknown command leaves the result unchanged.
							Select Case ArgCmd
								Case "AREA"
									EvalExpression = PntTbl("Area")
								Case "LENGTH"
									EvalExpression = PntTbl("Length2D")
								Case "MEASUREMENT"
									EvalExpression = PntTbl("Measurement")
								Case "PERIMETER"
									EvalExpression = PntTbl("Perimeter")
								Case "TEXTSTRING"
									EvalExpression = PntTbl("TextString")
							End Select
						End If
					Next
					End Using
				End If

		End Select

	End Function
	Public Sub UpdateAll()

		WrkCol.Clear()

		Dim eWrk = Application.DocumentManager.MdiActiveDocument.Database
			Using tr As Transaction = eWrk.TransactionManager.StartTransaction()
				Using ExpMdl As DBDictionary = tr.GetObject(eWrk.NamedObjectsDictionaryId, OpenMode.ForRead)
					If ExpMdl.Contains(DicNam) Then
						Using PrgMod As DBDictionary = tr.GetObject(ExpMdl.GetAt(DicNam), OpenMode.ForRead)
							For Each WrkKey As DBDictionaryEntry In PrgMod
								Using FilTbl As Xrecord = tr.GetObject(PrgMod.GetAt(WrkKey.Key), OpenMode.ForRead, False)
									For Each WrkRfr As TypedValue In FilTbl.Data
										Select Case WrkRfr.TypeCode
											Case 300
												TmpRec.ExpRul = WrkRfr.Value
											Case 301
												TmpRec.XlsFil = WrkRfr.Value
											Case 302
												TmpRec.XlsCel = WrkRfr.Value
											Case 303
												TmpRec.FacOpt = WrkRfr.Value
											Case 304
												TmpRec.FacVal = WrkRfr.Value
										End Select
									Next
									WrkCol.Add(TmpRec)
								End Using
							Next
						End Using
					End If
				End Using
			End Using

		If WrkCol.Count > 0 Then
			Dim eXls As Object = Nothing
			Try
				' Attaches to a running Excel; if none is found, a new visible instance is
				' started. The loop sits in Finally, so it runs on both paths.
				eXls = GetObject(, "Excel.Application")
			Catch ex As Exception
				eXls = CreateObject("Excel.Application")
				eXls.Application.Visible = True
			Finally
				For Each TmpRec In WrkCol
					Dim TmpStr As String = ""
					Dim ObjVal = EvalExpression(TmpRec.ExpRul)
					Select Case VarType(ObjVal)
						Case VariantType.Single, VariantType.Double
							' 1 to 4 add, subtract, multiply or divide by FacVal. For example, an
							' area of 2.5 with option 3 and value 1000 becomes 2500. Any other
							' option leaves the value as is.
							Select Case TmpRec.FacOpt
								Case 1
									ObjVal += TmpRec.FacVal
								Case 2
									ObjVal -= TmpRec.FacVal
								Case 3
									ObjVal *= TmpRec.FacVal
								Case 4
									ObjVal /= TmpRec.FacVal
							End Select
							TmpStr = Format(ObjVal, "0.000000000000000")
						Case VariantType.Short, VariantType.Integer, VariantType.Long
							TmpStr = Format(ObjVal, "0")
						Case VariantType.String
							TmpStr = ObjVal
					End Select

					Dim WrkIdx As Integer = -1
					Dim WrkBks = eXls.Workbooks
					' Workbooks is 1-based; paths are compared case-insensitively, and the last
					' match wins.
					For i As Integer = 1 To WrkBks.Count
						Dim TmpNam As String = WrkBks(i).FullName
						If TmpNam.ToUpper = TmpRec.XlsFil.ToUpper Then WrkIdx = i
					Next
					If WrkIdx = -1 Then
						' Opening also activates the workbook, so both branches leave the target
						' active for the name lookup below.
						eXls.Workbooks.Open(TmpRec.XlsFil)
					Else
						eXls.Workbooks(WrkIdx).Activate()
					End If
					' Selecting the named range makes its top-left cell the ActiveCell that
					' receives the text.
					Dim WrkNam = eXls.Names(TmpRec.XlsCel)
					WrkNam.RefersToRange.Select()
					eXls.ActiveCell.Value = TmpStr
				Next
			End Try
			eXls = Nothing
		End If

	End Sub

End Module
