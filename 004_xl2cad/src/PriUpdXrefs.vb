' Finds each external reference whose block holds a reference to a block whose name contains
' "XL2CAD_", then opens and saves each such referenced drawing through a hidden COM application
' instance. The first pass only reads the active drawing's block table inside a transaction and
' collects file paths. The second pass runs only if any paths were found: it opens each existing
' file, reports progress on the command line, and quits the COM instance afterwards.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Collections.Generic

Public Module PriUpdXrefs

    Public Sub ProcessCollection()

        Dim ModFiles As New List(Of String)
        '
        '   Transaction Block
        '
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using t As Transaction = .TransactionManager.StartTransaction()
                '
                '   BlockTable
                '
                Using bt As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                    For Each id As ObjectId In bt
                        Dim tmp As BlockTableRecord = t.GetObject(id, OpenMode.ForRead)

                        If tmp.IsFromExternalReference Then
                            ' Scans the xref block's own entities; the first qualifying block
                            ' reference is enough, after which GoTo Part2 skips the rest and moves
                            ' on to the next block table record.
                            For Each pid As ObjectId In tmp
                                Dim acEnt As Entity = t.GetObject(pid, OpenMode.ForRead)

                                If TypeOf acEnt Is BlockReference Then
                                    Dim br As BlockReference = acEnt
                                    Dim BlkName As String = CType(t.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
                                    ' Empty paths and paths already collected are skipped, so each
                                    ' xref file is queued at most once even if several xref blocks
                                    ' point to it.
                                    If BlkName.Contains("XL2CAD_") AndAlso
                                            ModFiles.Contains(tmp.PathName) = False AndAlso
                                            tmp.PathName.Length > 0 Then
                                        ModFiles.Add(tmp.PathName)
                                        GoTo Part2
                                    End If
                                End If

                            Next
                        End If
Part2:
                    Next
                End Using
            End Using
        End With

        '
        '   Reload Files
        '
        If ModFiles.Count > 0 Then
            Dim Acd As Object = CreateObject(ComAppString(ActEdt()), "")
            Acd.Visible = False
            Try

            For Each Fil As String In ModFiles
                If IO.File.Exists(Fil) Then
                    EchoString(ActEdt(), "DS> Xref [" & Fil & "] Updating.", True)
                    ' DoEvents lets pending window messages be processed between files, so the
                    ' echoed line can appear before the next open.
                    DoEvents()
                    ' Close is given True so the document is saved as it is closed.
                    Acd.Documents.Open(Fil).Close(True)
                Else
                    EchoString(ActEdt(), "DS> Xref [" & Fil & "] Not Found!", True)
                    DoEvents()
                End If
            Next

            Finally
                ' Quit sits in Finally so the hidden instance is shut down even if opening a file
                ' throws.
                Acd.Quit()
                Acd = Nothing
            End Try

        End If

    End Sub

End Module
