' Finds the external references in the active drawing that contain XL2CAD_ blocks, then opens and
' closes each of those drawings in a separate hidden editor instance. A read-only transaction over
' the block table gathers the xref paths. A COM session then visits each path, reporting progress
' or missing files on the command line. The session is always quit, even if opening a drawing
' throws.
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.LayerServices
Imports Teigha.Geometry
Imports Teigha.Windows
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput
Imports Bricscad.LayerManager
Imports Bricscad.Runtime


Module PriUpdXrefs

    Public Sub ProcessCollection()

        ' Holds the distinct, non-empty xref paths found, in the order their block definitions are
        ' met in the block table.
        Dim colStr As New List(Of String)

        Dim dbsCur As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using doc As Transaction = dbsCur.TransactionManager.StartTransaction
            Using bktTabl As BlockTable = dbsCur.BlockTableId.GetObject(OpenMode.ForRead)
                For Each bktTablId As ObjectId In bktTabl
                    Dim bktTablRec As BlockTableRecord = doc.GetObject(bktTablId, OpenMode.ForRead)
                    ' Only xref block definitions are scanned; the contents of ordinary blocks and
                    ' layouts are never looked at.
                    If bktTablRec.IsFromExternalReference = True Then
                        For Each bkt As ObjectId In bktTablRec
                            Dim ent As Entity = doc.GetObject(bkt, OpenMode.ForRead)
                            If TypeOf (ent) Is BlockReference Then
                                Dim bktRef As BlockReference = ent
                                Dim bktRec As BlockTableRecord = doc.GetObject(bktRef.BlockTableRecord, OpenMode.ForRead)
                                ' One XL2CAD_ reference inside the xref is enough to queue the
                                ' xref's path, so Exit For stops scanning the rest of that xref's
                                ' entities.
                                If bktRec.Name.Contains("XL2CAD_") = True Then
                                    If colStr.Contains(bktTablRec.PathName) = False AndAlso bktTablRec.PathName.Length > 0 Then
                                        colStr.Add(bktTablRec.PathName)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End Using
        End Using


        If colStr.Count > 0 Then
            ' The COM program ID comes from the active editor, so the hidden instance is of the
            ' same editor type that is running.
            Dim AcadApp As Object = CreateObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt), "")
            AcadApp.Visible = False
            Try
            For Each strPth As String In colStr
                If System.IO.File.Exists(strPth) = True Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref [" & strPth & "] Updating.", True)
                    SupGenSystem.DoEvents()
                    ' Each drawing is opened and closed at once with True passed to Close, and
                    ' none of its contents are read or changed here.
                    Dim AcadDocm As Object = AcadApp.Documents.Open(strPth)
                    AcadDocm.Close(True)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref [" & strPth & "] Not Found!", True)
                    SupGenSystem.DoEvents()
                End If
            Next
            Finally
            ' Quit sits in Finally so the hidden instance does not keep running when opening or
            ' closing a drawing fails.
            AcadApp.Quit()
            AcadApp = Nothing
            End Try
        End If

    End Sub

End Module
