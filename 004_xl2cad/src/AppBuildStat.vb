' Holds build-time switches for locking the application to one drawing and for running in demo
' mode, plus the notice shown when the demo limit applies. Because the switches are Const values,
' changing either one means rebuilding, and callers read them directly since module members need
' no qualifier.
Imports System.Runtime.InteropServices.Marshal
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports adsk = Autodesk.AutoCAD
Imports acgi = Autodesk.AutoCAD.Internal

Imports acawe = Autodesk.AutoCAD.ApplicationServices
Imports acap = Autodesk.AutoCAD.ApplicationServices.Application
Imports acaw = Autodesk.AutoCAD.Windows

Imports acdb = Autodesk.AutoCAD.DatabaseServices
Imports acge = Autodesk.AutoCAD.GraphicsSystem      'Obsolete
Imports acgs = Autodesk.AutoCAD.GraphicsSystem

Public Module AppBuildStat

    '------------------------------------------------------------------------------------------------------------
    '--- Lock application for a specific drawing file
    '------------------------------------------------------------------------------------------------------------
    Public Const IsLock As Boolean = False

    '------------------------------------------------------------------------------------------------------------
    '-  Run application in Demo Mode
    '------------------------------------------------------------------------------------------------------------
    Public Const IsDemo As Boolean = False
    Public Const DemTol As Short = 85

    '------------------------------------------------------------------------------------------------------------
    '- Demo Mode specific to this application
    '------------------------------------------------------------------------------------------------------------
    Public Sub DemoMessage(Optional ByVal LimCnt As Integer = 25)

        ' The limit in the text comes only from LimCnt, so calling with no argument reports 25
        ' objects. This routine only informs the user and does not count objects or block anything
        ' itself.
        MsgBox("" & _
               "Welcome to the XL2CAD Demo" & vbCr & _
               vbCr & _
               "This demo is designed to work only in drawings" & vbCr & _
               "that contain less than " & LimCnt.ToString & " objects.  Please open" & vbCr & _
               "or create a a drawing containing fewer objects." & vbCr & _
               vbCr & _
               "The purchased version does not have this limitation." & vbCr & _
               "Vendor Website: http://www.vendor.example" & vbCr & _
               vbCr & _
               "", MsgBoxStyle.Information, "XL2CAD Demo")
        ' Runs only after the user has dismissed the message box, because MsgBox blocks until it
        ' is closed.
        SupGenSystem.DoEvents()

    End Sub

End Module
