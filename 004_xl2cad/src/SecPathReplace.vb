' Rewrites stored folder paths inside a batch of DWG files, run from a form on the AutoCAD UI
' thread. The user builds a list of drawing paths by picking files, scanning a folder or loading a
' text list, then gives an old and a new folder. Start runs DoProcess, which opens each listed
' drawing as a side database. It replaces the old folder prefix with the new one in three kinds of
' stored strings: Xrecords under a named dictionary, xdata on XL2CAD_ block references, and xdata
' on tagged text. PthUnderOld decides which strings qualify, and a drawing is saved only if one of
' those records was rebuilt. The PrcAct field is shared by StartStop_Click and DoProcess, and the
' DoEvents calls let a second click clear it mid-run.
#Region "Imports"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Math
Imports System.Random
Imports System.Windows.Forms
#End Region

Public Class SecPathReplace

    ''' <summary>
    ''' True while a run is active. DoProcess reads it before each drawing, and StartStop_Click sets
    ''' it and clears it, including from a click that DoEvents handles during a run.
    ''' </summary>
    Private PrcAct As Boolean

#Region "Subs"

    '=========================================================================================================
    Private Sub AddClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddClear.Click
        '=========================================================================================================
        'Clears File list
        '=========================================================================================================

        SrcLst.Items.Clear()

        '=========================================================================================================
    End Sub 'AddClear_Click
    '=========================================================================================================
    '=========================================================================================================
    Private Sub AddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFiles.Click
        '=========================================================================================================
        'Add files to File list
        '=========================================================================================================

        Dim FlPick As New OpenFileDialog
        ' Picked paths are added only if the list has no item equal to them as a string, so the
        ' same file picked twice appears once, but the same path with different letter case is
        ' added again.
        With FlPick
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Drawing Files"
            .Multiselect = True
            ' A cancelled dialog leaves the list unchanged.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each NewFile As String In .FileNames
                    If SrcLst.Items.Contains(NewFile) = False Then
                        SrcLst.Items.Add(NewFile)
                    End If
                Next
            End If
        End With

        '=========================================================================================================
    End Sub 'AddFile_Click
    '=========================================================================================================
    '=========================================================================================================
    Private Sub AddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFolder.Click
        '=========================================================================================================
        'Add all files in a folder to the file list
        '=========================================================================================================

        Dim FlFolders As String()

        Dim FolPick As New FolderBrowserDialog
        With FolPick
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim SouFolder As String = .SelectedPath
                ' IncSub picks between scanning only the chosen folder and scanning every
                ' subfolder below it.
                If IncSub.Checked = False Then
                    FlFolders = Directory.GetFiles(SouFolder, "*.dwg", SearchOption.TopDirectoryOnly)
                Else
                    FlFolders = Directory.GetFiles(SouFolder, "*.dwg", SearchOption.AllDirectories)
                End If

                ' Duplicates already in the list, whether from earlier picks or earlier scans, are
                ' skipped by exact string match.
                For Each Filpth As String In FlFolders
                    If SrcLst.Items.Contains(Filpth) = False Then
                        SrcLst.Items.Add(Filpth)
                    End If
                Next
            End If
        End With

        '=========================================================================================================
    End Sub 'AddFolder_Click
    '=========================================================================================================
    '=========================================================================================================
    Private Sub AddSavList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSavList.Click
        '=========================================================================================================
        'Saves the list selected drawings.
        '=========================================================================================================

        Dim sfd1 As New SaveFileDialog
        ' Writes the list one path per line, in list order, exactly as the paths appear;
        ' AddTxtList_Click can read this format back.
        With sfd1
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"

            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Any failure opening or writing the file is reduced to one message box, and the
                ' list is left unchanged.
                Try
                    Using sw As New StreamWriter(.FileName)
                        For I As Integer = 0 To SrcLst.Items.Count - 1
                            sw.WriteLine(SrcLst.Items(I))
                        Next
                        sw.Close()
                    End Using
                Catch
                    'Trap and handle error
                    MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
                End Try

            End If
        End With

        '======================================================================================
    End Sub 'AddSavList_Click
    '======================================================================================
    '======================================================================================
    Private Sub AddTxtList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddTxtList.Click
        '======================================================================================
        'Adds the list selected drawings.
        '======================================================================================

        Dim sfd1 As New OpenFileDialog
        With sfd1
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"

            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Reads a list file of one drawing path per line, keeping list order and skipping
                ' paths already present.
                Try
                    Using sr As New StreamReader(.FileName)
                        Dim line As String

                        Do
                            line = sr.ReadLine()
                            ' A line with no backslash is treated as a bare file name beside the
                            ' list file: for example, line "plan.dwg" in D:\Lists\a.txt becomes
                            ' D:\Lists\plan.dwg. A line using only forward slashes is prefixed the
                            ' same way.
                            If line <> "" And InStr(line, "\") = 0 Then
                                line = Path.GetDirectoryName(sfd1.FileName) & "\" & line
                            End If
                            ' Blank lines are skipped. At end of file ReadLine returns Nothing,
                            ' which VB string comparison treats as equal to an empty string, so
                            ' that last pass adds nothing before the loop ends.
                            If line <> "" Then
                                If SrcLst.Items.Contains(line) = False Then
                                    SrcLst.Items.Add(line)
                                End If
                            End If
                        Loop Until line Is Nothing
                        sr.Close()
                    End Using
                Catch
                    'Trap and handle error
                    MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
                End Try

            End If
        End With
        '======================================================================================
    End Sub 'AddTxtList_Click
    '======================================================================================

    '======================================================================================
    Private Sub DoProcess()
        '=========================================================================================================
        'Executes the drawing edition processing.
        '=========================================================================================================

        If PthOld.Text.Length > 0 And PthNew.Text.Length > 0 Then
            ' With both paths given but an empty list, the method does nothing and shows no
            ' message.
            If SrcLst.Items.Count > 0 Then

                Cursor = Cursors.WaitCursor
                ProBar.Value = 0
                ProLbl.Text = "0%"
                ' DoEvents repaints the cursor, bar and label before the first drawing blocks the
                ' UI thread.
                Call DoEvents()

                Dim InsDwg As Integer = 0
                ' Iterates a copy of the list, so list buttons clicked during the run through
                ' DoEvents do not change which drawings this run visits.
                Dim DwgArr(SrcLst.Items.Count - 1) As Object
                SrcLst.Items.CopyTo(DwgArr, 0)

                For Each SrcDwg As String In DwgArr

                    'Flag for a modified drawing
                    Dim SavDwg As Boolean = False

                    ' The stop request is only seen here, so a Stop click takes effect after the
                    ' current drawing has been finished and saved.
                    If PrcAct = False Then Exit For

                    PrcFrm.Text = "Processing [" & Path.GetFileName(SrcDwg) & "]"

                    Try
                    ' Drawings for which DwgVersInt exceeds DwgVersMax are not opened; they are
                    ' reported as incompatible and still count toward progress.
                    If DwgVersInt(SrcDwg) <= DwgVersMax() Then
                        ' Opens an empty side database with no document, so the file is read and
                        ' saved without appearing in the editor.
                        Using dwg As Database = New Database(False, True)
                            ' All edits happen inside this transaction. When nothing is rebuilt it
                            ' is disposed without Commit, so the opened objects are rolled back
                            ' and the file is not written.
                            Using tr As Transaction = dwg.TransactionManager.StartTransaction
                                dwg.ReadDwgFile(SrcDwg, IO.FileShare.ReadWrite, False, Nothing)

                                '----------------------------------------------------------------------------------------------------------
                                If PrcPrp.Checked = True Then

                                    ' Looks for the DSXLTOOL3EXP entry in the named objects
                                    ' dictionary, and treats every entry inside it as an Xrecord.
                                    ' A non-Xrecord entry fails the cast, and the outer Catch
                                    ' reports it and skips the rest of this drawing.
                                    Using REXPDict As DBDictionary = tr.GetObject(dwg.NamedObjectsDictionaryId, OpenMode.ForRead)
                                        If REXPDict.Contains("DSXLTOOL3EXP") = True Then
                                            Using DXLDict As DBDictionary = tr.GetObject(REXPDict.GetAt("DSXLTOOL3EXP"), OpenMode.ForRead)
                                                For Each EntPrp As DBDictionaryEntry In DXLDict
                                                    Using Prpent As Xrecord = tr.GetObject(DXLDict.GetAt(EntPrp.Key), OpenMode.ForRead, False)
                                                        Using NewRb As New ResultBuffer
                                                            For Each CurVal As TypedValue In Prpent.Data
                                                                Dim CurTyp As Short = CurVal.TypeCode
                                                                Dim CurDat As Object = CurVal.Value
                                                                ' DXF group code 301 falls in the 300 to 309
                                                                ' arbitrary-text range, and only values with that
                                                                ' code are path candidates.
                                                                If CurTyp = 301 Then
                                                                    If PthUnderOld(CurDat) Then
                                                                        ' Replaces only the first case-insensitive
                                                                        ' occurrence. PthUnderOld has already shown the
                                                                        ' value starts with the old path, so that occurrence
                                                                        ' is the prefix: with old C:\Data and new D:\Proj,
                                                                        ' "c:\data\x.xlsx" becomes "D:\Proj\x.xlsx".
                                                                        CurDat = Replace(CurDat, PthOld.Text, PthNew.Text, 1, 1, CompareMethod.Text)
                                                                    End If
                                                                End If
                                                                ' Every value is copied into the new buffer, changed
                                                                ' or not, so codes and their order are kept.
                                                                NewRb.Add(New TypedValue(CurTyp, CurDat))
                                                            Next
                                                            ' SavDwg is set for every rebuilt Xrecord even when
                                                            ' no string changed, so any drawing with entries
                                                            ' here gets saved.
                                                            Prpent.UpgradeOpen()
                                                            Prpent.Data = NewRb
                                                            SavDwg = True
                                                        End Using
                                                    End Using
                                                Next
                                            End Using
                                        End If
                                    End Using
                                End If

                                '----------------------------------------------------------------------------------------------------------
                                Using BlkTbl As BlockTable = dwg.BlockTableId.GetObject(OpenMode.ForRead)
                                    ' Only layout records (model space and paper space layouts)
                                    ' are walked, so entities inside ordinary block definitions
                                    ' are never examined.
                                    For Each BlkTblRcd As ObjectId In BlkTbl
                                        Dim Lodpnt As BlockTableRecord = tr.GetObject(BlkTblRcd, OpenMode.ForRead)
                                        If Lodpnt.IsLayout = True Then
                                            For Each ObjId As ObjectId In Lodpnt
                                                ' Every object owned by a layout record is an
                                                ' entity, so this cast holds for each ObjectId.
                                                Dim Objpnt As Entity = tr.GetObject(ObjId, OpenMode.ForRead)

                                                '----------------------------------------------------------------------------------------------------------
                                                If TypeOf (Objpnt) Is BlockReference Then
                                                    ' Block references are handled only when PrcTbl is
                                                    ' checked, and only if their definition name begins
                                                    ' with the case-sensitive prefix XL2CAD_.
                                                    If PrcTbl.Checked = True Then
                                                        Dim BlkRef As BlockReference = Objpnt
                                                        Dim BlkNam As String = CType(tr.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
                                                        If BlkNam.StartsWith("XL2CAD_") Then
                                                            ' XData returns the xdata of all registered
                                                            ' applications together, so 1000 strings of any
                                                            ' application on the reference are candidates.
                                                            Using objdat As ResultBuffer = Objpnt.XData
                                                                If objdat Is Nothing = False Then
                                                                    Using NewRb As New ResultBuffer
                                                                        For Each CurVal As TypedValue In objdat
                                                                            Dim CurTyp As Short = CurVal.TypeCode
                                                                            Dim CurDat As Object = CurVal.Value
                                                                            ' Code 1000 is the xdata ASCII string. Application
                                                                            ' names use code 1001, so they pass through
                                                                            ' unchanged.
                                                                            If CurTyp = 1000 Then
                                                                                If PthUnderOld(CurDat) Then
                                                                                    CurDat = Replace(CurDat, PthOld.Text, PthNew.Text, 1, 1, CompareMethod.Text)
                                                                                End If
                                                                            End If
                                                                            NewRb.Add(New TypedValue(CurTyp, CurDat))
                                                                        Next
                                                                        ' As with Xrecords, the xdata is written back and
                                                                        ' the drawing marked for saving whenever the
                                                                        ' reference has any xdata, whether or not a path
                                                                        ' matched.
                                                                        Objpnt.UpgradeOpen()
                                                                        Objpnt.XData = NewRb
                                                                        SavDwg = True
                                                                    End Using
                                                                End If
                                                            End Using
                                                        End If
                                                    End If
                                                ElseIf TypeOf (Objpnt) Is MText Or TypeOf (Objpnt) Is DBText Then
                                                    ' Text and MText are touched only when PrcAnn is
                                                    ' checked and the entity carries DSTP_XLIMPORT
                                                    ' xdata. The rebuild then covers the 1000 strings of
                                                    ' every application attached to that entity.
                                                    If PrcAnn.Checked = True Then
                                                        If Objpnt.GetXDataForApplication("DSTP_XLIMPORT") Is Nothing = False Then
                                                            Using objdat As ResultBuffer = Objpnt.XData
                                                                If objdat Is Nothing = False Then
                                                                    Using NewRb As New ResultBuffer
                                                                        For Each CurVal As TypedValue In objdat
                                                                            Dim CurTyp As Short = CurVal.TypeCode
                                                                            Dim CurDat As Object = CurVal.Value
                                                                            If CurTyp = 1000 Then
                                                                                If PthUnderOld(CurDat) Then
                                                                                    CurDat = Replace(CurDat, PthOld.Text, PthNew.Text, 1, 1, CompareMethod.Text)
                                                                                End If
                                                                            End If
                                                                            NewRb.Add(New TypedValue(CurTyp, CurDat))
                                                                        Next
                                                                        Objpnt.UpgradeOpen()
                                                                        Objpnt.XData = NewRb
                                                                        SavDwg = True
                                                                    End Using
                                                                End If
                                                            End Using
                                                        End If
                                                    End If
                                                End If

                                                '----------------------------------------------------------------------------------------------------------
                                            Next
                                        End If
                                    Next
                                End Using

                                '----------------------------------------------------------------------------------------------------------
                                If SavDwg = True Then
                                    ' Commits before saving so the rebuilt records are part of
                                    ' what SaveAs writes.
                                    tr.Commit()

                                    'Make a backup if asked.
                                    Dim drwdatetim As Date = Directory.GetLastWriteTime(SrcDwg)
                                    ' The file timestamp was read before the copy and save, so
                                    ' PreDat can restore it. The backup copies the
                                    ' still-unmodified file, for example plan.dwg to plan.bak,
                                    ' replacing any older plan.bak.
                                    If DwgBak.Checked = True Then
                                        Dim BakDwg As String
                                        BakDwg = Path.ChangeExtension(SrcDwg, "bak")
                                        File.Delete(BakDwg)
                                        File.Copy(SrcDwg, BakDwg)
                                    End If

                                    ' Keeps the stored preview image rather than regenerating it.
                                    dwg.RetainOriginalThumbnailBitmap = True
                                    ' Overwrites the source file in place, always in
                                    ' DwgVersion.AC1032 format whatever version was read.
                                    dwg.SaveAs(SrcDwg, DwgVersion.AC1032)

                                    'Revert to original date/time if asked.
                                    If PreDat.Checked Then Directory.SetLastWriteTime(SrcDwg, drwdatetim)

                                End If

                                '----------------------------------------------------------------------------------------------------------
                            End Using
                        End Using
                    Else
                        ' EchoString sends the message to the command line of ActEdt; the loop
                        ' then carries on with the next drawing.
                        EchoString(ActEdt, "[" & Path.GetFileName(SrcDwg) & "] Incompatible Drawing!", True)
                    End If
                    Catch ex As System.Exception
                        ' A failure in any step of one drawing is reported with its file name and
                        ' message, and the run continues with the next drawing.
                        EchoString(ActEdt, "[" & Path.GetFileName(SrcDwg) & "] " & ex.Message, True)
                    End Try

                    '----------------------------------------------------------------------------------------------------------
                    InsDwg = InsDwg + 1
                    ' The counter advances for saved, unchanged, skipped and failed drawings
                    ' alike. For 3 of 8 done, 3 / 8 * 100 = 37.5, and CInt rounds half to even,
                    ' giving 38.
                    Dim ProVal As Integer = CInt((InsDwg / DwgArr.Length) * 100)
                    SetValue(ProBar, ProVal)
                    ProLbl.Text = ProVal.ToString & "%"
                    Call DoEvents()

                    '----------------------------------------------------------------------------------------------------------
                Next

                ' Set to 100 even when the run was stopped before the last drawing.
                ProBar.Value = 100
                ProLbl.Text = "100%"
                Cursor = Cursors.Default
                Call DoEvents()

            End If
        Else
            ' Reached when either path box is empty, whatever the list contains.
            MsgBox("Old/New paths are not specified!  ", MsgBoxStyle.Exclamation, Me.Text)
        End If

        '======================================================================================
    End Sub
    '======================================================================================
    Private Function PthUnderOld(ByVal CurPth As String) As Boolean
        '======================================================================================
        'True when the path is the old folder itself or lies inside it (case ignored)
        '======================================================================================

        Dim OldPth As String = PthOld.Text.ToUpper
        ' Both sides are upper-cased, so the prefix test ignores case in the same way as the
        ' text-compare Replace in DoProcess.
        If CurPth.ToUpper.StartsWith(OldPth) = False Then Return False
        ' An exact match counts as under the old folder. So does any prefix match when the old
        ' path already ends in a separator, as a drive root like C:\ does.
        If CurPth.Length = OldPth.Length OrElse OldPth.EndsWith("\") OrElse OldPth.EndsWith("/") Then Return True
        ' Otherwise the character right after the prefix must be a separator, so old C:\Data
        ' matches C:\Data\a.xlsx but not C:\Database\a.xlsx.
        Dim NxtChr As Char = CurPth(OldPth.Length)
        Return NxtChr = "\"c OrElse NxtChr = "/"c

        '======================================================================================
    End Function
    '======================================================================================
    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '======================================================================================
        'Triggers Help
        '======================================================================================

        ShowHelp(ActEdt, "SecPathReplace")

        '======================================================================================
    End Sub
    '======================================================================================
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '======================================================================================
        ' Setup Form appearance
        '======================================================================================

        ' Use DarkAutoCADTheme if checked
        If DarkTheme(ActEdt) = True Then
            ' SetDark is applied only when DarkTheme reports true for the active editor; otherwise
            ' the designer colours stay.
            SetDark(Me)
        End If

        ' Set save format note
        VerLab.Text = "Important: All drawings are saved in " & SaveFormat(ActEdt) & " format!"

        '======================================================================================
    End Sub
    '======================================================================================
    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        '======================================================================================
        'Makes sure the form is on the screen when set visible
        '======================================================================================

        If Me.Visible = True Then
            ' The whole form rectangle must fit inside one screen's working area. A form spanning
            ' two monitors, or partly off the desktop, counts as off-screen and is recentred on
            ' its parent.
            Dim onScreen As Boolean = False
            For Each scrn As Screen In Screen.AllScreens
                If scrn.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    onScreen = True
                    Exit For
                End If
            Next
            If onScreen = False Then
                Me.CenterToParent()
            End If
        End If

        '======================================================================================
    End Sub
    '======================================================================================
    Private Sub SelNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNew.Click
        '======================================================================================
        'Select new path
        '======================================================================================

        Dim FolPick As New FolderBrowserDialog
        With FolPick
            .Description = "Select Folder"
            .ShowNewFolderButton = False
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Only a folder chosen with OK replaces the text. The box can also be typed into,
                ' and DoProcess uses whatever text is there.
                PthNew.Text = .SelectedPath
            End If
        End With

        '======================================================================================
    End Sub
    '======================================================================================
    Private Sub SelOld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelOld.Click
        '======================================================================================
        'Select old path 
        '======================================================================================

        Dim FolPick As New FolderBrowserDialog
        With FolPick
            .Description = "Select Folder"
            .ShowNewFolderButton = False
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The selected folder usually has no trailing separator, so PthUnderOld relies on
                ' the separator check after the prefix. A drive root keeps its backslash.
                PthOld.Text = .SelectedPath
            End If
        End With

        '======================================================================================
    End Sub
    '======================================================================================
    '======================================================================================
    Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click
        '======================================================================================
        'Starts/Stops the processing
        '======================================================================================

        If PrcAct = False Then
            ' DoProcess runs on the UI thread inside this handler. A second click reaches this
            ' handler again through DoEvents and takes the Else branch, clearing PrcAct so the
            ' loop stops before the next drawing.
            StartStop.Text = "Stop Process"
            PrcAct = True
            DoProcess()
            ' Runs after DoProcess returns, whether the run finished or was stopped, and restores
            ' the idle button text, frame title and flag.
            StartStop.Text = "Start Process"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            ' Only clears the flag and labels here; the running DoProcess finishes its current
            ' drawing before it notices.
            StartStop.Text = "Start Process"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If

        '======================================================================================
    End Sub
    '======================================================================================

#End Region

End Class
