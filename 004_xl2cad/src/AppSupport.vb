' Shared constants and helpers for links stored as extended data on block references whose names
' start with the app key. ObjectLinkWrite packs a LinkDataType into eight xdata items under the
' registered app name. ObjectLinkRead reads them back through LinkDataEval, which maps the items
' by position and resolves the linked file with ActualFileName, so both sides must keep the same
' item order. Other helpers find style files by extension in a fixed folder order, read and write
' settings files as alternating key and value lines, store defaults in the registry and check the
' host version against a fixed maximum.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports xl2cad.SupExtEntity
Imports xl2cad.SupExtEditor
Imports xl2cad.SupExtRegistry
Imports xl2cad.SupExtStrings
Imports xl2cad.SupGenSystem

Public Module AppSupport

    'public values set by setup sub
    Public Const AppKey As String = "XL2CAD"
    Public Const AppIni As String = "XL"
    Public Const AppSet As String = "AppGenSet"
    Public Const AppNam As String = "DSTP_" & AppKey
    Public AppPrcLst As New List(Of ObjectId)
    Public AppPntDec As Integer = 8
    ''' <summary>
    ''' Read once when the module is first used, so a later registry change is not seen until the
    ''' add-in is loaded again.
    ''' </summary>
    Public AppMod As String = RegGetValue(AppKey, "Defaults", "AppMod", "ActiveX")

    ''' <summary>
    ''' All link values are held as text; InsNam and InsOid are filled only by ObjectLinkRead, not
    ''' from the xdata.
    ''' </summary>
    Public Structure LinkDataType
        Dim FilLnk As String
        Dim FilAct As String
        Dim LnkNam As String
        Dim LnkOpt As String
        Dim OrgDat As String
        Dim StyNam As String
        Dim SclFac As String
        Dim InsNam As String
        Dim InsOid As ObjectId
    End Structure

    Public Function ActualFileName(ByVal ChkNam As String) As String
        Dim strRetNam As String = ChkNam

        ' Relative names are resolved against the drawing's full path only once the drawing has
        ' been saved with a name (DWGTITLED 1).
        If Application.GetSystemVariable("DWGTITLED") = 1 AndAlso IsRelativeName(ChkNam) Then
            strRetNam = GetRelativeRev(FullName(ActEdt), ChkNam)
        End If

        ' Cuts the first five characters of the "file:\\" prefix, so "file:\\srv\share\a.xls"
        ' becomes "\\srv\share\a.xls".
        If strRetNam.ToLower.StartsWith("file:\\") Then strRetNam = strRetNam.Substring(5)

        ' Fallbacks run only when the path does not exist: a bare name such as "a.xlsx" is tried
        ' in the drawing folder, and a relative path is resolved again; if nothing is found, the
        ' name is returned unchanged.
        If Not IO.File.Exists(strRetNam) Then
            If IO.Path.GetDirectoryName(strRetNam) = "" Then
                Dim strFilPth = Prefix(ActEdt) & strRetNam
                If IO.File.Exists(strFilPth) Then strRetNam = strFilPth
            Else
                If IsRelativeName(strRetNam) Then
                    Dim strRelNam As String = GetRelativeRev(FullName(ActEdt), strRetNam)
                    If IO.File.Exists(strRelNam) Then strRetNam = strRelNam
                End If

            End If
        End If

        Return strRetNam
    End Function

    Public Sub DefaultsPut(ByVal UseSet As Dictionary(Of String, String))
        Dim strRegKey As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\XL2CAD\" & AppKey

        For Each usrEnm In UseSet
            ' Registry.SetValue creates the key if it is missing; each setting becomes one string
            ' value.
            My.Computer.Registry.SetValue(strRegKey, usrEnm.Key, usrEnm.Value)
        Next
    End Sub

    Public Function FindStylesAll(ByVal FilExt As String) As List(Of String)
        Dim strFilPth As String = ""
        Dim lstFilLst As New List(Of String)

        strFilPth = Application.GetSystemVariable("DWGPREFIX")
        ' Search order is drawing folder, then the add-in's Data folder, then each support path;
        ' duplicates are kept.
        Dim strAryFil() As String = IO.Directory.GetFiles(strFilPth, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
        lstFilLst.AddRange(strAryFil)

        strFilPth = My.Application.Info.DirectoryPath & "\Data"
        strAryFil = IO.Directory.GetFiles(strFilPth, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
        lstFilLst.AddRange(strAryFil)

        Dim strAryPth As Array = Split(SupportPath(ActEdt), ";")
        For Each strEnmPth As String In strAryPth
            strFilPth = strEnmPth
            ' Support path entries that do not exist, including an empty entry from a trailing
            ' semicolon, are skipped.
            If IO.Directory.Exists(strFilPth) Then
                strAryFil = IO.Directory.GetFiles(strFilPth, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
                lstFilLst.AddRange(strAryFil)
            End If
        Next

        Return lstFilLst
    End Function

    Public Function FindStyleByName(ByVal BasNam As String, ByVal FilExt As String) As String
        Dim strRetPth As String = ""
        Dim lstFilLst As List(Of String) = FindStylesAll(FilExt)

        For Each filEnm As String In lstFilLst
            ' The first match in search order wins, so a style in the drawing folder overrides the
            ' same name elsewhere; returns "" if none matches.
            If IO.Path.GetFileNameWithoutExtension(filEnm).ToUpper = BasNam.ToUpper Then strRetPth = filEnm : Exit For
        Next

        Return strRetPth
    End Function

    Public Function HasValidKey(ByVal PrcDic As Dictionary(Of String, String), ByVal KeyNam As String) As Boolean
        Dim blnHasVal As Boolean = False

        If PrcDic.ContainsKey(KeyNam) Then
            If IsValid(PrcDic(KeyNam)) Then blnHasVal = True
        End If

        Return blnHasVal
    End Function

    Public Function LinkDataEval(ByVal UseDat As Array) As LinkDataType
        Dim objLnkDat As New LinkDataType

        ' Item 0 must be the registered app name, or an empty structure is returned. Item 1, the
        ' version tag, is skipped, and items 2 to 7 match the slots ObjectLinkWrite fills.
        If UseDat(0) = AppNam Then
            objLnkDat.FilLnk = UseDat(2)
            ' FilLnk keeps the stored text, while FilAct holds the resolved path used to open the
            ' file.
            objLnkDat.FilAct = ActualFileName(UseDat(2))
            objLnkDat.LnkOpt = UseDat(3)
            objLnkDat.LnkNam = UseDat(4)
            objLnkDat.OrgDat = UseDat(5)
            objLnkDat.StyNam = UseDat(6)
            objLnkDat.SclFac = UseDat(7)
        End If

        Return objLnkDat
    End Function

    Public Function ObjectLinkRead(ByVal ChkOid As ObjectId) As LinkDataType
        Dim objLnkDat As New LinkDataType

        ' Needs an open transaction, and DirectCast throws if the id is not a block reference.
        Dim insRef As BlockReference = DirectCast(ChkOid.GetObject(OpenMode.ForRead), BlockReference)
        If insRef.Name.ToUpper.StartsWith(AppKey) Then
            Dim UseSiz() As Short = Nothing
            Dim UseDat() As Object = Nothing
            Dim blnGetDat As Boolean = XdataGet(insRef, AppNam, UseSiz, UseDat)
            If blnGetDat Then
                objLnkDat = LinkDataEval(UseDat)
                objLnkDat.InsOid = ChkOid
                objLnkDat.InsNam = insRef.Name.ToUpper
            End If
        End If

        Return objLnkDat
    End Function

    Public Function ObjectLinkWrite(ByVal ChkOid As ObjectId, ByVal LnkDat As LinkDataType) As Boolean
        Dim blnPutDat As Boolean = False

        Dim insRef As BlockReference = DirectCast(ChkOid.GetObject(OpenMode.ForWrite), BlockReference)
        If insRef.Name.ToUpper.StartsWith(AppKey) Then
            Dim UseSiz(7) As Short
            Dim UseDat(7) As String
            ' Group code 1001 opens the xdata for the registered app and 1000 marks each string
            ' item; "6.00" sits in item 1 as a version tag.
            UseSiz(0) = 1001
            UseDat(0) = AppNam
            UseSiz(1) = 1000
            UseDat(1) = "6.00"
            UseSiz(2) = 1000
            UseDat(2) = LnkDat.FilLnk
            UseSiz(3) = 1000
            UseDat(3) = LnkDat.LnkOpt
            UseSiz(4) = 1000
            UseDat(4) = LnkDat.LnkNam
            UseSiz(5) = 1000
            UseDat(5) = LnkDat.OrgDat
            UseSiz(6) = 1000
            UseDat(6) = LnkDat.StyNam
            UseSiz(7) = 1000
            UseDat(7) = LnkDat.SclFac
            XdataSet(insRef, UseSiz, UseDat)
            ' The result is False for a block whose name lacks the app key, otherwise it is the
            ' result from XdataSet.
            blnPutDat = XdataSet(insRef, UseSiz, UseDat)
        End If

        Return blnPutDat
    End Function

    Public Function SettingsRead(ByVal FilNam As String) As Dictionary(Of String, String)
        Dim dicSetRet As New Dictionary(Of String, String)

        Try
            If IO.File.Exists(FilNam) Then
                Using filStrEdt As New IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                    Using strRdtr As New IO.StreamReader(filStrEdt)
                        ' Lines are read in pairs as key then value, so the "Version"/"1.0" header
                        ' from SettingsWrite becomes an ordinary entry. A repeated key throws and
                        ' is reported, and the entries read so far are returned. A missing file
                        ' gives an empty dictionary.
                        Do Until strRdtr.EndOfStream
                            Dim strKey As String = strRdtr.ReadLine()
                            Dim strVal As String = strRdtr.ReadLine()
                            dicSetRet.Add(strKey, strVal)
                        Loop
                        strRdtr.Close()
                    End Using
                    ' Older files without ImageMeth get the default "1".
                    If Not dicSetRet.ContainsKey("ImageMeth") Then dicSetRet.Add("ImageMeth", "1")
                    filStrEdt.Close()
                End Using
            End If
        Catch ex As Exception
            EchoString(ActEdt, "Error Reading File: " & ex.Message, True)
        End Try

        Return dicSetRet
    End Function

    Public Function SettingsWrite(ByVal FilNam As String, ByVal DatDic As Dictionary(Of String, String))
        Dim blnRetOke = False
        Try
            ' The file is overwritten, and the header pair goes first, so DatDic must not hold a
            ' "Version" key, or SettingsRead meets a duplicate key.
            Using strWriObj As New IO.StreamWriter(FilNam)
                strWriObj.WriteLine("Version")
                strWriObj.WriteLine("1.0")

                For Each datEnm As KeyValuePair(Of String, String) In DatDic
                    strWriObj.WriteLine(datEnm.Key)
                    strWriObj.WriteLine(datEnm.Value)
                Next
                strWriObj.Close()

                blnRetOke = True
            End Using
        Catch ex As Exception
            EchoString(ActEdt, "Error Writing File: " & ex.Message, True)
        End Try

        Return blnRetOke
    End Function

    Public Function VersionNum() As Single
        Dim sngCadVer As Single = 0.0
        Dim sngMajVer As Single = Application.Version.Major
        ' Minor version is scaled by 0.01 and the sum rounded to one decimal, so 24.1 becomes
        ' 24.01 and then 24.0, and 24.10 becomes 24.1.
        Dim sngMinVer As Single = Application.Version.Minor * 0.01
        sngCadVer = sngMajVer + sngMinVer
        Return sngCadVer.ToString("0.0")
    End Function

    Public Function VersionMax(ByVal CurEdt As Editor) As Single
        Return 24.1
    End Function

    Public Function VersionSupported() As Boolean
        ' The ceiling is the constant 24.1 whatever editor is passed; a newer host gets a message
        ' box and False.
        If VersionNum() <= VersionMax(ActEdt) Then
            Return True
        Else
            MsgBox("Unsupported CAD Version", vbOKOnly + vbCritical, My.Application.Info.ProductName)
            Return False
        End If
    End Function

End Module
