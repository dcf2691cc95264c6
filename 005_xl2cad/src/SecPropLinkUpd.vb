' Presents a form listing the expression links stored as Xrecords under the DSXLTOOL3EXP
' dictionary of the active drawing, and writes the evaluated result of each selected link into a
' named cell of an Excel workbook. On load, XRecordRead fills WrkCol and UpdateList mirrors it
' into ExpLst in the same order, so list position i always denotes WrkCol(i), a pairing
' Accept_Click and SelObj_Click rely on. Links can be selected by hand, all at once, none, or by
' picking drawing entities whose DSAC_SRCKEY xdata key appears in an expression. TmpRec is a
' shared scratch record reused by the loading, listing and writing routines.
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class SecPropLinkUpd

#Region "Declarations"

    ''' <summary>
    ''' One link: the expression text, the workbook path, the workbook-level name of the target
    ''' cell, a factor operation code and its operand.
    ''' </summary>
    Private Structure WrkData
        Dim ExpRul As String
        Dim XlsFil As String
        Dim XlsCel As String
        ''' <summary>
        ''' 1 adds, 2 subtracts, 3 multiplies and 4 divides the result by FacVal; any other value
        ''' leaves the result unchanged (see Accept_Click).
        ''' </summary>
        Dim FacOpt As Integer
        Dim FacVal As Single
    End Structure
    Private TmpRec As WrkData
    Private WrkCol As New List(Of WrkData)

    Dim ObjKey As String
    Dim ObjTyp As String
    Dim ObjPrp As String
    Dim TmpRul As String

    ''' <summary>
    ''' Key in the drawing's named objects dictionary under which one Xrecord per link is stored.
    ''' </summary>
    Private Const DicNam As String = "DSXLTOOL3EXP"

#End Region

#Region "Subroutines"

    ''' <summary>
    ''' Rebuilds the list from WrkCol in collection order, which keeps list positions equal to
    ''' collection indices.
    ''' </summary>
    Private Sub UpdateList()
        Dim TmpStr As String

        ExpLst.Items.Clear()
        For Each TmpRec In WrkCol
            TmpStr = TmpRec.ExpRul
            ExpLst.Items.Add(TmpStr)
        Next

    End Sub

#Region "Events"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim TmpDbs As Database
        Dim TmpTrn As Transaction
        Dim TmpObj As Object
        Dim XlaApl As Object = Nothing
        Dim XlaWrk As Object
        Dim XlsSht As Object
        Dim XlsWrk As String
        Dim WrkIdx As Integer
        Dim XlsIdx As Integer
        Dim WrkFil As String
        Dim TmpVal As Object
        Dim TmpStr As String

        If ExpLst.SelectedItems.Count = 0 Then
            MsgBox("No Expressions Selected", MsgBoxStyle.Exclamation)
        Else
            ' Attaches to a running Excel instance first; only if none is found is a new one
            ' started and made visible. The writing loop sits in Finally so it runs on either
            ' path.
            Try
                XlaApl = GetObject(, "Excel.Application")
            Catch ex As Exception
                XlaApl = CreateObject("Excel.Application")
                XlaApl.Application.Visible = True
            Finally
                For WrkItm As Integer = 0 To ExpLst.Items.Count - 1
                    If ExpLst.GetSelected(WrkItm) Then
                        TmpRec = WrkCol(WrkItm)
                        TmpStr = ""

                        'Modify value with Factor
                        TmpVal = SecPropLinkSupp.EvalExpression(TmpRec.ExpRul)
                        ' The factor applies only to floating results, e.g. 2.5 with FacOpt 3 and
                        ' FacVal 1000 gives 2500, written as 2500.000000000000000; integer results
                        ' skip the factor and are written without decimals, and a Nothing result
                        ' becomes ???.
                        Select Case VarType(TmpVal)
                            Case vbSingle, vbDouble
                                Select Case TmpRec.FacOpt
                                    Case 1
                                        TmpVal += TmpRec.FacVal
                                    Case 2
                                        TmpVal -= TmpRec.FacVal
                                    Case 3
                                        TmpVal *= TmpRec.FacVal
                                    Case 4
                                        TmpVal /= TmpRec.FacVal
                                End Select
                                TmpStr = Format(TmpVal, "0.000000000000000")
                            Case vbInteger, vbLong
                                TmpStr = Format(TmpVal, "0")
                            Case vbString
                                TmpStr = TmpVal
                            Case Else
                                If TmpVal Is Nothing Then
                                    TmpStr = "???"
                                Else
                                    TmpStr = TmpVal.ToString
                                End If
                        End Select

                        'Choose workbook
                        WrkIdx = -1
                        XlaWrk = XlaApl.Workbooks
                        For XlsIdx = 1 To XlaWrk.Count
                            XlsWrk = XlaWrk(XlsIdx).FullName
                            If XlsWrk.ToUpper = TmpRec.XlsFil.ToUpper Then WrkIdx = XlsIdx
                        Next

                        If WrkIdx = -1 Then
                            XlaApl.Workbooks.Open(TmpRec.XlsFil)
                        Else
                            XlaApl.Workbooks(WrkIdx).Activate
                        End If

                        ' Application-level Names resolves against the active workbook, so the
                        ' activation above must come first; selecting the range makes its first
                        ' cell the active cell that receives the text.
                        TmpObj = XlaApl.Names(TmpRec.XlsCel)
                        TmpObj.RefersToRange.Select()
                        XlaApl.ActiveCell.Value = TmpStr

                        ' Lets pending messages run between cell writes so the interface is not
                        ' frozen during a long batch.
                        SupGenSystem.DoEvents()

                    End If
                Next

            End Try

        End If

        XlaApl = Nothing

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

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)

        XRecordRead()
        If WrkCol.Count > 0 Then
            UpdateList()
        Else
            ' The form is shown before the message so the box appears over it; Accept is disabled
            ' because there is nothing to write.
            Me.Show()
            MsgBox("No Expressions Defined", MsgBoxStyle.Critical)
            Accept.Enabled = False
        End If

        ' Lets the form see Escape in MainForm_KeyDown even when a child control has focus.
        Me.KeyPreview = True

    End Sub
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        ' If the form's position leaves it not wholly inside any screen's working area, it is
        ' recentred on its parent.
        If Me.Visible Then
            Dim OnScreen As Boolean = False
            For Each TmpScn As Screen In Screen.AllScreens
                Dim OwnBnd As New Rectangle(Left, Top, Width, Height)
                If TmpScn.WorkingArea.Contains(OwnBnd) Then
                    OnScreen = True
                    Exit For
                End If
            Next
            If Not OnScreen Then CenterToParent()
        End If

    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        For WrkItm As Integer = 0 To ExpLst.Items.Count - 1
            ExpLst.SetSelected(WrkItm, True)
        Next

    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click

        For WrkItm As Integer = 0 To ExpLst.Items.Count - 1
            ExpLst.SetSelected(WrkItm, False)
        Next

    End Sub
    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click
        Dim ObjDta() As TypedValue
        Dim ObjPtr As SelectionFilter
        Dim SelStt As PromptSelectionResult
        Dim AcdTrn As Transaction
        Dim AcdObj As Entity
        Dim ObjId As ObjectId
        Dim xDatTyp() As Short
        Dim xDatVal() As Object
        Dim WrkCtr As Integer

        ' The form is hidden while the user picks entities in the drawing and is shown again
        ' afterwards.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' Group code 1001 filters on the registered xdata application name, so only entities
        ' carrying DSAC_SRCKEY xdata can be picked.
        With New List(Of TypedValue)
            .Add(New TypedValue(1001, "DSAC_SRCKEY"))
            ObjDta = .ToArray
            ObjPtr = New SelectionFilter(ObjDta)
        End With

        SelStt = SupExtEditor.ActEdt.GetSelection(ObjPtr)
        If SelStt.Status = PromptStatus.OK Then
            ' The transaction only serves to open entities for reading and is disposed without a
            ' commit.
            AcdTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Try
                For Each ObjId In SelStt.Value.GetObjectIds
                    ReDim xDatTyp(7)
                    ReDim xDatVal(7)
                    AcdObj = ObjId.GetObject(OpenMode.ForRead)
                    If SupExtEntity.XdataGet(AcdObj, "DSAC_SRCKEY", xDatTyp, xDatVal) Then
                        ' The second xdata value is taken as the entity's key. Every expression
                        ' whose text contains it as a substring is added to the current selection,
                        ' which is not cleared here, so key A1 also selects a rule containing A12.
                        ObjKey = xDatVal(1)
                        WrkCtr = 0
                        For Each TmpRec In WrkCol
                            If TmpRec.ExpRul.Contains(ObjKey) Then
                                ExpLst.SetSelected(WrkCtr, True)
                            End If
                            WrkCtr += 1
                        Next
                    End If
                Next
            Finally
                If AcdTrn IsNot Nothing Then AcdTrn.Dispose()
            End Try
        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

#End Region

#End Region

#Region "Functions"

    ''' <summary>
    ''' Loads every Xrecord under DicNam into WrkCol, mapping group codes 300 to 304 onto the fields
    ''' of one record each; a drawing without the dictionary leaves WrkCol empty.
    ''' </summary>
    Private Sub XRecordRead()
        Dim DocDbs As Database
        Dim DbsTrn As Transaction
        Dim DbsDic As DBDictionary
        Dim RltDic As DBDictionary
        Dim RltEnt As DBDictionaryEntry
        Dim DicXrc As Xrecord
        Dim SetDat As TypedValue
        Dim SetTyp As Short
        Dim SetVal As Object

        WrkCol.Clear()

        DocDbs = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            DbsTrn = DocDbs.TransactionManager.StartTransaction
            Using DbsTrn
                DbsDic = DbsTrn.GetObject(DocDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
                Using DbsDic
                    If DbsDic.Contains(DicNam) Then
                        RltDic = DbsTrn.GetObject(DbsDic.GetAt(DicNam), OpenMode.ForRead)
                        Using RltDic
                            For Each RltEnt In RltDic
                                ' Each dictionary entry is read as an Xrecord; erased objects are
                                ' not opened.
                                DicXrc = DbsTrn.GetObject(RltDic.GetAt(RltEnt.Key), OpenMode.ForRead, False)
                                With DicXrc
                                    Using DicXrc
                                        For Each SetDat In .Data
                                            SetTyp = SetDat.TypeCode
                                            SetVal = SetDat.Value
                                            Select Case SetTyp
                                                Case 300
                                                    TmpRec.ExpRul = SetVal
                                                Case 301
                                                    TmpRec.XlsFil = SetVal
                                                Case 302
                                                    TmpRec.XlsCel = SetVal
                                                Case 303
                                                    TmpRec.FacOpt = SetVal
                                                Case 304
                                                    TmpRec.FacVal = SetVal
                                            End Select
                                        Next
                                        ' TmpRec is a structure, so Add stores a copy and the next
                                        ' Xrecord can reuse the same variable.
                                        WrkCol.Add(TmpRec)
                                    End Using
                                End With
                            Next
                        End Using
                    End If
                End Using
            End Using

    End Sub

#End Region

End Class
