' Stand-in for Microsoft Excel's main window (shows the active sheet); not the real product.
Imports System.Drawing
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>The Excel window: the active sheet in a grid, titled "Book1 - Excel".</summary>
Public Class ExcelForm
    Inherits Form

    Private ReadOnly _App As ExlApplication
    Private ReadOnly _Grid As New DataGridView
    Private ReadOnly _Status As New Label
    Private ReadOnly _Timer As New Timer
    Private _Filling As Boolean = False
    Private _ShownSheet As ExlWorksheet

    Public Sub New(App As ExlApplication)
        _App = App
        Text = "Excel"
        Size = New Size(900, 600)
        StartPosition = FormStartPosition.WindowsDefaultLocation
        _Grid.Dock = DockStyle.Fill
        _Grid.AllowUserToAddRows = False
        _Grid.AllowUserToDeleteRows = False
        _Grid.RowHeadersWidth = 60
        _Grid.SelectionMode = DataGridViewSelectionMode.CellSelect
        _Status.Dock = DockStyle.Bottom
        _Status.Height = 22
        Controls.Add(_Grid)
        Controls.Add(_Status)
        AddHandler _Grid.CellEndEdit, AddressOf GridEdited
        AddHandler _Grid.MouseUp, AddressOf GridSelected
        AddHandler _Grid.KeyUp, AddressOf GridSelected
        _Timer.Interval = 250
        AddHandler _Timer.Tick, Sub() If _App.Dirty AndAlso Visible Then RefreshView()
        _Timer.Start()
    End Sub

    ''' <summary>Shows or hides the window (from any thread).</summary>
    Friend Sub ApplyVisible(Show As Boolean)
        If InvokeRequired Then Invoke(New Action(Of Boolean)(AddressOf ApplyVisible), Show) : Exit Sub
        If Show Then
            RefreshView()
            Me.Show()
            Activate()
        Else
            Hide()
        End If
    End Sub

    ''' <summary>Sets the title at once (AppActivate(Caption) follows right after).</summary>
    Friend Sub SyncTitle(Title As String)
        If InvokeRequired Then Invoke(New Action(Of String)(AddressOf SyncTitle), Title) : Exit Sub
        If Text <> Title Then Text = Title
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        Environment.Exit(0)
    End Sub

    ''' <summary>Redraws the active sheet, its selection and the title.</summary>
    Friend Sub RefreshView()
        _App.Dirty = False
        Text = _App.TitleText
        Dim Sh As ExlWorksheet = _App.ActiveSheet
        _Filling = True
        Try
            _Grid.SuspendLayout()
            _Grid.Rows.Clear()
            If Sh Is Nothing Then
                _Grid.ColumnCount = 0
                _Status.Text = ""
                _ShownSheet = Nothing
                Exit Sub
            End If
            _ShownSheet = Sh
            Dim Ws As IXLWorksheet = Sh.Ws
            Dim Last As IXLCell = Ws.LastCellUsed
            Dim NumRows As Integer = Math.Max(50, Math.Min(Math.Max(If(Last Is Nothing, 0, Last.Address.RowNumber), Math.Min(Sh.SelR2, 2000)) + 10, 5000))
            Dim NumCols As Integer = Math.Max(26, Math.Min(Math.Max(If(Last Is Nothing, 0, Last.Address.ColumnNumber), Math.Min(Sh.SelC2, 100)) + 2, 200))
            _Grid.ColumnCount = NumCols
            For C As Integer = 1 To NumCols
                Dim Col As DataGridViewColumn = _Grid.Columns(C - 1)
                Col.HeaderText = ColumnLetter(C)
                Col.SortMode = DataGridViewColumnSortMode.NotSortable
                Dim Wc As IXLColumn = Ws.Column(C)
                Col.Width = If(Wc.IsHidden, 2, Math.Max(2, CInt(Math.Round(Wc.Width * 7) + 5)))
            Next
            _Grid.RowCount = NumRows
            For R As Integer = 1 To NumRows
                _Grid.Rows(R - 1).HeaderCell.Value = R.ToString
            Next
            If Last IsNot Nothing Then
                For Each Cell As IXLCell In Ws.CellsUsed
                    Dim R As Integer = Cell.Address.RowNumber, C As Integer = Cell.Address.ColumnNumber
                    If R > NumRows OrElse C > NumCols Then Continue For
                    Dim Shown As String
                    Try
                        Shown = ExlRange.DisplayText(Cell)
                    Catch
                        Shown = Convert.ToString(Cell.Value)
                    End Try
                    _Grid.Rows(R - 1).Cells(C - 1).Value = Shown
                    If Cell.Style.Font.Bold Then _Grid.Rows(R - 1).Cells(C - 1).Style.Font = New Font(_Grid.Font, FontStyle.Bold)
                Next
            End If
            ' The selection, with the active cell current.
            _Grid.ClearSelection()
            If Sh.ActRow <= NumRows AndAlso Sh.ActCol <= NumCols Then _Grid.CurrentCell = _Grid.Rows(Sh.ActRow - 1).Cells(Sh.ActCol - 1)
            For R As Integer = Sh.SelR1 To Math.Min(Sh.SelR2, NumRows)
                For C As Integer = Sh.SelC1 To Math.Min(Sh.SelC2, NumCols)
                    _Grid.Rows(R - 1).Cells(C - 1).Selected = True
                Next
            Next
            _Status.Text = "  " & Sh.Ws.Name & "    " & AreaText(Sh.SelR1, Sh.SelC1, Sh.SelR2, Sh.SelC2, False)
        Catch Ex As Exception
            ' A call from a client may change the sheet meanwhile: draw again later.
            _App.Dirty = True
        Finally
            _Grid.ResumeLayout()
            _Filling = False
        End Try
    End Sub

    ''' <summary>A value typed in the grid goes into the cell.</summary>
    Private Sub GridEdited(sender As Object, e As DataGridViewCellEventArgs)
        If _Filling OrElse _ShownSheet Is Nothing Then Exit Sub
        Dim Txt As Object = _Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        Dim Rng As New ExlRange(_ShownSheet, e.RowIndex + 1, e.ColumnIndex + 1, e.RowIndex + 1, e.ColumnIndex + 1)
        Rng.Value = If(Txt Is Nothing, Nothing, CStr(Txt))
    End Sub

    ''' <summary>A selection made in the grid (mouse or keys) becomes the sheet's Selection and ActiveCell.</summary>
    Private Sub GridSelected(sender As Object, e As EventArgs)
        If _Filling OrElse _ShownSheet Is Nothing OrElse _Grid.SelectedCells.Count = 0 Then Exit Sub
        Dim R1 As Integer = Integer.MaxValue, C1 As Integer = Integer.MaxValue, R2 As Integer = 0, C2 As Integer = 0
        For Each Cell As DataGridViewCell In _Grid.SelectedCells
            R1 = Math.Min(R1, Cell.RowIndex + 1) : R2 = Math.Max(R2, Cell.RowIndex + 1)
            C1 = Math.Min(C1, Cell.ColumnIndex + 1) : C2 = Math.Max(C2, Cell.ColumnIndex + 1)
        Next
        _ShownSheet.SelR1 = R1 : _ShownSheet.SelC1 = C1 : _ShownSheet.SelR2 = R2 : _ShownSheet.SelC2 = C2
        If _Grid.CurrentCell IsNot Nothing Then
            _ShownSheet.ActRow = _Grid.CurrentCell.RowIndex + 1 : _ShownSheet.ActCol = _Grid.CurrentCell.ColumnIndex + 1
        Else
            _ShownSheet.ActRow = R1 : _ShownSheet.ActCol = C1
        End If
        _Status.Text = "  " & _ShownSheet.Ws.Name & "    " & AreaText(R1, C1, R2, C2, False)
    End Sub
End Class
