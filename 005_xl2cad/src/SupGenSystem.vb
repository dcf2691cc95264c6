Imports System.IO

' File, path and message-loop helpers. Paths may use "\" or "/" separators.
Public Module SupGenSystem

    Private ReadOnly SepChr As Char() = {"\"c, "/"c}

    ' Copies an existing file to "<file>.bak" before it is overwritten; DelOrg True moves it instead.
    Public Sub BackupFile(FilNam As String, DelOrg As Boolean)
        If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Exit Sub
        Dim BakNam As String = FilNam & ".bak"
        Try
            File.Copy(FilNam, BakNam, True)
            If DelOrg Then File.Delete(FilNam)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

    ' Pumps the Windows message queue.
    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ' Release name of a drawing's file format ("2018" for AC1032), "" when unreadable.
    Public Function DwgVersStr(DwgFil As String) As String
        Dim VerNum As Integer = SupExtEditor.DwgVersInt(DwgFil)
        Select Case VerNum
            Case Integer.MaxValue : Return ""
            Case 1009 : Return "R12"
            Case 1012 : Return "R13"
            Case 1014 : Return "R14"
            Case 1015 : Return "2000"
            Case 1018 : Return "2004"
            Case 1021 : Return "2007"
            Case 1024 : Return "2010"
            Case 1027 : Return "2013"
            Case 1032 : Return "2018"
            Case Else : Return "AC" & VerNum
        End Select
    End Function

    ' True when the file exists and cannot be opened exclusively.
    Public Function FileInUse(FilNam As String) As Boolean
        If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Return False
        Try
            Using FilStr As New FileStream(FilNam, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            Return False
        Catch ex As IOException
            Return True
        Catch ex As UnauthorizedAccessException
            Return True
        End Try
    End Function

    ' Inserts a suffix before the extension: ("a\b.dwg", " (Tables)", "") -> "a\b (Tables).dwg";
    ' a non-empty NewExt (with or without ".") replaces the extension.
    Public Function FileNameAppended(FilNam As String, AddStr As String, NewExt As String) As String
        Dim SepIdx As Integer = FilNam.LastIndexOfAny(SepChr)
        Dim DotIdx As Integer = FilNam.LastIndexOf("."c)
        Dim BasStr As String = FilNam
        Dim ExtStr As String = ""
        If DotIdx > SepIdx Then
            BasStr = FilNam.Substring(0, DotIdx)
            ExtStr = FilNam.Substring(DotIdx)
        End If
        If Not String.IsNullOrEmpty(NewExt) Then
            ExtStr = If(NewExt.StartsWith("."), NewExt, "." & NewExt)
        End If
        Return BasStr & AddStr & ExtStr
    End Function

    ' Path of TrgFil relative to the folder of BasFil (".\x.xlsx", "..\y\x.xlsx"); "" when the two
    ' do not share a root.
    Public Function GetRelativePath(BasFil As String, TrgFil As String) As String
        If String.IsNullOrEmpty(BasFil) OrElse String.IsNullOrEmpty(TrgFil) Then Return ""
        If IsRelativeName(TrgFil) Then Return TrgFil
        Dim BasLst As List(Of String) = SplitPath(BasFil)
        BasLst.RemoveAt(BasLst.Count - 1) ' the folder of the base file
        Dim TrgLst As List(Of String) = SplitPath(TrgFil)
        ' A UNC root is the server and share: "\\srv\share".
        Dim RootNum As Integer = If(BasFil.StartsWith("\\") OrElse TrgFil.StartsWith("\\"), 3, 1)
        If BasLst.Count < RootNum OrElse TrgLst.Count <= RootNum Then Return ""
        For RootIdx As Integer = 0 To RootNum - 1
            If Not String.Equals(BasLst(RootIdx), TrgLst(RootIdx), StringComparison.OrdinalIgnoreCase) Then Return ""
        Next
        Dim CmnNum As Integer = 0
        While CmnNum < BasLst.Count AndAlso CmnNum < TrgLst.Count - 1 AndAlso
              String.Equals(BasLst(CmnNum), TrgLst(CmnNum), StringComparison.OrdinalIgnoreCase)
            CmnNum += 1
        End While
        Dim OutLst As New List(Of String)
        If CmnNum = BasLst.Count Then
            OutLst.Add(".")
        Else
            For UpIdx As Integer = CmnNum To BasLst.Count - 1
                OutLst.Add("..")
            Next
        End If
        For TrgIdx As Integer = CmnNum To TrgLst.Count - 1
            OutLst.Add(TrgLst(TrgIdx))
        Next
        Return String.Join("\", OutLst)
    End Function

    ' Absolute path of RelPth resolved against the folder of BasFil (RelPth itself when absolute).
    Public Function GetRelativeRev(BasFil As String, RelPth As String) As String
        If String.IsNullOrEmpty(RelPth) Then Return ""
        If Not IsRelativeName(RelPth) OrElse String.IsNullOrEmpty(BasFil) Then Return RelPth
        Dim SepStr As String = If(BasFil.Contains("\") AndAlso Not BasFil.StartsWith("/"), "\", "/")
        Dim OutLst As List(Of String) = SplitPath(BasFil)
        OutLst.RemoveAt(OutLst.Count - 1)
        For Each PrtStr As String In RelPth.Split(SepChr, StringSplitOptions.RemoveEmptyEntries)
            If PrtStr = "." Then
                Continue For
            ElseIf PrtStr = ".." Then
                If OutLst.Count > 1 Then OutLst.RemoveAt(OutLst.Count - 1)
            Else
                OutLst.Add(PrtStr)
            End If
        Next
        Dim OutStr As String = String.Join(SepStr, OutLst)
        ' The empty root part already gives one leading separator; a UNC path needs two.
        If BasFil.StartsWith("\\") Then OutStr = "\" & OutStr
        Return OutStr
    End Function

    ' True when the path has no root ("x.xlsx", ".\x.xlsx", "..\y\x.xlsx").
    Public Function IsRelativeName(ChkPth As String) As Boolean
        If String.IsNullOrEmpty(ChkPth) Then Return False
        If ChkPth.StartsWith(".") Then Return True
        If ChkPth.StartsWith("\") OrElse ChkPth.StartsWith("/") Then Return False
        If ChkPth.Length >= 2 AndAlso ChkPth(1) = ":"c Then Return False
        Return True
    End Function

    ' Path parts; the first part is the root ("C:", "" for "/" or a UNC server).
    Private Function SplitPath(FulPth As String) As List(Of String)
        Dim PrtLst As New List(Of String)
        Dim RawLst As String() = FulPth.Split(SepChr)
        For RawIdx As Integer = 0 To RawLst.Length - 1
            Dim PrtStr As String = RawLst(RawIdx)
            If RawIdx = 0 OrElse PrtStr.Length > 0 Then PrtLst.Add(PrtStr)
        Next
        Return PrtLst
    End Function

End Module
