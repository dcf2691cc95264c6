' Reads, replaces and refreshes the image file behind a RasterImageDef. Both SetBitmap forms
' unload the definition and change its file, either by writing a new bitmap over the active file
' or by pointing SourceFileName at another file. They then reload it and call ReferenceUpdate so
' that the images using it are redrawn. ReferenceCount and ReferenceUpdate find those images the
' same way: a SelectAll through the active editor filtered on entity type IMAGE, then a match on
' ImageDefId.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput

Public Module SupExtRasterDef

#Region "Internal"

	'*****************************************************************************
	Public Function GetBitmap(ImgDef As RasterImageDef) As System.Drawing.Bitmap

		With ImgDef
			Return SupExtImage.LoadByStream(.ActiveFileName) 'Make copy.
		End With
	End Function

	'*****************************************************************************
	Public Function ReferenceCount(ImgDef As RasterImageDef) As Integer
		Dim SelFlt As SelectionFilter
		Dim SelRes As PromptSelectionResult
		Dim OkuVal As Integer
		Dim FltLst As New List(Of TypedValue)

		' DXF group code 0 filters on entity type, so only raster image entities are selected. If
		' SelectAll finds none or does not return OK, the count stays 0. Opening each image needs
		' an active transaction.
		OkuVal = 0
		With FltLst
			.Add(New TypedValue(0, "IMAGE"))
		End With
		SelFlt = New SelectionFilter(FltLst.ToArray)
		SelRes = SupExtEditor.ActEdt.SelectAll(SelFlt)
		If SelRes.Status = PromptStatus.OK Then
			For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
				Dim ImgObj As RasterImage

				ImgObj = ObjId.GetObject(OpenMode.ForRead)
				If ImgObj.ImageDefId.Equals(ImgDef.ObjectId) Then OkuVal += 1
			Next
		End If

		Return OkuVal
	End Function

	'*****************************************************************************
	Public Sub ReferenceUpdate(ImgDef As RasterImageDef)
		Dim SelFlt As SelectionFilter
		Dim SelRes As PromptSelectionResult
		Dim FltLst As New List(Of TypedValue)

		With FltLst
			.Add(New TypedValue(0, "IMAGE"))
		End With
		SelFlt = New SelectionFilter(FltLst.ToArray)
		SelRes = SupExtEditor.ActEdt.SelectAll(SelFlt)
		If SelRes.Status = PromptStatus.OK Then
			For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
				Dim ImgObj As RasterImage

				' Every image is opened for read; only those that use ImgDef are opened for write.
				' Both display flags are switched off and on so that the images using ImgDef
				' are redrawn.
				ImgObj = ObjId.GetObject(OpenMode.ForRead)
				If ImgObj.ImageDefId.Equals(ImgDef.ObjectId) Then
					ImgObj.UpgradeOpen()
					ImgObj.ShowImage = False
					ImgObj.Visible = False
					ImgObj.Visible = True
					ImgObj.ShowImage = True
					SupExtEntity.Update(ImgObj)
				End If
			Next
		End If

	End Sub


	'*****************************************************************************
	Public Sub SetBitmap(ImgDef As RasterImageDef,
									NewBmp As System.Drawing.Bitmap)

		' The definition is unloaded before the file at ActiveFileName is overwritten and loaded
		' after, so it reads the new bitmap from disk. The file itself is replaced for anything
		' else that uses it.
		With ImgDef
			.UpgradeOpen()
			.Unload(True)
			SupExtImage.SaveByStream(NewBmp, .ActiveFileName)
			.Load()
			ReferenceUpdate(ImgDef)
		End With
	End Sub

	'*****************************************************************************
	Public Sub SetBitmap(ImgDef As RasterImageDef, FilNam As String)

		With ImgDef
			.UpgradeOpen()
			.Unload(True)
			.SourceFileName = FilNam
			.Load()
			ReferenceUpdate(ImgDef)
		End With
	End Sub

	'*****************************************************************************
	Public Sub Unload(ByRef ImgDic As Teigha.DatabaseServices.DBDictionary,
					  FilNam As String)
		Dim DicEnt As System.Collections.DictionaryEntry
		Dim ImgDef As RasterImageDef

		' Every entry is opened for write and assigned to a RasterImageDef, so the dictionary is
		' expected to hold only image definitions. The name test ignores case through ToUpper, so
		' a stored Img\a.png matches a FilNam of IMG\A.PNG. Matching definitions are unloaded but
		' stay in the dictionary.
		If ImgDic.Count <= 0 Then Exit Sub
		Using Etr As DbDictionaryEnumerator = ImgDic.GetEnumerator
			While Etr.MoveNext
				DicEnt = Etr.Current
				ImgDef = DicEnt.Value.GetObject(OpenMode.ForWrite)
				If ImgDef.SourceFileName.ToUpper = FilNam.ToUpper Then
					ImgDef.Unload(False)
				End If
			End While
		End Using
	End Sub

#End Region

End Module
