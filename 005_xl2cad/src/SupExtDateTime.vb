Imports System.Globalization

' Helpers on dates.
Public Module SupExtDateTime

    Private LstKey As String = ""

    ' Time-stamp key "yyyyMMddHHmmssfff" of the given time (Nothing = now). Keys made for "now"
    ' are unique within the session: a repeat moves on by one millisecond.
    Public Function DateTimeKey(Optional ChkDat As Date? = Nothing) As String
        Dim UseDat As Date = If(ChkDat.HasValue, ChkDat.Value, Date.Now)
        Dim NewKey As String = UseDat.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture)
        If Not ChkDat.HasValue Then
            While String.CompareOrdinal(NewKey, LstKey) <= 0
                UseDat = UseDat.AddMilliseconds(1)
                NewKey = UseDat.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture)
            End While
            LstKey = NewKey
        End If
        Return NewKey
    End Function

End Module
