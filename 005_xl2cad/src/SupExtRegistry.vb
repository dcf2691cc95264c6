Imports Microsoft.Win32

' Settings kept like VB GetSetting/SaveSetting:
' HKCU\Software\VB and VBA Program Settings\<app>\<section>, one string value per key.
Public Module SupExtRegistry

    Private Const RegRoot As String = "Software\VB and VBA Program Settings\"

    ' Reads a setting; the default (and its type) is returned when the value is missing or does
    ' not convert to the type of the default.
    Public Function RegGetValue(AppNam As String, SecNam As String, KeyNam As String, DefVal As Object) As Object
        Dim RawVal As Object = Nothing
        Try
            Using RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(RegRoot & AppNam & "\" & SecNam)
                If RegKey IsNot Nothing Then RawVal = RegKey.GetValue(KeyNam)
            End Using
        Catch ex As Exception
            RawVal = Nothing
        End Try
        If RawVal Is Nothing Then Return DefVal
        If DefVal Is Nothing Then Return RawVal.ToString
        Try
            Dim RawStr As String = RawVal.ToString.Trim
            Select Case Type.GetTypeCode(DefVal.GetType)
                Case TypeCode.Boolean
                    Dim BolVal As Boolean
                    If Boolean.TryParse(RawStr, BolVal) Then Return BolVal
                    Dim NumVal As Double
                    If Double.TryParse(RawStr, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, NumVal) Then Return NumVal <> 0
                    Return DefVal
                Case TypeCode.String
                    Return RawVal.ToString
                Case Else
                    Return Convert.ChangeType(RawStr, DefVal.GetType, Globalization.CultureInfo.InvariantCulture)
            End Select
        Catch ex As Exception
            Return DefVal
        End Try
    End Function

    ' Writes a setting as text (True/False for Booleans, like SaveSetting).
    Public Sub RegPutValue(AppNam As String, SecNam As String, KeyNam As String, NewVal As Object)
        Using RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(RegRoot & AppNam & "\" & SecNam)
            Dim StrVal As String
            If NewVal Is Nothing Then
                StrVal = ""
            ElseIf TypeOf NewVal Is IFormattable Then
                StrVal = DirectCast(NewVal, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
            Else
                StrVal = NewVal.ToString
            End If
            RegKey.SetValue(KeyNam, StrVal, RegistryValueKind.String)
        End Using
    End Sub

End Module
