' Helpers for reading and writing the link data that ties an inserted block to a source file, and
' for finding the files and settings that data names. ObjectLinkWrite stores a LinkDataType as
' xdata on a block reference whose name starts with AppKey, and ObjectLinkRead reverses it through
' LinkDataEval, which also resolves the stored path with ActualFileName. FindStylesAll gathers
' candidate files from the drawing folder, the assembly's Data folder and the support path, and
' FindStyleByName takes the first match by base name. SettingsRead and SettingsWrite keep
' key/value pairs as alternating lines of a text file.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Module AppSupport

   ''' <summary>
   ''' Used both as the registry application key and as the required block-name prefix, matched
   ''' case-insensitively, for linked blocks.
   ''' </summary>
   Public Const AppKey As String = "XL2CAD"
   Public Const AppIni As String = "XL"
   Public Const AppSet As String = "AppGenSet"
   ''' <summary>
   ''' Registered application name written as the first xdata item (code 1001); LinkDataEval accepts
   ''' data only when item 0 equals it.
   ''' </summary>
   Public Const AppNam As String = "DSTP_XL2CAD"

   Public AppPrcLst As New List(Of ObjectId)


   Public AppPntDec As Integer = 8
   ''' <summary>
   ''' Read once when the module is first used, so later registry changes are not seen until the
   ''' host reloads.
   ''' </summary>
   Public AppMod As String = SupExtRegistry.RegGetValue(AppKey, "Defaults", "AppMod", "ActiveX")

   ''' <summary>
   ''' The first seven fields mirror the stored xdata, except FilAct, which is derived from FilLnk;
   ''' InsNam and InsOid are filled by ObjectLinkRead from the block itself and are never written.
   ''' </summary>
   Public Structure LinkDataType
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

   Public Function ActualFileName(ByVal ChkNam As String) As String
      Dim ActFil As String = ChkNam

      '--Make sure we have a full pathfile name
      If Application.GetSystemVariable("DWGTITLED") = 1 Then
         If SupGenSystem.IsRelativeName(ChkNam) Then
            ActFil = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), ChkNam)
         End If
      End If

      '--Check On Header
      If ActFil.ToLower.StartsWith("file:\\") Then
         ' Drops the five-character "file:" scheme and keeps everything after it.
         ActFil = ActFil.Substring(5)
      End If

      '--Check On Prefix
      If Not File.Exists(ActFil) Then
         If Path.GetDirectoryName(ActFil) = "" Then
            Dim ChkFil As String = SupExtEditor.Prefix(SupExtEditor.ActEdt) & ActFil
            If File.Exists(ChkFil) Then
               ActFil = ChkFil
            End If
         ElseIf SupGenSystem.IsRelativeName(ActFil) Then
            Dim ChkFil As String = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), ActFil)
            If File.Exists(ChkFil) Then
               ActFil = ChkFil
            End If
         End If
      End If

      Return ActFil
   End Function
   Public Sub DefaultsPut(ByVal UseSet As Dictionary(Of String, String))
      For Each KvpSet As KeyValuePair(Of String, String) In UseSet
         My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\XL2CAD\XL2CAD", KvpSet.Key, KvpSet.Value)
      Next
   End Sub
   Public Function FindStylesAll(ByVal FilExt As String) As List(Of String)
      Dim StyAll As New List(Of String)

      '--Local DWG Pathfile
      Dim ChkPth As String = Application.GetSystemVariable("DWGPREFIX")
      ' Sources are added in a fixed order (drawing folder, Data folder, then each support path
      ' entry), and no duplicates are removed, so earlier folders win in FindStyleByName.
      Dim FndStr As String() = Directory.GetFiles(ChkPth, "*." & FilExt, SearchOption.TopDirectoryOnly)
      StyAll.AddRange(FndStr)

      '--XL2CAD Path
      ChkPth = My.Application.Info.DirectoryPath & "\Data"
      FndStr = Directory.GetFiles(ChkPth, "*." & FilExt, SearchOption.TopDirectoryOnly)
      StyAll.AddRange(FndStr)

      '--Validate Support Variable
      Dim VldStr As String = SupExtEditor.SupportPath(SupExtEditor.ActEdt)
      Dim SplStr As Array
      SplStr = Split(VldStr, ";")
      ' Support entries that are not existing folders, including empty ones from a trailing
      ' semicolon, are skipped.
      For Each ChkPth In SplStr
         If Directory.Exists(ChkPth) Then
            FndStr = Directory.GetFiles(ChkPth, "*." & FilExt, SearchOption.TopDirectoryOnly)
            StyAll.AddRange(FndStr)
         End If
      Next

      '--Return List
      Return StyAll
   End Function

   Public Function FindStyleByName(ByVal BasNam As String, ByVal FilExt As String) As String
      Dim StyNam As String = ""

      Dim LstSty As List(Of String) = FindStylesAll("XSF")
      For Each StyPth As String In LstSty
         Dim ActBas As String = Path.GetFileNameWithoutExtension(StyPth)
         ' Base names compare case-insensitively; the first hit in FindStylesAll order is
         ' returned, or "" when nothing matches.
         If ActBas.ToUpper = BasNam.ToUpper Then
            StyNam = StyPth
            Exit For
         End If
      Next

      Return StyNam
   End Function
   Public Function HasValidKey(ByVal PrcDic As Dictionary(Of String, String), ByVal KeyNam As String) As Boolean
      HasValidKey = False
      If PrcDic.ContainsKey(KeyNam) Then
         If SupExtStrings.IsValid(PrcDic.Item(KeyNam)) Then
            HasValidKey = True
         End If
      End If
   End Function

   Public Function LinkDataEval(ByVal UseDat As Array) As LinkDataType
      Dim CatStr As Object
      Dim LnkDat As New LinkDataType

      CatStr = UseDat(0)
      ' Index 1 holds the version string written by ObjectLinkWrite and is not read; any other app
      ' name returns an empty structure.
      If CatStr = AppNam Then
         LnkDat.FilLnk = UseDat(2)
            LnkDat.FilAct = ActualFileName(UseDat(2))
            LnkDat.LnkOpt = UseDat(3)
            LnkDat.LnkNam = UseDat(4)
            LnkDat.OrgDat = UseDat(5)
         LnkDat.StyNam = UseDat(6)
         LnkDat.SclFac = UseDat(7)
      End If
      Return LnkDat
   End Function

   Public Function ObjectLinkRead(ByVal ChkOid As ObjectId) As LinkDataType
      Dim LnkDat As New LinkDataType

      '--Make sure we can edit it
      Dim LnkBlk As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
      If LnkBlk.Name.ToUpper.StartsWith(AppKey) Then
         Dim ValCod As Short() = Nothing
         Dim ValDat As Object() = Nothing
         If SupExtEntity.XdataGet(LnkBlk, AppNam, ValCod, ValDat) Then
            LnkDat = LinkDataEval(ValDat)
            LnkDat.InsOid = ChkOid
            LnkDat.InsNam = LnkBlk.Name.ToUpper
         End If
      End If

      Return LnkDat
   End Function

   Public Function ObjectLinkWrite(ByVal ChkOid As ObjectId, ByVal LnkDat As LinkDataType) As Boolean
      Dim Success As Boolean = False

      '--Make sure we can edit it
      Dim LnkBlk As BlockReference = ChkOid.GetObject(OpenMode.ForWrite)
      If LnkBlk.Name.ToUpper.StartsWith(AppKey) Then
         ' Eight items in the order LinkDataEval reads them: app name, version, then the six link
         ' fields.
         Dim ListCod(7) As Short
         Dim ListVal(7) As String
         ListCod(0) = 1001 : ListVal(0) = AppNam
         ListCod(1) = 1000 : ListVal(1) = "6.00"
            ListCod(2) = 1000 : ListVal(2) = LnkDat.FilLnk
            ListCod(3) = 1000 : ListVal(3) = LnkDat.LnkOpt
            ListCod(4) = 1000 : ListVal(4) = LnkDat.LnkNam
            ListCod(5) = 1000 : ListVal(5) = LnkDat.OrgDat
         ListCod(6) = 1000 : ListVal(6) = LnkDat.StyNam
         ListCod(7) = 1000 : ListVal(7) = LnkDat.SclFac
         Call SupExtEntity.XdataSet(LnkBlk, ListCod, ListVal)

         Success = SupExtEntity.XdataSet(LnkBlk, ListCod, ListVal)
      End If

      Return Success
   End Function
   Public Function SettingsRead(ByVal FilNam As String) As Dictionary(Of String, String)
      Dim UseDic As New Dictionary(Of String, String)

      Try
         '--Values
         If File.Exists(FilNam) Then
            Using UseStr As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.Read)
               Using FilRdr As New StreamReader(UseStr)
                  ' Each record is a key line followed by a value line; a missing final value line
                  ' gives that key a Nothing value.
                  Do
                     Dim UseKey As String = FilRdr.ReadLine
                     Dim UseVal As String = FilRdr.ReadLine
                     ' A repeated key throws, which the Catch below reports, and the entries read
                     ' before it are still returned.
                     UseDic.Add(UseKey, UseVal)
                  Loop Until FilRdr.EndOfStream
                  FilRdr.Close()
               End Using
               ' Guarantees an ImageMeth entry whenever the file exists and was read without
               ' error.
               If Not UseDic.ContainsKey("ImageMeth") Then
                  UseDic.Add("ImageMeth", "1")
               End If
               UseStr.Close()
            End Using
         End If
      Catch ex As Exception
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "Error Reading File: " & ex.Message, True)
      End Try

      Return UseDic
   End Function
   Public Function SettingsWrite(ByVal FilNam As String, ByVal DatDic As Dictionary(Of String, String))
      Dim Success As Boolean = False

      '--Values
      Try
         Using UseStr As New StreamWriter(FilNam)
            '--Version
            UseStr.WriteLine("Version")
            UseStr.WriteLine("1.0")

            For Each AttCol As KeyValuePair(Of String, String) In DatDic
               UseStr.WriteLine(AttCol.Key)
               UseStr.WriteLine(AttCol.Value)
            Next
            UseStr.Close()
            Success = True
         End Using
      Catch ex As Exception
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "Error Writing File: " & ex.Message, True)
      End Try

      Return Success
   End Function

   Public Function VersionNum() As Single
      Dim CurVer As Single = 0.0F
      Dim AcdMaj As Single = Application.Version.Major
      ' Minor is scaled to hundredths: release 24.1 gives 24 + 0.01 = 24.01, which the "0.0"
      ' format turns into "24.0" and then 24.0 as a Single.
      Dim AcdMin As Single = (Application.Version.Minor * 0.01)
      CurVer = AcdMaj + AcdMin

      Return CurVer.ToString("0.0")
   End Function
   Public Function VersionMax(ByVal CurEdt As Editor) As Single
      Dim MaxVer As Single = 0.0F

#If Not (AC2011 Or AC2012) Then
      MaxVer = 24.1
#Else
      MaxVer = 24.1
#End If

      Return MaxVer

   End Function
   Public Function VersionSupported() As Boolean
      ' With the 24.1 ceiling, a host that VersionNum reports as 24.0 passes and one reported as
      ' 25.0 fails with a message box.
      If VersionNum() <= VersionMax(SupExtEditor.ActEdt) Then
         Return True
      End If
      MsgBox("Unsupported CAD Version", MsgBoxStyle.Critical, My.Application.Info.ProductName)
      Return False
   End Function

End Module
