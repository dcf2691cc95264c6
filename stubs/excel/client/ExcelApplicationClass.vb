' Stand-in for Excel's COM class "Excel.Application" (a new hidden EXCEL process per CreateObject); not the real product.
Imports System.Runtime.InteropServices
Imports ExcelStub

''' <summary>
''' CreateObject("Excel.Application") makes one of these: it starts a new hidden EXCEL process and
''' forwards the Application members to it. Objects it hands out are the remote ones.
''' </summary>
<ComVisible(True), ProgId("Excel.Application")>
Public Class ExcelApplicationClass
    Private ReadOnly _R As ExlApplication

    Public Sub New()
        _R = ExcelConnector.Launch()
    End Sub

    ''' <summary>Wraps an Application already reached (GetObject).</summary>
    Public Sub New(Remote As ExlApplication)
        _R = Remote
    End Sub

    Public ReadOnly Property Application As Object
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _R.Name
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return _R.Version
        End Get
    End Property

    Public Property Caption As String
        Get
            Return _R.Caption
        End Get
        Set(value As String)
            _R.Caption = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _R.Visible
        End Get
        Set(value As Boolean)
            _R.Visible = value
        End Set
    End Property

    Public Property DisplayAlerts As Boolean
        Get
            Return _R.DisplayAlerts
        End Get
        Set(value As Boolean)
            _R.DisplayAlerts = value
        End Set
    End Property

    Public Property ScreenUpdating As Boolean
        Get
            Return _R.ScreenUpdating
        End Get
        Set(value As Boolean)
            _R.ScreenUpdating = value
        End Set
    End Property

    Public Property Interactive As Boolean
        Get
            Return _R.Interactive
        End Get
        Set(value As Boolean)
            _R.Interactive = value
        End Set
    End Property

    Public Property UserControl As Boolean
        Get
            Return _R.UserControl
        End Get
        Set(value As Boolean)
            _R.UserControl = value
        End Set
    End Property

    Public Property Calculation As Integer
        Get
            Return _R.Calculation
        End Get
        Set(value As Integer)
            _R.Calculation = value
        End Set
    End Property

    Public ReadOnly Property ErrorCheckingOptions As Object
        Get
            Return _R.ErrorCheckingOptions
        End Get
    End Property

    Public ReadOnly Property Workbooks(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Workbooks(Index)
        End Get
    End Property

    Public ReadOnly Property ActiveWorkbook As Object
        Get
            Return _R.ActiveWorkbook
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Object
        Get
            Return _R.ActiveSheet
        End Get
    End Property

    Public ReadOnly Property ActiveCell As Object
        Get
            Return _R.ActiveCell
        End Get
    End Property

    Public ReadOnly Property Selection As Object
        Get
            Return _R.Selection
        End Get
    End Property

    Public ReadOnly Property Cells(Optional Row As Object = Nothing, Optional Column As Object = Nothing) As Object
        Get
            Return _R.Cells(Row, Column)
        End Get
    End Property

    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Object
        Get
            Return _R.Range(Cell1, Cell2)
        End Get
    End Property

    Public ReadOnly Property Columns(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Columns(Index)
        End Get
    End Property

    Public ReadOnly Property Rows(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Rows(Index)
        End Get
    End Property

    Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Sheets(Index)
        End Get
    End Property

    Public ReadOnly Property Worksheets(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Worksheets(Index)
        End Get
    End Property

    Public ReadOnly Property Names(Optional Index As Object = Nothing) As Object
        Get
            Return _R.Names(Index)
        End Get
    End Property

    Public Function Run(Macro As Object, ParamArray Args() As Object) As Object
        ExcelStub.RegistrySync.Flush()
        Return _R.Run(Macro, Args)
    End Function

    Public Sub Quit()
        _R.Quit()
    End Sub
End Class
