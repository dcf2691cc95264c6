' Stand-in for Microsoft Excel's Application object (served over .NET Remoting); not the real product.
Imports System.IO
Imports System.Reflection

''' <summary>Base of every object the stand-in serves: remote objects never expire.</summary>
Public MustInherit Class ExlObject
    Inherits MarshalByRefObject
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>Excel.Application.</summary>
Public Class ExlApplication
    Inherits ExlObject

    Friend ReadOnly Books As New List(Of ExlWorkbook)
    Friend ActiveBook As ExlWorkbook
    Friend BookCounter As Integer = 0
    Friend Dirty As Boolean = True
    Private _Visible As Boolean = False

    ''' <summary>The window showing the active sheet (set by ExcelMain).</summary>
    Friend Window As ExcelForm

    Friend Sub Changed()
        Dirty = True
    End Sub

    Public ReadOnly Property Application As ExlApplication
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return "Microsoft Excel"
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return "16.0"
        End Get
    End Property

    ''' <summary>The window title: "Book1 - Excel", or "Excel" with no workbook.</summary>
    Public Property Caption As String
        Get
            Dim Title As String = TitleText()
            If Window IsNot Nothing Then Window.SyncTitle(Title)
            Return Title
        End Get
        Set(value As String)
        End Set
    End Property

    Friend Function TitleText() As String
        If ActiveBook Is Nothing Then Return "Excel"
        Return ActiveBook.Name & " - Excel"
    End Function

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            If Window IsNot Nothing Then Window.ApplyVisible(value)
        End Set
    End Property

    Public Property DisplayAlerts As Boolean = True
    Public Property ScreenUpdating As Boolean = True
    Public Property Interactive As Boolean = True
    Public Property UserControl As Boolean = False
    Public Property Calculation As Integer = -4105

    Public ReadOnly Property ErrorCheckingOptions As ExlErrorCheckingOptions = New ExlErrorCheckingOptions

    Public ReadOnly Property Workbooks(Optional Index As Object = Nothing) As Object
        Get
            Dim Coll As New ExlWorkbooks(Me)
            If IsMissing(Index) Then Return Coll
            Return Coll.Item(Index)
        End Get
    End Property

    Public ReadOnly Property ActiveWorkbook As ExlWorkbook
        Get
            Return ActiveBook
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As ExlWorksheet
        Get
            If ActiveBook Is Nothing Then Return Nothing
            Return ActiveBook.ActiveSheet
        End Get
    End Property

    Public ReadOnly Property ActiveCell As ExlRange
        Get
            Dim Ws As ExlWorksheet = ActiveSheet
            If Ws Is Nothing Then Return Nothing
            Return New ExlRange(Ws, Ws.ActRow, Ws.ActCol, Ws.ActRow, Ws.ActCol)
        End Get
    End Property

    Public ReadOnly Property Selection As ExlRange
        Get
            Dim Ws As ExlWorksheet = ActiveSheet
            If Ws Is Nothing Then Return Nothing
            Return New ExlRange(Ws, Ws.SelR1, Ws.SelC1, Ws.SelR2, Ws.SelC2)
        End Get
    End Property

    Public ReadOnly Property Cells(Optional Row As Object = Nothing, Optional Column As Object = Nothing) As Object
        Get
            Return RequireSheet().Cells(Row, Column)
        End Get
    End Property

    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As ExlRange
        Get
            Return RequireSheet().Range(Cell1, Cell2)
        End Get
    End Property

    Public ReadOnly Property Columns(Optional Index As Object = Nothing) As Object
        Get
            Return RequireSheet().Columns(Index)
        End Get
    End Property

    Public ReadOnly Property Rows(Optional Index As Object = Nothing) As Object
        Get
            Return RequireSheet().Rows(Index)
        End Get
    End Property

    Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
        Get
            Return RequireBook().Sheets(Index)
        End Get
    End Property

    Public ReadOnly Property Worksheets(Optional Index As Object = Nothing) As Object
        Get
            Return RequireBook().Sheets(Index)
        End Get
    End Property

    Public ReadOnly Property Names(Optional Index As Object = Nothing) As Object
        Get
            Return RequireBook().Names(Index)
        End Get
    End Property

    Private Function RequireBook() As ExlWorkbook
        If ActiveBook Is Nothing Then Throw ExlError("No workbook is open.")
        Return ActiveBook
    End Function

    Private Function RequireSheet() As ExlWorksheet
        Return RequireBook().ActiveSheet
    End Function

    ''' <summary>Runs "book.xla!Macro": a public Shared method of the loaded add-in, given this Application first.</summary>
    Public Function Run(Macro As Object, ParamArray Args() As Object) As Object
        Dim Text As String = CStr(Macro).Trim("'"c)
        Dim BookName As String = ""
        Dim MethodName As String = Text
        Dim Bang As Integer = Text.LastIndexOf("!"c)
        If Bang >= 0 Then
            BookName = Text.Substring(0, Bang).Trim("'"c)
            MethodName = Text.Substring(Bang + 1)
        End If
        RegistrySync.Reload()
        For Each Book As ExlWorkbook In Books.ToArray
            If Book.AddinAssembly Is Nothing Then Continue For
            If BookName <> "" AndAlso String.Compare(Book.Name, BookName, True) <> 0 Then Continue For
            For Each Typ As Type In Book.AddinAssembly.GetExportedTypes
                Dim Found As MethodInfo = Nothing
                For Each Mi As MethodInfo In Typ.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
                    If String.Compare(Mi.Name, MethodName, True) = 0 Then Found = Mi : Exit For
                Next
                If Found Is Nothing Then Continue For
                Dim Pars() As ParameterInfo = Found.GetParameters
                Dim Given As New List(Of Object) From {Me}
                If Args IsNot Nothing Then Given.AddRange(Args)
                Dim CallArgs(Pars.Length - 1) As Object
                For Ind As Integer = 0 To Pars.Length - 1
                    If Ind < Given.Count AndAlso Not TypeOf Given(Ind) Is Missing Then
                        Dim Pt As Type = Pars(Ind).ParameterType
                        If Given(Ind) Is Nothing OrElse Pt Is GetType(Object) OrElse Pt.IsInstanceOfType(Given(Ind)) Then
                            CallArgs(Ind) = Given(Ind)
                        Else
                            CallArgs(Ind) = Convert.ChangeType(Given(Ind), Pt)
                        End If
                    ElseIf Pars(Ind).IsOptional Then
                        CallArgs(Ind) = Pars(Ind).DefaultValue
                    End If
                Next
                Try
                    Return Found.Invoke(Nothing, CallArgs)
                Catch Ex As TargetInvocationException
                    Throw New Exception(Ex.InnerException.ToString)
                End Try
            Next
        Next
        Throw ExlError("Cannot run the macro '" & Text & "'. The macro may not be available in this workbook or all macros may be disabled.")
    End Function

    ''' <summary>Ends the Excel process (after this call has returned to the caller).</summary>
    Public Sub Quit()
        Threading.ThreadPool.QueueUserWorkItem(Sub(S)
                                                   Threading.Thread.Sleep(200)
                                                   Environment.Exit(0)
                                               End Sub)
    End Sub

    ''' <summary>Opens a workbook (or loads an add-in), making a workbook active.</summary>
    Friend Function OpenBook(FileName As String, IsReadOnly As Boolean) As ExlWorkbook
        Dim Full As String = Path.GetFullPath(FileName)
        For Each Book As ExlWorkbook In Books
            If String.Compare(Book.FullName, Full, True) = 0 Then
                If Book.AddinAssembly Is Nothing Then Book.Activate()
                Return Book
            End If
        Next
        If Not File.Exists(Full) Then Throw ExlError("Sorry, we couldn't find " & FileName & ". Is it possible it was moved, renamed or deleted?")
        Dim NewBook As New ExlWorkbook(Me)
        NewBook.FullPath = Full
        NewBook.ReadOnly = IsReadOnly
        If Full.EndsWith(".xla", StringComparison.OrdinalIgnoreCase) Then
            ' The add-in is the product's own .NET assembly.
            NewBook.AddinAssembly = Assembly.LoadFrom(Full)
            Books.Add(NewBook)
            Changed()
            Return NewBook
        End If
        Using Fs As New FileStream(Full, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
            Dim Mem As New MemoryStream
            Fs.CopyTo(Mem)
            Mem.Position = 0
            NewBook.Wb = New ClosedXML.Excel.XLWorkbook(Mem)
        End Using
        NewBook.LoadSheets()
        Books.Add(NewBook)
        NewBook.Activate()
        Return NewBook
    End Function

    ''' <summary>A new workbook "BookN" with one sheet, made active.</summary>
    Friend Function AddBook() As ExlWorkbook
        BookCounter += 1
        Dim NewBook As New ExlWorkbook(Me)
        NewBook.FullPath = "Book" & BookCounter
        NewBook.Wb = New ClosedXML.Excel.XLWorkbook
        NewBook.Wb.Worksheets.Add("Sheet1")
        NewBook.LoadSheets()
        Books.Add(NewBook)
        NewBook.Activate()
        Return NewBook
    End Function

    Friend Sub RemoveBook(Book As ExlWorkbook)
        Books.Remove(Book)
        If ActiveBook Is Book Then
            ActiveBook = Nothing
            For Ind As Integer = Books.Count - 1 To 0 Step -1
                If Books(Ind).AddinAssembly Is Nothing Then ActiveBook = Books(Ind) : Exit For
            Next
        End If
        Changed()
    End Sub
End Class

''' <summary>Application.ErrorCheckingOptions.</summary>
Public Class ExlErrorCheckingOptions
    Inherits ExlObject
    Public Property BackgroundChecking As Boolean = True
End Class

''' <summary>Application.Workbooks.</summary>
Public Class ExlWorkbooks
    Inherits ExlObject
    Implements IEnumerable

    Private ReadOnly _App As ExlApplication
    Friend Sub New(App As ExlApplication)
        _App = App
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _App.Books.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As ExlWorkbook
        Get
            If TypeOf Index Is String Then
                For Each Book As ExlWorkbook In _App.Books
                    If String.Compare(Book.Name, CStr(Index), True) = 0 OrElse String.Compare(Book.FullName, CStr(Index), True) = 0 Then Return Book
                Next
                Throw ExlError("Subscript out of range")
            End If
            Dim Ind As Integer = CInt(Index)
            If Ind < 1 OrElse Ind > _App.Books.Count Then Throw ExlError("Subscript out of range")
            Return _App.Books(Ind - 1)
        End Get
    End Property

    Public ReadOnly Property Application As ExlApplication
        Get
            Return _App
        End Get
    End Property

    Public Function Add(Optional Template As Object = Nothing) As ExlWorkbook
        If Not IsMissing(Template) AndAlso TypeOf Template Is String Then Return _App.OpenBook(CStr(Template), False)
        Return _App.AddBook()
    End Function

    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                         Optional Format As Object = Nothing, Optional Password As Object = Nothing) As ExlWorkbook
        Dim Ro As Boolean = Not IsMissing([ReadOnly]) AndAlso CBool([ReadOnly])
        Return _App.OpenBook(Filename, Ro)
    End Function

    ''' <summary>Closes every workbook without saving.</summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing)
        For Each Book As ExlWorkbook In _App.Books.ToArray
            _App.RemoveBook(Book)
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New ExlEnumerator(_App.Books.Cast(Of Object).ToArray)
    End Function
End Class

''' <summary>Enumerator handed across the process boundary by reference.</summary>
Public Class ExlEnumerator
    Inherits ExlObject
    Implements IEnumerator
    Private ReadOnly _Items() As Object
    Private _Pos As Integer = -1
    Friend Sub New(Items() As Object)
        _Items = Items
    End Sub
    Public ReadOnly Property Current As Object Implements IEnumerator.Current
        Get
            Return _Items(_Pos)
        End Get
    End Property
    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        _Pos += 1
        Return _Pos < _Items.Length
    End Function
    Public Sub Reset() Implements IEnumerator.Reset
        _Pos = -1
    End Sub
End Class
