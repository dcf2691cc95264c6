' Inserts one block reference per row of the current Excel selection into the active AutoCAD
' space. On load the form gathers the drawing's block and layer names. When shown, DisplayInfo
' copies the selection into WrkArr, with headers in row 0, and fills each combo box with those
' names plus one "[header]" entry per column. On Accept each combo's text is used either as a
' literal or, when it starts with "[", as the column whose header it names, and attribute values
' come from columns named like the block's attribute tags. All inserts share one transaction that
' is committed after the last row.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class SecBlokPlace

    ''' <summary>
    ''' Selection cells as displayed text, indexed (row, column) from zero; row 0 holds headers and
    ''' Accept places rows 1 onward. It stays Nothing until a read succeeds, and a read that fails
    ''' before the ReDim or finds the whole sheet selected leaves earlier contents in place.
    ''' </summary>
    Private WrkArr As String(,)
    ''' <summary>
    ''' Filled on load; Accept skips any row whose block name is not in this list.
    ''' </summary>
    Private BlkLst As New List(Of String)
    Private LayLst As New List(Of String)

    ''' <summary>
    ''' Example: with headers "NAME","EASTING" and texts "[NAME]" and "[EASTING]", a row
    ''' "TREE","100" inserts block TREE at X 100, with Y and Z taken from the literal texts.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        ' A first bound above 0 means at least one data row under the headers; with headers only,
        ' the button does nothing and the dialog stays open.
        If Me.WrkArr IsNot Nothing AndAlso Me.WrkArr.GetUpperBound(0) > 0 Then
            Dim Rws As Integer, Cls As Integer
            Rws = UBound(Me.WrkArr, 1)
            Cls = UBound(Me.WrkArr, 2)
            Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Starts at 1 so the header row is never placed.
                For R As Integer = 1 To Rws
                    ' The literal defaults are re-read for every row, so a value looked up from
                    ' one row's cells never carries into the next row.
                    Dim BnmTxt As String = Me.BlkNam.Text
                    Dim XcdVal As Double = Me.BlkHor.Text.ToDouble
                    Dim YcdVal As Double = Me.BlkVer.Text.ToDouble
                    Dim ZcdVal As Double = Me.BlkElv.Text.ToDouble
                    Dim BscVal As Double = Me.BlkScl.Text.ToDouble
                    Dim BraVal As Double = Me.BlkRot.Text.ToDouble.ToRadians
                    Dim YlyTxt As String = Me.BlkLay.Text
                    Dim YacVal As Integer = 256
                    ' A bracketed name picks a column per row; if no header matches, the bracketed
                    ' text itself goes on to the block-list test below.
                    If Me.BlkNam.Text.StartsWith("[") = True Then
                        For C As Integer = 0 To Cls
                            If "[" & Me.WrkArr(0, C) & "]" = Me.BlkNam.Text Then
                                BnmTxt = Me.WrkArr(R, C)
                                Exit For
                            End If
                        Next
                    End If
                    ' Rows with an empty or unknown block name are skipped without a message;
                    ' Contains compares case-sensitively.
                    If BnmTxt <> "" AndAlso Me.BlkLst.Contains(BnmTxt) = True Then
                        If Me.BlkHor.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkHor.Text Then
                                    ' A blank coordinate cell keeps the value parsed from the
                                    ' combo text, so a row with a missing X, Y or Z is still
                                    ' placed.
                                    If Me.WrkArr(R, C) = "" Then
                                        Exit For
                                    Else
                                        XcdVal = Me.WrkArr(R, C).ToDouble
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Me.BlkVer.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkVer.Text Then
                                    If Me.WrkArr(R, C) = "" Then
                                        Exit For
                                    Else
                                        YcdVal = Me.WrkArr(R, C).ToDouble
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Me.BlkElv.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkElv.Text Then
                                    If Me.WrkArr(R, C) = "" Then
                                        Exit For
                                    Else
                                        ZcdVal = Me.WrkArr(R, C).ToDouble
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Me.BlkScl.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkScl.Text Then
                                    BscVal = Me.WrkArr(R, C).ToDouble
                                    Exit For
                                End If
                            Next
                        End If
                        If Me.BlkRot.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkRot.Text Then
                                    BraVal = Me.WrkArr(R, C).ToDouble.ToRadians
                                    Exit For
                                End If
                            Next
                        End If
                        If Me.BlkLay.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkLay.Text Then
                                    YlyTxt = Me.WrkArr(R, C)
                                    Exit For
                                End If
                            Next
                        End If
                        ' When a bracketed color text matches no header, the starting value 256 is
                        ' kept; otherwise the cell or the literal text goes through String2Index.
                        If Me.BlkCol.Text.StartsWith("[") = True Then
                            For C As Integer = 0 To Cls
                                If "[" & Me.WrkArr(0, C) & "]" = Me.BlkCol.Text Then
                                    YacVal = Me.WrkArr(R, C).String2Index
                                    Exit For
                                End If
                            Next
                        Else
                            YacVal = Me.BlkCol.Text.String2Index
                        End If
                        ' A tag takes its value from the first column whose header equals it
                        ' ignoring case, so header "tag_id" fills tag "TAG_ID"; tags with no such
                        ' column are left out of AtbDic.
                        Dim TagLst As List(Of String) = BlockAttrTags(ActDbs, BnmTxt)
                        Dim AtbDic As New Dictionary(Of String, String)
                        For Each Txt As String In TagLst
                            For C As Integer = 0 To Cls
                                If Me.WrkArr(0, C).ToUpper = Txt.ToUpper Then
                                    Dim ValTxt As String = Me.WrkArr(R, C)
                                    AtbDic.Add(Txt, ValTxt)
                                    Exit For
                                End If
                            Next
                        Next
                        Dim InsPnt As New Point3d(XcdVal, YcdVal, ZcdVal)
                        ' The record is opened for write inside the outer transaction, and the new
                        ' reference goes into ActSpc with the row's point, scale, rotation and
                        ' attribute values.
                        Dim InsBtr As BlockTableRecord = BlockRecByName(ActDbs, BnmTxt, OpenMode.ForWrite)
                        Dim InsRef As BlockReference = AddInsert(ActSpc, InsBtr, InsPnt, BscVal, BraVal, AtbDic)
                        ' Color and layer are applied to the reference after AddInsert creates it.
                        InsRef.ColorIndex = YacVal
                        InsRef.Layer = YlyTxt
                    End If
                Next
                ' One commit covers every row; if any row throws first, the Using block ends
                ' without a commit and none of the inserts are kept.
                Trn.Commit()
            End Using
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DisplayInfo()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Attaches to a running Excel instance; with none running this throws and the Catch
            ' shows the launch message.
            Dim XlaApp As Object = GetObject(, "Excel.Application")
            ' The version string goes through Val and Int, so "12.0" becomes 12 before the
            ' comparison.
            If Int(Val(XlaApp.Version)) >= 9 Then
                Dim XlaSht As Object = XlaApp.ActiveSheet
                Dim XlaSel As Object = XlaApp.Selection
                Me.SprFil.Text = XlaApp.ActiveWorkbook.FullName
                Me.SprSht.Text = XlaApp.ActiveWorkbook.ActiveSheet.Name
                Me.SprRow.Text = XlaSel.Rows.Count
                Me.SprCol.Text = XlaSel.Columns.Count
                DoEvents()
                ' This catches a selection that covers every row and every column of the sheet.
                If XlaSel.Rows.Count = XlaSht.Rows.Count And XlaSel.Columns.Count = XlaSht.Columns.Count Then
                    MsgBox("Notice: Entire sheet is selected!  Select only the portion" & vbCrLf &
                           "of the sheet containing data you wish to process," & vbCrLf &
                           "then choose the checkmark button to try again.")
                Else
                    Dim iRwc As Integer = XlaSel.Rows.Count
                    Dim iCoc As Integer = XlaSel.Columns.Count

                    ' Sized to the selection: 5 rows by 3 columns gives upper bounds (4, 2).
                    ReDim Me.WrkArr(iRwc - 1, iCoc - 1)
                    For R As Integer = 0 To iRwc - 1
                        For C As Integer = 0 To iCoc - 1
                            ' Excel indexes the selection from 1, hence the shift; Text returns
                            ' the cell as displayed, so numbers arrive in their shown format.
                            Dim XlaCel As Object = XlaSel(R + 1, C + 1)
                            Me.WrkArr(R, C) = XlaCel.Text
                        Next
                    Next
                    ' Drops this method's reference to the Excel object once the selection has
                    ' been copied.
                    XlaApp = Nothing
                    Me.Cursor = Cursors.Default : DoEvents()
                End If
            Else
                MsgBox("Microsoft Excel Version is not supported" & vbCrLf &
                       "This application requires Excel 2000 or higher.", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox("Microsoft Excel file does not appear to be running." & vbCrLf &
                   "Launch Excel and open a spreadsheet file.  Then" & vbCrLf &
                   "return to AutoCAD and choose the 'Check' button" & vbCrLf &
                   "in the upper left corner of the dialog.", MsgBoxStyle.Exclamation)
        End Try
        ' The combos are rebuilt even when the read failed, so they show the headers of whatever
        ' WrkArr still holds.
        Me.Cursor = Cursors.Default
        Me.BlkNam.Items.Clear()
        Me.BlkHor.Items.Clear()
        Me.BlkVer.Items.Clear()
        Me.BlkElv.Items.Clear()
        Me.BlkScl.Items.Clear()
        Me.BlkRot.Items.Clear()
        Me.BlkLay.Items.Clear()
        Me.BlkCol.Items.Clear()
        Me.BlkNam.Items.AddRange(Me.BlkLst.ToArray)
        ' Block name and layer default to the first entries of their lists; the "[header]" entries
        ' are appended after them.
        Me.BlkNam.SelectedIndex = 0
        Me.BlkLay.Items.AddRange(Me.LayLst.ToArray)
        Me.BlkLay.SelectedIndex = 0
        Me.BlkCol.Text = "BYLAYER"
        If Me.WrkArr IsNot Nothing Then
            Dim ColLst As New List(Of String)
            ' Row 0 of the array supplies the header texts.
            For C As Integer = 0 To UBound(Me.WrkArr, 2)
                ColLst.Add(Me.WrkArr(0, C))
            Next
            If ColLst IsNot Nothing Then
                ' Every combo lists each header; a header that matches a keyword also becomes that
                ' combo's text, and a later match replaces an earlier one. Example: headers
                ' "Point","Easting","Northing" set X to "[Easting]" and Y to "[Northing]", while Z
                ' keeps its existing text.
                For Each T As String In ColLst
                    Me.BlkNam.Items.Add("[" & T & "]")
                    Me.BlkHor.Items.Add("[" & T & "]")
                    If T.ToUpper.StartsWith("XCO") = True Or T.ToUpper.Contains("EAST") = True Then Me.BlkHor.Text = "[" & T & "]"
                    Me.BlkVer.Items.Add("[" & T & "]")
                    If T.ToUpper.StartsWith("YCO") = True Or T.ToUpper.Contains("NORTH") = True Then Me.BlkVer.Text = "[" & T & "]"
                    Me.BlkElv.Items.Add("[" & T & "]")
                    If T.ToUpper.StartsWith("ZCO") = True Or T.ToUpper.Contains("ELEV") = True Then Me.BlkElv.Text = "[" & T & "]"
                    Me.BlkScl.Items.Add("[" & T & "]")
                    If T.ToUpper.Contains("SCALE") = True Then Me.BlkScl.Text = "[" & T & "]"
                    Me.BlkRot.Items.Add("[" & T & "]")
                    If T.ToUpper.Contains("ROTAT") = True Then Me.BlkRot.Text = "[" & T & "]"
                    Me.BlkLay.Items.Add("[" & T & "]")
                    If T.ToUpper.Contains("LAYER") = True Then Me.BlkLay.Text = "[" & T & "]"
                    Me.BlkCol.Items.Add("[" & T & "]")
                    If T.ToUpper.Contains("COLOR") = True Then Me.BlkCol.Text = "[" & T & "]"
                Next
            End If
        End If
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then
            Dim FrmCtl As Control = Me
            FrmCtl.SetDark()
        End If
        ' Names are only read, so the transaction is disposed without a commit.
        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Me.BlkLst = BlockList(ActDbs, False, False)
            Me.LayLst = LayerList(ActDbs, False)
        End Using
        ' With no blocks there is nothing to insert, so the dialog closes at once.
        If Me.BlkLst.Count = 0 Then
            MsgBox("No Blocks Found!")
            Me.Close()
        End If
        ' Lets the form's KeyDown handler see Escape before the focused control does.
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        DisplayInfo()
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            '   Ensure the dialog shows up on screen, esp. when dual-screen is used.
            Dim mOk As Boolean = False
            ' The dialog counts as on screen only if its whole rectangle fits inside one screen's
            ' working area; otherwise it is centered on its parent.
            For Each scr As Screen In Screen.AllScreens
                If scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    mOk = True : Exit For
                End If
            Next
            If mOk = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    Private Sub RefLnk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefLnk.Click
        ' Repeats the Excel read and combo rebuild, so a selection changed in Excel can be loaded
        ' without reopening the dialog.
        DisplayInfo()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "SecBlockPlace")
    End Sub

End Class
