' Stand-in for Microsoft Excel's Workbook, Sheets, Worksheet, Names and Name objects; not the real product.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

''' <summary>Excel.Workbook: a ClosedXML workbook kept in memory, or a loaded add-in.</summary>
Public Class ExlWorkbook
    Inherits ExlObject

    Friend ReadOnly App As ExlApplication
    Friend Wb As XLWorkbook
    Friend AddinAssembly As Assembly
    Friend FullPath As String = ""
    Friend ReadOnly SheetList As New List(Of ExlWorksheet)
    Friend ActSheet As ExlWorksheet
    Private _Saved As Boolean = True

    Friend Sub New(Owner As ExlApplication)
        App = Owner
    End Sub

    Friend Sub Touch()
        _Saved = False
        App.Changed()
    End Sub

    ''' <summary>Wraps the ClosedXML sheets; the tab marked active becomes the active sheet.</summary>
    Friend Sub LoadSheets()
        SheetList.Clear()
        For Each Ws As IXLWorksheet In Wb.Worksheets
            SheetList.Add(New ExlWorksheet(Me, Ws))
        Next
        ActSheet = SheetList.FirstOrDefault(Function(S) S.Ws.TabActive)
        If ActSheet Is Nothing AndAlso SheetList.Count > 0 Then ActSheet = SheetList(0)
    End Sub

    Public ReadOnly Property Application As ExlApplication
        Get
            Return App
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            Return FullPath
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(FullPath)
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            If Not FullPath.Contains(IO.Path.DirectorySeparatorChar) AndAlso Not FullPath.Contains("\") Then Return ""
            Return IO.Path.GetDirectoryName(FullPath)
        End Get
    End Property

    Public Property [ReadOnly] As Boolean

    Public Property Saved As Boolean
        Get
            Return _Saved
        End Get
        Set(value As Boolean)
            _Saved = value
        End Set
    End Property

    Public ReadOnly Property ActiveSheet As ExlWorksheet
        Get
            Return ActSheet
        End Get
    End Property

    Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
        Get
            Dim Coll As New ExlSheets(Me)
            If IsMissing(Index) Then Return Coll
            Return Coll.Item(Index)
        End Get
    End Property

    Public ReadOnly Property Worksheets(Optional Index As Object = Nothing) As Object
        Get
            Return Sheets(Index)
        End Get
    End Property

    Public ReadOnly Property Names(Optional Index As Object = Nothing) As Object
        Get
            Dim Coll As New ExlNames(Me)
            If IsMissing(Index) Then Return Coll
            Return Coll.Item(Index)
        End Get
    End Property

    Public Sub Activate()
        If AddinAssembly IsNot Nothing Then Exit Sub
        App.ActiveBook = Me
        App.Changed()
    End Sub

    Public Sub Save()
        If AddinAssembly IsNot Nothing Then Exit Sub
        If [ReadOnly] Then Throw ExlError("'" & Name & "' is read-only. To save a copy, click OK, then give the workbook a new name.")
        If Path = "" Then FullPath = IO.Path.GetFullPath(FullPath & ".xlsx")
        WriteFile(FullPath)
    End Sub

    Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing)
        If AddinAssembly IsNot Nothing Then Exit Sub
        Dim Target As String = If(IsMissing(Filename), FullPath, CStr(Filename))
        If IO.Path.GetExtension(Target) = "" Then Target &= ".xlsx"
        Target = IO.Path.GetFullPath(Target)
        WriteFile(Target)
        FullPath = Target
        [ReadOnly] = False
        App.Changed()
    End Sub

    Private Sub WriteFile(Target As String)
        For Each Sh As ExlWorksheet In SheetList
            Sh.Ws.TabActive = (Sh Is ActSheet)
            Sh.Ws.TabSelected = (Sh Is ActSheet)
        Next
        Wb.SaveAs(Target)
        _Saved = True
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing)
        If Not IsMissing(SaveChanges) AndAlso CBool(SaveChanges) Then
            If IsMissing(Filename) Then Save() Else SaveAs(Filename)
        End If
        App.RemoveBook(Me)
    End Sub

    Friend Function SheetOf(Ws As IXLWorksheet) As ExlWorksheet
        For Each Sh As ExlWorksheet In SheetList
            If Sh.Ws Is Ws OrElse Sh.Ws.Name = Ws.Name Then Return Sh
        Next
        Return Nothing
    End Function
End Class

