Imports System.Runtime.InteropServices
Imports System.Reflection

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows

Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation

Imports TD_Mgd

Public Module PriLaunch

    Public Sub LaunchAppDoc()
        Dim ProOpt As New PromptEntityOptions(vbLf & "DS> Select Object To Launch:")
        ProOpt.SetRejectMessage(vbLf & "Select only insert objects !!!")
        ProOpt.AddAllowedClass(GetType(BlockReference), True)

        'Select one object
        Dim ProRes As PromptEntityResult
        ProRes = SupExtEditor.ActEdt.GetEntity(ProOpt)
        If ProRes.Status = PromptStatus.OK Then

            Using DbsTrx As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim BlkInsRef As BlockReference = ProRes.ObjectId.GetObject(OpenMode.ForRead)

                If BlkInsRef.Name.ToUpper.StartsWith("XL2CAD") Then

                    Dim LnkSiz() As Object
                    Dim Link As AppSupport.LinkDataType
                    Dim LnkTyp() As Short

                    Dim PrpDic As New Dictionary(Of String, String)

                    If SupExtEntity.XdataGet(BlkInsRef, "DSTP_XL2CAD", LnkTyp, LnkSiz) Then

                        Link = AppSupport.LinkDataEval(LnkSiz)

                        Select Case AppSupport.AppMod
                            Case "ActiveX"
                                Using Driver As New ExcelComDriver(-2, True)

                                    Driver.FileOpen(Link.FilAct)
                                    Driver.ShowRange(Link.LnkNam)
                                    Driver.ExcelOpened = False
                                    Driver.Activate()

                                End Using
                            Case "Direct"
                                Process.Start(Link.FilAct)
                        End Select
                    End If
                End If
                DbsTrx.Commit()
            End Using
        End If
    End Sub

End Module

Public Class PriLinkAlert

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        SupExtRegistry.RegPutValue("XL2CAD", "Create", "NewLnk", Me.NewLnk.Checked.ToString)
    End Sub
End Class

Partial Public Class PriLinkAlert

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            ' Called each time form is to be displayed.
            Dim posOK As Boolean = False
            ' Loop through all screens. Screen class has list of all opened screens in 
            ' AllScreens collection. Usually you have one, but you might have more...
            For Each scr As Screen In Screen.AllScreens
                ' Check if form is located entirelly on this screen
                If (scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height))) Then
                    posOK = True
                    Exit For
                End If
            Next
            ' If not on any (visible) screen, use default Windows positioning
            If Not (posOK) Then
                CenterToParent()
            End If
        End If
    End Sub

End Class
