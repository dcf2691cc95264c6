''' <summary>
''' Holds the build switches and the demo-limit notice. IsLock, IsDemo and DemTol are constants, so
''' any test on them is settled at compile time. DemoMessage builds a multi-line information box
''' naming the object limit it is given (25 by default), then calls SupGenSystem.DoEvents.
''' </summary>
Public Module AppBuildStat
    Public Const IsLock As Boolean = False
    Public Const IsDemo As Boolean = False
    Public Const DemTol As Short = 85

    Sub DemoMessage(Optional LimCnt As Integer = 25)
        Dim Str1 As String = ""
        Str1 = Str1 & "Welcome to the XL2CAD Demo" & Chr(13)
        Str1 = Str1 & "" & Chr(13)
        Str1 = Str1 & "This demo is designed to work only in drawings" & Chr(13)
        Str1 = Str1 & "that contain less than " & LimCnt.ToString & " objects.  Please open" & Chr(13)
        Str1 = Str1 & "or create a a drawing containing fewer objects." & Chr(13)
        Str1 = Str1 & "" & Chr(13)
        Str1 = Str1 & "The purchased version does not have this limitation." & Chr(13)
        Str1 = Str1 & "AlreMex Website: http://www.alremex.example" & Chr(13)
        Str1 = Str1 & "" & Chr(13)
        MsgBox(Str1, vbInformation, "XL2CAD Demo")
        SupGenSystem.DoEvents()
    End Sub
End Module