''' <summary>Workbook.Sheets / Workbook.Worksheets.</summary>
Public Class ExlSheets
    Inherits ExlObject
    Implements IEnumerable

    Private ReadOnly _Book As ExlWorkbook
    Friend Sub New(Book As ExlWorkbook)
        _Book = Book
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _Book.SheetList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As ExlWorksheet
        Get
            If TypeOf Index Is String Then
                For Each Sh As ExlWorksheet In _Book.SheetList
                    If String.Compare(Sh.Ws.Name, CStr(Index), True) = 0 Then Return Sh
                Next
                Throw ExlError("Subscript out of range")
            End If
            Dim Ind As Integer = CInt(Index)
            If Ind < 1 OrElse Ind > _Book.SheetList.Count Then Throw ExlError("Subscript out of range")
            Return _Book.SheetList(Ind - 1)
        End Get
    End Property

    ''' <summary>Adds a sheet before the active one (or after After); it becomes active with A1 selected.</summary>
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As ExlWorksheet
        Dim Num As Integer = 1
        Do While _Book.SheetList.Any(Function(S) String.Compare(S.Ws.Name, "Sheet" & Num, True) = 0)
            Num += 1
        Loop
        Dim Pos As Integer
        If TypeOf After Is ExlWorksheet Then
            Pos = _Book.SheetList.IndexOf(DirectCast(After, ExlWorksheet)) + 2
        ElseIf TypeOf Before Is ExlWorksheet Then
            Pos = _Book.SheetList.IndexOf(DirectCast(Before, ExlWorksheet)) + 1
        ElseIf _Book.ActSheet IsNot Nothing Then
            Pos = _Book.SheetList.IndexOf(_Book.ActSheet) + 1
        Else
            Pos = 1
        End If
        If Pos < 1 Then Pos = 1
        Dim Ws As IXLWorksheet = _Book.Wb.Worksheets.Add("Sheet" & Num, Pos)
        Dim Sh As New ExlWorksheet(_Book, Ws)
        _Book.SheetList.Insert(Pos - 1, Sh)
        Sh.Activate()
        _Book.Touch()
        Return Sh
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New ExlEnumerator(_Book.SheetList.Cast(Of Object).ToArray)
    End Function
End Class

