' Stand-in for Microsoft Excel (the EXCEL process: start-up and the IPC server); not the real product.
Imports System.Collections
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Imports System.Runtime.Serialization.Formatters
Imports System.Windows.Forms

''' <summary>
''' Started as "EXCEL Excel.exe [workbook.xlsx] [Sheet!A1:C4]" (visible, book open, range selected)
''' or "EXCEL Excel.exe /automation" (hidden until Visible = True). Serves the Application object at
''' ipc://xl2cad-excel-&lt;pid&gt;/Application.
''' </summary>
Public Module ExcelMain
    Public Const PortPrefix As String = "xl2cad-excel-"
    Public Const ObjectUri As String = "Application"

    Public App As ExlApplication

    <STAThread>
    Public Sub Main(Args() As String)
        Application.EnableVisualStyles()
        App = New ExlApplication
        Dim Automation As Boolean = False
        Dim BookFile As String = Nothing, RangeText As String = Nothing
        For Each Arg As String In Args
            If Arg.StartsWith("/") AndAlso Not IO.File.Exists(Arg) Then
                If Arg.ToLowerInvariant.StartsWith("/automation") OrElse Arg.ToLowerInvariant.StartsWith("/embedding") Then Automation = True
            ElseIf BookFile Is Nothing Then
                BookFile = Arg
            Else
                RangeText = Arg
            End If
        Next

        Dim Frm As New ExcelForm(App)
        App.Window = Frm
        Dim Hnd As IntPtr = Frm.Handle

        If BookFile IsNot Nothing Then
            Try
                App.OpenBook(BookFile, False)
            Catch Ex As Exception
                Console.Error.WriteLine("EXCEL: " & Ex.Message)
                App.AddBook()
            End Try
            If RangeText IsNot Nothing Then SelectText(RangeText)
        ElseIf Not Automation Then
            App.AddBook()
        End If

        ' The object model over .NET Remoting (IPC), named after this process.
        Dim Props As New Hashtable
        Props("portName") = PortPrefix & Process.GetCurrentProcess.Id
        Props("name") = "ipc"
        Dim ServerSinks As New BinaryServerFormatterSinkProvider With {.TypeFilterLevel = TypeFilterLevel.Full}
        ChannelServices.RegisterChannel(New IpcChannel(Props, New BinaryClientFormatterSinkProvider, ServerSinks), False)
        RemotingServices.Marshal(App, ObjectUri, GetType(ExlApplication))

        If Not Automation Then App.Visible = True
        Application.Run()
    End Sub

    ''' <summary>Selects "Sheet!A1:C4", "A1:C4" (active sheet) or a defined name.</summary>
    Private Sub SelectText(Text As String)
        Try
            Dim Sheet As String = "", R1, C1, R2, C2 As Integer
            If TryParse(Text, Sheet, R1, C1, R2, C2) Then
                Dim Ws As ExlWorksheet = If(Sheet = "", App.ActiveSheet, DirectCast(App.ActiveWorkbook.Sheets(Sheet), ExlWorksheet))
                Ws.Activate()
                Ws.Range(AreaText(R1, C1, R2, C2, False)).Select()
            Else
                DirectCast(App.Names(Text), ExlName).RefersToRange.Select()
            End If
        Catch Ex As Exception
            Console.Error.WriteLine("EXCEL: cannot select " & Text & ": " & Ex.Message)
        End Try
    End Sub
End Module
