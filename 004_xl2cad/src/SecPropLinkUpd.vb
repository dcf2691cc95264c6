' Lets the user push values computed from stored expressions into named cells of Excel workbooks.
' On load, XRecordRead fills WrkCol from Xrecords under a named dictionary in the active drawing.
' UpdateList then copies each record's expression into ExpLst in the same order, so a list index
' is also a WrkCol index. The user picks rows directly, with the select-all and select-none
' buttons, or by picking drawing entities whose xdata key appears in an expression. Accept
' evaluates each chosen expression, may apply a stored factor, and writes the text to the record's
' defined name through a late-bound Excel instance.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class SecPropLinkUpd

    ''' <summary>
    ''' One stored link: expression text, workbook full path, defined name of the target, factor
    ''' operation code (1 add, 2 subtract, 3 multiply, 4 divide, any other value none) and the
    ''' factor operand.
    ''' </summary>
    Private Structure WrkData
        Dim ExpRul As String
        Dim XlsFil As String
        Dim XlsCel As String
        Dim FacOpt As Integer
        Dim FacVal As Single
    End Structure

    ''' <summary>
    ''' Shared scratch record that the loaders and loops below reassign, rather than a per-method
    ''' local.
    ''' </summary>
    Private TmpRec As New WrkData
    Private WrkCol As New List(Of WrkData)
    Private ObjKey, ObjTyp, ObjPrp, TmpRul As String
    ''' <summary>
    ''' Key of the named-objects dictionary entry holding one Xrecord per link.
    ''' </summary>
    Private Const DicNam As String = "DSXLTOOL3EXP"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If ExpLst.SelectedItems.Count > 0 Then

            Dim oExcel As Object = Nothing

            Try

                ' Reuses a running Excel if there is one; GetObject throws when none is running,
                ' and the Catch then starts a visible new instance.
                oExcel = GetObject(, "Excel.Application")

            Catch ex As System.Exception

                oExcel = CreateObject("Excel.Application")
                oExcel.Application.Visible = True

            Finally

                ' Runs in Finally so the write loop follows either way of obtaining Excel.
                For iCnt = 0 To ExpLst.Items.Count - 1

                    If ExpLst.GetSelected(iCnt) = True Then

                        TmpRec = WrkCol(iCnt)

                        Dim exp_val As String = ""

                        Dim exp As Object = SecPropLinkSupp.EvalExpression(TmpRec.ExpRul)

                        Select Case VarType(exp)

                            Case VariantType.Double, VariantType.Single

                                ' The factor applies only to floating results; for example, 12.5
                                ' with FacOpt 3 and FacVal 2 gives 25, written as
                                ' 25.000000000000000.
                                Select Case TmpRec.FacOpt

                                    Case 1 : exp = exp + TmpRec.FacVal
                                    Case 2 : exp = exp - TmpRec.FacVal
                                    Case 3 : exp = exp * TmpRec.FacVal
                                    Case 4 : exp = exp / TmpRec.FacVal

                                End Select

                                exp_val = Format(exp, "0.000000000000000")

                            ' Object or array results leave exp_val empty, so the cell receives an
                            ' empty string.
                            Case VariantType.Object, VariantType.Array

                                Exit Select

                            Case VariantType.String

                                exp_val = exp

                            Case VariantType.Integer, VariantType.Long

                                exp_val = Format(exp, "0")

                            Case Else

                                If IsNothing(exp) = False Then

                                    exp_val = exp.ToString

                                Else

                                    exp_val = "???"

                                End If

                        End Select

                        Dim wrk_bok As Integer = -1

                        With oExcel.Workbooks

                            ' Excel's Workbooks collection is 1-based; the path comparison ignores
                            ' case and keeps the last match, and -1 means the workbook is not
                            ' open.
                            For iCtr = 1 To .Count

                                If .item(iCtr).FullName.ToUpper = TmpRec.XlsFil.ToUpper Then wrk_bok = iCtr

                            Next

                        End With

                        ' Opening or activating makes the target workbook active, and the
                        ' application-level Names lookup below resolves against the active
                        ' workbook.
                        If wrk_bok = -1 Then

                            oExcel.Workbooks.Open(TmpRec.XlsFil)

                        Else

                            oExcel.Workbooks(wrk_bok).Activate()

                        End If

                        ' Selecting the named range makes its top-left cell the ActiveCell, so
                        ' only that cell gets the value.
                        oExcel.Names(TmpRec.XlsCel).RefersToRange.Select()
                        oExcel.ActiveCell.Value = exp_val

                        ' Lets pending window messages run between writes so the form keeps
                        ' repainting.
                        SupGenSystem.DoEvents()

                    End If

                Next

            End Try

            oExcel = Nothing

        Else

            MsgBox("No Expressions Selected", vbExclamation)

        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "SecExpressions")

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then SupExtControls.SetDark(Me)

        XRecordRead()

        If WrkCol.Count > 0 Then

            UpdateList()

        Else

            ' Showing the form first lets the message box appear over it; Accept is then disabled
            ' since there is nothing to send.
            Me.Show()
            MsgBox("No Expressions Defined", vbCritical)
            Accept.Enabled = False

        End If

        ' Lets the form see Escape before the focused control does.
        Me.KeyPreview = True

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged

        If Me.Visible Then

            Dim on_screen As Boolean = False

            ' The whole form rectangle must fit inside one screen's working area, so a form
            ' straddling two monitors counts as off-screen and is centred.
            For Each scn As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                ' determine if on-screen
                If scn.WorkingArea.Contains( _
                    New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    ' form is on-screen so we're done
                    on_screen = True
                    Exit For
                End If
            Next
            If Not on_screen Then
                ' try to center
                Me.CenterToParent()
            End If
        End If

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        For iCtr = 0 To ExpLst.Items.Count - 1

            ExpLst.SetSelected(iCtr, True)

        Next

    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click

        For iCtr = 0 To ExpLst.Items.Count - 1

            ExpLst.SetSelected(iCtr, False)

        Next

    End Sub

    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click

        Dim iCtr As Integer

        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whatever the pick result.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim SrcFlt As New List(Of TypedValue)
        ' Group code 1001 with an application name limits the pick to entities carrying xdata
        ' registered under that name.
        SrcFlt.Add(New TypedValue(1001, "DSAC_SRCKEY"))
        Dim sfil As New SelectionFilter(SrcFlt.ToArray)

        Dim pmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfil)

        If pmt.Status = PromptStatus.OK Then

            Using AcaTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                For Each id As ObjectId In pmt.Value.GetObjectIds()

                    Dim prp(7) As Short
                    Dim val(7) As Object

                    Dim tmpEntity As Entity = id.GetObject(OpenMode.ForRead)

                    If SupExtEntity.XdataGet(tmpEntity, "DSTP_XL2CAD", prp, val) Then

                        ' Element 1 of the xdata values is taken as the entity's key.
                        ObjKey = val(1)

                        iCtr = 0

                        For Each TmpRec In WrkCol

                            ' Case-sensitive substring test that keeps existing selections; a key
                            ' such as A1 also selects expressions containing A10.
                            If TmpRec.ExpRul.Contains(ObjKey) = True Then ExpLst.SetSelected(iCtr, True)
                            iCtr += 1

                        Next

                    End If

                Next

            End Using

        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub UpdateList()

        ExpLst.Items.Clear()

        For Each TmpRec In WrkCol

            ExpLst.Items.Add(TmpRec.ExpRul)

        Next

    End Sub

    Private Sub XRecordRead()

        WrkCol.Clear()

        Dim AcaDbs As Database = DocumentManager.MdiActiveDocument.Database

            Using AcaTrn As Transaction = AcaDbs.TransactionManager.StartTransaction

                Using DstDic As DBDictionary = DirectCast(AcaTrn.GetObject(AcaDbs.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                    ' Without this entry WrkCol stays empty and the load handler reports that no
                    ' expressions are defined.
                    If DstDic.Contains(DicNam) Then

                        Using TmpDic As DBDictionary = DirectCast(AcaTrn.GetObject(DstDic.GetAt(DicNam), OpenMode.ForRead), DBDictionary)

                            For Each DstKey As DBDictionaryEntry In TmpDic

                                ' Every entry is cast to Xrecord, so any other object type here
                                ' throws InvalidCastException.
                                Using TmpRcd As Xrecord = DirectCast(AcaTrn.GetObject(TmpDic.GetAt(DstKey.Key), OpenMode.ForRead, False), Xrecord)

                                    For Each TypVal As TypedValue In TmpRcd.Data

                                        Dim knd As Short = TypVal.TypeCode
                                        Dim val As Object = TypVal.Value

                                        ' Codes 300 to 304 fill the matching WrkData fields, and
                                        ' other codes are ignored.
                                        Select Case knd
                                            Case 300 : TmpRec.ExpRul = CStr(val)
                                            Case 301 : TmpRec.XlsFil = CStr(val)
                                            Case 302 : TmpRec.XlsCel = CStr(val)
                                            Case 303 : TmpRec.FacOpt = CInt(val)
                                            Case 304 : TmpRec.FacVal = CSng(val)
                                        End Select

                                    Next

                                    ' Records are appended in dictionary enumeration order, which
                                    ' fixes the order UpdateList shows.
                                    WrkCol.Add(TmpRec)

                                End Using

                            Next

                        End Using

                    End If

                End Using

            End Using

    End Sub

End Class