''' <summary>Excel.Worksheet, with its own selection and active cell.</summary>
Public Class ExlWorksheet
    Inherits ExlObject

    Friend ReadOnly Book As ExlWorkbook
    Friend ReadOnly Ws As IXLWorksheet
    Friend SelR1 As Integer = 1, SelC1 As Integer = 1, SelR2 As Integer = 1, SelC2 As Integer = 1
    Friend ActRow As Integer = 1, ActCol As Integer = 1

    Friend Sub New(Owner As ExlWorkbook, Sheet As IXLWorksheet)
        Book = Owner
        Ws = Sheet
    End Sub

    Public ReadOnly Property Application As ExlApplication
        Get
            Return Book.App
        End Get
    End Property

    Public Property Name As String
        Get
            Return Ws.Name
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?*[]".ToCharArray) >= 0 OrElse value.StartsWith("'") OrElse value.EndsWith("'") Then
                Throw ExlError("You typed an invalid name for a sheet or chart.")
            End If
            For Each Sh As ExlWorksheet In Book.SheetList
                If Sh IsNot Me AndAlso String.Compare(Sh.Ws.Name, value, True) = 0 Then Throw ExlError("That name is already taken. Try a different one.")
            Next
            Ws.Name = value
            Book.Touch()
        End Set
    End Property

    Public Sub Activate()
        Book.ActSheet = Me
        Book.Activate()
        Book.App.Changed()
    End Sub

    Public Sub [Select](Optional Replace As Object = Nothing)
        Activate()
    End Sub

    Public ReadOnly Property Cells(Optional Row As Object = Nothing, Optional Column As Object = Nothing) As Object
        Get
            Dim All As New ExlRange(Me, 1, 1, MaxRow, MaxCol)
            If IsMissing(Row) Then Return All
            Return All.Item(Row, Column)
        End Get
    End Property

    ''' <summary>Range("A1:C4"), Range("Name") or Range(cell1, cell2).</summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As ExlRange
        Get
            Dim First As ExlRange = ToRange(Cell1)
            If IsMissing(Cell2) Then Return First
            Dim Second As ExlRange = ToRange(Cell2)
            Return New ExlRange(Me, Math.Min(First.R1, Second.R1), Math.Min(First.C1, Second.C1), Math.Max(First.R2, Second.R2), Math.Max(First.C2, Second.C2))
        End Get
    End Property

    Private Function ToRange(Arg As Object) As ExlRange
        If TypeOf Arg Is ExlRange Then Return DirectCast(Arg, ExlRange)
        Dim Sheet As String = "", R1, C1, R2, C2 As Integer
        If TryParse(CStr(Arg), Sheet, R1, C1, R2, C2) Then Return New ExlRange(Me, R1, C1, R2, C2)
        Dim Nm As ExlName = New ExlNames(Book).Find(CStr(Arg))
        If Nm IsNot Nothing Then Return Nm.RefersToRange
        Throw ExlError("Method 'Range' of object '_Worksheet' failed")
    End Function

    Public ReadOnly Property Columns(Optional Index As Object = Nothing) As Object
        Get
            Dim All As New ExlRange(Me, 1, 1, MaxRow, MaxCol, ExlRange.ModeColumns)
            If IsMissing(Index) Then Return All
            Return All.Item(Index)
        End Get
    End Property

    Public ReadOnly Property Rows(Optional Index As Object = Nothing) As Object
        Get
            Dim All As New ExlRange(Me, 1, 1, MaxRow, MaxCol, ExlRange.ModeRows)
            If IsMissing(Index) Then Return All
            Return All.Item(Index)
        End Get
    End Property

    ''' <summary>The used area (A1 when the sheet is empty).</summary>
    Public ReadOnly Property UsedRange As ExlRange
        Get
            Dim Used As IXLRange = Ws.RangeUsed
            If Used Is Nothing Then Return New ExlRange(Me, 1, 1, 1, 1)
            Dim A As IXLRangeAddress = Used.RangeAddress
            Return New ExlRange(Me, A.FirstAddress.RowNumber, A.FirstAddress.ColumnNumber, A.LastAddress.RowNumber, A.LastAddress.ColumnNumber)
        End Get
    End Property

    Public ReadOnly Property Shapes As ExlShapes
        Get
            Return New ExlShapes(Me)
        End Get
    End Property

    Public ReadOnly Property Names(Optional Index As Object = Nothing) As Object
        Get
            Return Book.Names(Index)
        End Get
    End Property
End Class

''' <summary>Workbook.Names (workbook-level names first, then sheet-level ones).</summary>
Public Class ExlNames
    Inherits ExlObject
    Implements IEnumerable

    Private ReadOnly _Book As ExlWorkbook
    Friend Sub New(Book As ExlWorkbook)
        _Book = Book
    End Sub

    Friend Function All() As List(Of ExlName)
        Dim Res As New List(Of ExlName)
        For Each Nr As IXLNamedRange In _Book.Wb.NamedRanges
            Res.Add(New ExlName(_Book, Nr, Nothing))
        Next
        For Each Sh As ExlWorksheet In _Book.SheetList
            For Each Nr As IXLNamedRange In Sh.Ws.NamedRanges
                Res.Add(New ExlName(_Book, Nr, Sh))
            Next
        Next
        Return Res
    End Function

    Friend Function Find(Text As String) As ExlName
        For Each Nm As ExlName In All()
            If String.Compare(Nm.Name, Text, True) = 0 OrElse String.Compare(Nm.Nr.Name, Text, True) = 0 Then Return Nm
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return All().Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As ExlName
        Get
            If TypeOf Index Is String Then
                Dim Nm As ExlName = Find(CStr(Index))
                If Nm Is Nothing Then Throw ExlError("Subscript out of range")
                Return Nm
            End If
            Dim Lst As List(Of ExlName) = All()
            Dim Ind As Integer = CInt(Index)
            If Ind < 1 OrElse Ind > Lst.Count Then Throw ExlError("Subscript out of range")
            Return Lst(Ind - 1)
        End Get
    End Property

    ''' <summary>Add(Name, RefersTo): RefersTo is a Range or a "=Sheet1!$A$1:$C$4" string; an existing name is redefined.</summary>
    Public Function Add(Optional Name As Object = Nothing, Optional RefersTo As Object = Nothing) As ExlName
        Dim Text As String = CStr(Name)
        If Not Regex.IsMatch(Text, "^[A-Za-z_\\][A-Za-z0-9_.\\]*$") OrElse Regex.IsMatch(Text, "^[A-Za-z]{1,3}[0-9]+$") OrElse Regex.IsMatch(Text, "^[RrCc]$") Then
            Throw ExlError("The syntax of this name isn't correct.")
        End If
        If _Book.Wb.NamedRanges.Contains(Text) Then _Book.Wb.NamedRanges.Delete(Text)
        Dim Nr As IXLNamedRange
        If TypeOf RefersTo Is ExlRange Then
            Nr = _Book.Wb.NamedRanges.Add(Text, DirectCast(RefersTo, ExlRange).XRange)
        Else
            Dim Sheet As String = "", R1, C1, R2, C2 As Integer
            If Not TryParse(CStr(RefersTo), Sheet, R1, C1, R2, C2) Then Throw ExlError("The formula contains an error.")
            If Sheet = "" Then Sheet = _Book.ActSheet.Ws.Name
            Dim Sh As ExlWorksheet = DirectCast(New ExlSheets(_Book).Item(Sheet), ExlWorksheet)
            Nr = _Book.Wb.NamedRanges.Add(Text, New ExlRange(Sh, R1, C1, R2, C2).XRange)
        End If
        _Book.Touch()
        Return New ExlName(_Book, Nr, Nothing)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New ExlEnumerator(All().Cast(Of Object).ToArray)
    End Function
End Class

''' <summary>Excel.Name.</summary>
Public Class ExlName
    Inherits ExlObject

    Private ReadOnly _Book As ExlWorkbook
    Friend ReadOnly Nr As IXLNamedRange
    Private ReadOnly _Scope As ExlWorksheet

    Friend Sub New(Book As ExlWorkbook, Named As IXLNamedRange, Scope As ExlWorksheet)
        _Book = Book
        Nr = Named
        _Scope = Scope
    End Sub

    ''' <summary>The name; a sheet-level name reads "Sheet1!Name" as in Excel.</summary>
    Public Property Name As String
        Get
            If _Scope Is Nothing Then Return Nr.Name
            Return QuoteSheet(_Scope.Ws.Name) & "!" & Nr.Name
        End Get
        Set(value As String)
            Nr.Name = value
            _Book.Touch()
        End Set
    End Property

    ''' <summary>"=Sheet1!$A$1:$C$4" (quoted sheet names double their apostrophes).</summary>
    Public ReadOnly Property RefersTo As String
        Get
            Dim Parts As New List(Of String)
            Try
                For Each Rg As IXLRange In Nr.Ranges
                    Dim A As IXLRangeAddress = Rg.RangeAddress
                    Parts.Add(QuoteSheet(Rg.Worksheet.Name) & "!" & AreaText(A.FirstAddress.RowNumber, A.FirstAddress.ColumnNumber, A.LastAddress.RowNumber, A.LastAddress.ColumnNumber))
                Next
            Catch
            End Try
            If Parts.Count = 0 Then Return "=" & Nr.RefersTo
            Return "=" & String.Join(",", Parts)
        End Get
    End Property

    Public ReadOnly Property Value As String
        Get
            Return RefersTo
        End Get
    End Property

    Public ReadOnly Property RefersToRange As ExlRange
        Get
            Dim Rg As IXLRange = Nr.Ranges.FirstOrDefault
            If Rg Is Nothing Then Throw ExlError("Application-defined or object-defined error")
            Dim Sh As ExlWorksheet = _Book.SheetOf(Rg.Worksheet)
            Dim A As IXLRangeAddress = Rg.RangeAddress
            Return New ExlRange(Sh, A.FirstAddress.RowNumber, A.FirstAddress.ColumnNumber, A.LastAddress.RowNumber, A.LastAddress.ColumnNumber)
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return Nr.Visible
        End Get
        Set(value As Boolean)
            Nr.Visible = value
        End Set
    End Property

    Public Sub Delete()
        If _Scope Is Nothing Then _Book.Wb.NamedRanges.Delete(Nr.Name) Else _Scope.Ws.NamedRanges.Delete(Nr.Name)
        _Book.Touch()
    End Sub

    ''' <summary>Whether this name covers exactly the given area of the sheet.</summary>
    Friend Function Covers(Sh As ExlWorksheet, R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer) As Boolean
        Try
            If Nr.Ranges.Count <> 1 Then Return False
            Dim Rg As IXLRange = Nr.Ranges.First
            If Rg.Worksheet.Name <> Sh.Ws.Name Then Return False
            Dim A As IXLRangeAddress = Rg.RangeAddress
            Return A.FirstAddress.RowNumber = R1 AndAlso A.FirstAddress.ColumnNumber = C1 AndAlso A.LastAddress.RowNumber = R2 AndAlso A.LastAddress.ColumnNumber = C2
        Catch
            Return False
        End Try
    End Function
End Class
