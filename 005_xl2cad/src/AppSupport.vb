' Shared helpers for the link data that ties block references to external files. Link records are
' kept as XData under the DSTP_XL2CAD application name: ObjectLinkWrite stores a LinkDataType in a
' fixed field order, and ObjectLinkRead reads it back through LinkDataEval, which also resolves
' the stored file name with ActualFileName. Style files are found by searching the drawing folder,
' the install Data folder and the support paths. Settings files hold alternating key and value
' lines, and a version check compares the host version number against a fixed ceiling.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Public Module AppSupport

    ' App Keys

    Public Const AppKey As String = "XL2CAD"
    Public Const AppIni As String = "XL"
    Public Const AppSet As String = "AppGenSet"
    Public Const AppNam As String = "DSTP_XL2CAD"

    ' XL2CAD Supported Backend Modes

    Public AppMod As String = RegGetValue(AppKey, "Defaults", "AppMod", "ActiveX")

    ' General Variables...

    Public AppPrcLst As New List(Of ObjectId)
    Public AppPntDec As Integer = 8

    ' Link Data

    Public Structure LinkDataType

        ''' <summary>
        ''' FilLnk through SclFac map to XData entries 2 to 7 in the order ObjectLinkWrite writes
        ''' them; FilAct is the resolved path of FilLnk, and InsNam and InsOid are filled only by
        ''' ObjectLinkRead and are never stored.
        ''' </summary>
        Public FilLnk As String
        Public FilAct As String
        Public LnkNam As String
        Public LnkOpt As String
        Public OrgDat As String
        Public StyNam As String
        Public SclFac As String
        Public InsNam As String
        Public InsOid As ObjectId

    End Structure


    '-----------------------------------------------------------------------------------------------------------
    ' AppSupport Module
    '-----------------------------------------------------------------------------------------------------------

    Public Function ActualFileName(ByVal ChkNam As String) As String

        ' Resolve the Actual File Name (Relative or Unqualified)...

        Dim AutDwg As String = ChkNam

        ' Relative names are resolved against the drawing's own path only once the drawing has
        ' been saved, since an unsaved drawing has no folder to resolve against.
        If Bricscad.ApplicationServices.Application.GetSystemVariable("DWGTITLED") = 1 Then

            ' Document Saved

            If SupGenSystem.IsRelativeName(ChkNam) Then

                AutDwg = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), ChkNam)

            End If

        End If

        If AutDwg.ToLower.StartsWith("file:\\") Then

            ' Substring(5) drops only the five characters of "file:", so
            ' "file:\\server\share\a.xls" becomes "\\server\share\a.xls", a UNC path.
            AutDwg = AutDwg.Substring(5)

        End If

        ' Fallbacks apply only when the name does not exist as given: a bare file name is tried in
        ' the editor's Prefix folder, and a relative name is resolved again. If no candidate
        ' exists, the last name is returned as it is, so callers must still check that the file
        ' exists.
        If Not File.Exists(AutDwg) Then

            ' Expand Existing File...

            If System.IO.Path.GetDirectoryName(AutDwg) = "" Then

                ' Must Check for Only a File Name...

                Dim AutPrf As String = SupExtEditor.Prefix(SupExtEditor.ActEdt)
                Dim AutChk As String = AutPrf & AutDwg

                If File.Exists(AutChk) Then

                    AutDwg = AutChk

                End If

            Else

                ' Relative Name

                If SupGenSystem.IsRelativeName(AutDwg) Then

                    Dim AutChk As String = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), AutDwg)

                    If File.Exists(AutChk) Then

                        AutDwg = AutChk

                    End If

                End If

            End If

        End If

        Return AutDwg

    End Function

    Public Sub DefaultsPut(ByVal UseSet As Dictionary(Of String, String))

        For Each KeyVal In UseSet

            ' Every pair is written as a string value under one fixed HKEY_CURRENT_USER key;
            ' values of the same name are overwritten, and values not in UseSet are left as they
            ' were.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\XL2CAD\XL2CAD", KeyVal.Key, KeyVal.Value)

        Next

    End Sub


    Public Function FindStylesAll(ByVal FilExt As String) As List(Of String)

        ' Find List of *.XSF Files - Drawing Level, Support Paths & XLink Directory.

        Dim SrcFls() As String
        Dim SrcFld As String
        Dim SrcLst As New List(Of String)

        SrcFld = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGPREFIX")
        ' The search order matters to FindStyleByName: the drawing folder comes first, then the
        ' install Data folder, then each support path as listed. Duplicates are kept, and only
        ' top-level files are searched.
        SrcFls = System.IO.Directory.GetFiles(SrcFld, "*." & FilExt, System.IO.SearchOption.TopDirectoryOnly)
        SrcLst.AddRange(SrcFls)

        SrcFld = My.Application.Info.DirectoryPath & "\Data"
        SrcFls = System.IO.Directory.GetFiles(SrcFld, "*." & FilExt, System.IO.SearchOption.TopDirectoryOnly)
        SrcLst.AddRange(SrcFls)

        Dim SutPth As String = SupExtEditor.SupportPath(SupExtEditor.ActEdt)
        Dim SutDiv = Split(SutPth, ";")

        For Each SutFld In SutDiv
            SrcFld = SutFld
            ' Entries that do not exist are skipped, including empty ones left by a trailing
            ' semicolon.
            If System.IO.Directory.Exists(SrcFld) Then
                SrcFls = System.IO.Directory.GetFiles(SrcFld, "*." & FilExt, System.IO.SearchOption.TopDirectoryOnly)
                SrcLst.AddRange(SrcFls)
            End If
        Next

        Return SrcLst

    End Function


    Public Function FindStyleByName(ByVal BasNam As String, ByVal FilExt As String) As String

        ' Find Fully Qualified Style File Name Based on Base File Name - No Path Resolution.

        Dim ChkDir As List(Of String)
        Dim ChkBas As String
        Dim ChkFil As String = ""

        ChkDir = FindStylesAll(FilExt)

        For Each ChkNxt As String In ChkDir

            ChkBas = System.IO.Path.GetFileNameWithoutExtension(ChkNxt)

            ' Base names compare case-insensitively and the first hit wins, so a style beside the
            ' drawing overrides one of the same name in Data or on the support paths; an empty
            ' string means no match.
            If ChkBas.ToUpper = BasNam.ToUpper Then
                ' Found
                ChkFil = ChkNxt
                Exit For
            End If

        Next

        Return ChkFil

    End Function


    Public Function HasValidKey(ByVal PrcDic As Dictionary(Of String, String), _
                                ByVal KeyNam As String) As Boolean

        ' Does the Dictionary contain a Key, and does it have a Valid String Entry...

        HasValidKey = False

        If PrcDic.ContainsKey(KeyNam) Then

            ' IsValid decides whether the value counts; a missing key gives False without calling
            ' it.
            If IsValid(PrcDic.Item(KeyNam)) Then HasValidKey = True

        End If

    End Function


    Public Function LinkDataEval(ByVal UseDat As Array) As LinkDataType

        ' Fill the Link Data Structure...

        LinkDataEval = Nothing

        ' Element 0 must hold the application name; otherwise the default structure comes back
        ' with every string Nothing and a null ObjectId. Element 1, the version string written by
        ' ObjectLinkWrite, is not read, and the array needs at least eight elements.
        If UseDat(0) = AppNam Then

            LinkDataEval.FilLnk = UseDat(2)
            LinkDataEval.FilAct = ActualFileName(UseDat(2))
            LinkDataEval.LnkOpt = UseDat(3)
            LinkDataEval.LnkNam = UseDat(4)
            LinkDataEval.OrgDat = UseDat(5)
            LinkDataEval.StyNam = UseDat(6)
            LinkDataEval.SclFac = UseDat(7)

        End If

    End Function


    Public Function ObjectLinkRead(ByVal ChkOid As ObjectId) As LinkDataType

        ' Read a Link Dataset from an Object...

        ObjectLinkRead = Nothing

        ' The id must refer to a block reference that GetObject can open, so the call belongs
        ' inside a transaction; only blocks whose names start with XL2CAD, in any case, are
        ' examined further.
        Dim ChkBlk As Teigha.DatabaseServices.BlockReference = ChkOid.GetObject(OpenMode.ForRead)

        If ChkBlk.Name.ToUpper.StartsWith(AppKey) Then

            Dim ResTyp() As Short = Nothing
            Dim ResDat() As Object = Nothing

            ' When the block carries no XData for the application, the default structure is
            ' returned; otherwise the owning id and the upper-cased block name are added after
            ' evaluation.
            If SupExtEntity.XdataGet(ChkBlk, AppNam, ResTyp, ResDat) Then

                ObjectLinkRead = LinkDataEval(ResDat)
                ObjectLinkRead.InsOid = ChkOid
                ObjectLinkRead.InsNam = ChkBlk.Name.ToUpper

            End If

        End If

    End Function


    Public Function ObjectLinkWrite(ByVal ChkOid As ObjectId, ByVal LnkDat As LinkDataType) As Boolean

        ' Write a Link Dataset to an Object...

        ObjectLinkWrite = False

        Dim ChkBlk As Teigha.DatabaseServices.BlockReference = ChkOid.GetObject(OpenMode.ForWrite)

        If ChkBlk.Name.ToUpper.StartsWith(AppKey) Then

            ' XData - AppNam, XL2CAD File, Option Set, Linked Name, Original Data...

            Dim XdaTyp(0 To 7) As Short
            ' The layout is a 1001 group with the application name, then seven 1000 strings:
            ' format version, file, options, linked name, original data, style and scale factor.
            ' LinkDataEval relies on these positions.
            Dim XdaDat(0 To 7) As String

            XdaTyp(0) = 1001 : XdaDat(0) = AppNam
            XdaTyp(1) = 1000 : XdaDat(1) = "6.00"
            XdaTyp(2) = 1000 : XdaDat(2) = LnkDat.FilLnk
            XdaTyp(3) = 1000 : XdaDat(3) = LnkDat.LnkOpt
            XdaTyp(4) = 1000 : XdaDat(4) = LnkDat.LnkNam
            XdaTyp(5) = 1000 : XdaDat(5) = LnkDat.OrgDat
            XdaTyp(6) = 1000 : XdaDat(6) = LnkDat.StyNam
            XdaTyp(7) = 1000 : XdaDat(7) = LnkDat.SclFac

            SupExtEntity.XdataSet(ChkBlk, XdaTyp, XdaDat)
            ' The result is what XdataSet reports; blocks whose names do not start with XL2CAD are
            ' not touched and give False.
            ObjectLinkWrite = SupExtEntity.XdataSet(ChkBlk, XdaTyp, XdaDat)

        End If

    End Function


    Public Function SettingsRead(ByVal FilNam As String) As Dictionary(Of String, String)

        ' Read an XL2CAD Settings File...

        Dim SetDic As New Dictionary(Of String, String)

        Try

            If File.Exists(FilNam) Then

                Using SetStr As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.Read)

                    Using SetRdr As New StreamReader(SetStr)

                        Do Until SetRdr.EndOfStream

                            ' The file is read as alternating key and value lines, as
                            ' SettingsWrite writes it, so the Version header becomes an ordinary
                            ' entry; with an odd line count the last key gets Nothing as its
                            ' value.
                            Dim KeyTyp As String = SetRdr.ReadLine
                            Dim KeyVal As String = SetRdr.ReadLine

                            ' A repeated key makes Add throw; the handler echoes the message and
                            ' returns the entries read before it, without the ImageMeth default.
                            SetDic.Add(KeyTyp, KeyVal)

                        Loop

                        SetRdr.Close()

                    End Using

                    ' ImageMeth defaults to "1" when a fully read file lacks it; a missing file
                    ' yields an empty dictionary with no defaults.
                    If Not SetDic.ContainsKey("ImageMeth") Then SetDic.Add("ImageMeth", "1")

                    SetStr.Close()

                End Using

            End If

        Catch ex As Exception

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Error Reading File: " & ex.Message, True)

        End Try

        Return SetDic

    End Function


    Public Function SettingsWrite(ByVal FilNam As String, ByVal DatDic As Dictionary(Of String, String))

        ' Write an XL2CAD Settings File...

        Dim RetVal As Boolean = False

        Try

            ' StreamWriter replaces any existing file; the Version/1.0 pair is written first, then
            ' each entry in dictionary order.
            Using SetWrt As New StreamWriter(FilNam)

                ' Version - For Future Updates

                SetWrt.WriteLine("Version")
                SetWrt.WriteLine("1.0")

                ' Settings...

                For Each KeyVal As KeyValuePair(Of String, String) In DatDic
                    SetWrt.WriteLine(KeyVal.Key)
                    SetWrt.WriteLine(KeyVal.Value)
                Next

                SetWrt.Close()

                ' True is set only after every line has been written and the writer closed; any
                ' exception leaves False and echoes the message.
                RetVal = True

            End Using

        Catch ex As Exception

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Error Writing File: " & ex.Message, True)

        End Try

        Return RetVal

    End Function


    Public Function VersionNum() As Single

        ' Get the CAD Version Number, Converted to Single...

        Dim RetVal As Single = 0.0
        Dim RetStr As String

        ' Val stops at the second decimal point, so a value such as "21.2.06" gives 21.2, which
        ' the "0.0" format then rounds to one decimal.
        RetVal = Val(Bricscad.ApplicationServices.Application.GetSystemVariable("_VERNUM"))
        RetStr = RetVal.ToString("0.0")

        VersionNum = CSng(RetStr)

    End Function


    Public Function VersionMax(ByVal CurEdt As Editor) As Single

        ' Get the Highest Version Supported

        Dim RetVal As Single = 0.0

        ' The same ceiling is returned whatever editor is passed.
        VersionMax = 21.99

    End Function


    ''' <summary>
    ''' With the ceiling of 21.99, version 21.2 passes, while 22.0 fails and shows a critical
    ''' message box titled with the product name before False is returned.
    ''' </summary>
    Public Function VersionSupported() As Boolean

        ' Check the Supported CAD Version...

        If VersionNum() <= VersionMax(SupExtEditor.ActEdt) Then

            VersionSupported = True

        Else

            MsgBox("Unsupported CAD Version", MsgBoxStyle.Critical, My.Application.Info.ProductName)
            VersionSupported = False

        End If

    End Function

End Module
