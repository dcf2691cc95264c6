Imports _
    Autodesk.AutoCAD.ApplicationServices.Application,
    Autodesk.AutoCAD.ApplicationServices,
    Autodesk.AutoCAD.EditorInput,
    Autodesk.AutoCAD.Geometry,
    Autodesk.AutoCAD.DatabaseServices,
    Autodesk.AutoCAD.Runtime

''' <summary>
''' Lets the user pick an insert and, when its block name starts with XL2CAD and it carries
''' DSTP_XL2CAD xdata, opens the workbook that the xdata links to. LinkDataEval turns the xdata
''' values into a file and a range name, and AppMod picks how to open them: through Excel COM,
''' showing the range, or with the system's default program.
''' </summary>
Public Module PriLaunch
    Public Sub LaunchAppDoc()
        Dim Pe_Ent As New PromptEntityOptions(vbCrLf & "DS> Select Object To Launch:")
        Pe_Ent.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        ' True requests an exact class match, so subclasses of BlockReference are rejected too.
        Pe_Ent.AddAllowedClass(GetType(BlockReference), True)
        Dim Per_Ent = ActEdt.GetEntity(Pe_Ent)
        ' A cancelled or failed pick ends the command with nothing opened.
        If Per_Ent.Status <> PromptStatus.OK Then Exit Sub
        Using tro As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Bre As BlockReference = Per_Ent.ObjectId.GetObject(OpenMode.ForRead)

            ' The prefix test ignores case, and any other insert is skipped without a message.
            If Bre.Name.ToUpper.StartsWith("XL2CAD") Then
                Dim Art() As Short = Nothing
                Dim Arv() As Object = Nothing
                Dim Xrd As New Dictionary(Of String, String)
                If XdataGet(Bre, "DSTP_XL2CAD", Art, Arv) Then
                    Dim LnkDat = LinkDataEval(Arv)
                    Select Case AppMod
                        Case "ActiveX"
                            Using Excel As New ExcelComDriver(-2, True)
                                Excel.FileOpen(LnkDat.FilAct)
                                Excel.ShowRange(LnkDat.LnkNam)
                                Excel.ExcelOpened = False
                                Excel.Activate()
                            End Using
                        Case "Direct"
                            ' The file opens in whatever program the system associates with it,
                            ' without selecting the range.
                            System.Diagnostics.Process.Start(LnkDat.FilAct)
                    End Select
                End If
            End If
            ' Committing a read-only transaction is the usual AutoCAD pattern and is cheaper than
            ' aborting it.
            tro.Commit()
        End Using
    End Sub
End Module
