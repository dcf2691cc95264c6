' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices dictionaries and xrecords);
' not the real product.

Namespace Teigha.DatabaseServices

    ' One entry of a dictionary.
    Public Structure DBDictionaryEntry
        Private ReadOnly mKey As String
        Private ReadOnly mValue As ObjectId

        Public Sub New(key As String, value As ObjectId)
            mKey = key
            mValue = value
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return mKey
            End Get
        End Property

        Public ReadOnly Property Value As ObjectId
            Get
                Return mValue
            End Get
        End Property

        Public Shared Widening Operator CType(entry As DBDictionaryEntry) As DictionaryEntry
            Return New DictionaryEntry(entry.mKey, entry.mValue)
        End Operator
    End Structure

    Public Class DbDictionaryEnumerator
        Implements IDictionaryEnumerator, IEnumerator(Of DBDictionaryEntry)

        Private ReadOnly mEntries As List(Of DBDictionaryEntry)
        Private mIndex As Integer = -1

        Friend Sub New(entries As List(Of DBDictionaryEntry))
            mEntries = entries
        End Sub

        Public ReadOnly Property Current As DBDictionaryEntry Implements IEnumerator(Of DBDictionaryEntry).Current
            Get
                Return mEntries(mIndex)
            End Get
        End Property

        Private ReadOnly Property CurrentObj As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public ReadOnly Property Entry As DictionaryEntry Implements IDictionaryEnumerator.Entry
            Get
                Return Current
            End Get
        End Property

        Public ReadOnly Property Key As Object Implements IDictionaryEnumerator.Key
            Get
                Return Current.Key
            End Get
        End Property

        Public ReadOnly Property Value As Object Implements IDictionaryEnumerator.Value
            Get
                Return Current.Value
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mEntries.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' A dictionary of objects by key (keys compare without case). For Each yields DBDictionaryEntry.
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable

        Friend mEntries As New List(Of DBDictionaryEntry)

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbDictionary"
            End Get
        End Property

        Private Function IndexOf(key As String) As Integer
            For i = 0 To mEntries.Count - 1
                If String.Equals(mEntries(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Private Function Live() As List(Of DBDictionaryEntry)
            Dim res As New List(Of DBDictionaryEntry)
            For Each e In mEntries
                If Not e.Value.IsErased Then res.Add(e)
            Next
            Return res
        End Function

        Public Function Contains(key As String) As Boolean
            Dim i = IndexOf(key)
            Return i >= 0 AndAlso Not mEntries(i).Value.IsErased
        End Function

        Friend Function KeyOf(id As ObjectId) As String
            For Each e In mEntries
                If e.Value = id AndAlso Not id.IsErased Then Return e.Key
            Next
            Return Nothing
        End Function

        Public Function GetAt(entryName As String) As ObjectId
            If Not Contains(entryName) Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eKeyNotFound: " & entryName)
            Return mEntries(IndexOf(entryName)).Value
        End Function

        ' Adds newValue under searchKey (adding it to the drawing); a previous entry's object is erased.
        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            If newValue Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.InvalidInput)
            If mDb Is Nothing Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "dictionary not in a database")
            mDb.TouchForWrite(Me)
            Dim i = IndexOf(searchKey)
            If i >= 0 Then
                Dim old = mDb.GetObjectById(mEntries(i).Value)
                If old IsNot Nothing AndAlso old IsNot newValue AndAlso Not old.IsErased Then old.Erase()
            End If
            Dim id = mDb.AddObject(newValue, ObjectId)
            SetAtCore(searchKey, id)
            Return id
        End Function

        Friend Sub SetAtCore(key As String, id As ObjectId)
            Dim i = IndexOf(key)
            If i >= 0 Then
                mEntries(i) = New DBDictionaryEntry(key, id)
            Else
                mEntries.Add(New DBDictionaryEntry(key, id))
            End If
        End Sub

        Public Function Remove(key As String) As ObjectId
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.KeyNotFound, "eKeyNotFound: " & key)
            If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
            Dim id = mEntries(i).Value
            mEntries.RemoveAt(i)
            Return id
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property

        Public Function GetEnumerator() As DbDictionaryEnumerator
            Return New DbDictionaryEnumerator(Live())
        End Function

        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Friend Overrides Sub AttachChild(child As DBObject, key As String)
            If key Is Nothing Then Return
            SetAtCore(key, child.ObjectId)
        End Sub

        Friend Overrides Function HasChild(id As ObjectId) As Boolean
            For Each e In mEntries
                If e.Value = id Then Return True
            Next
            ' An extension dictionary's owner is not a dictionary entry; anything else without a key is skipped.
            Return False
        End Function

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For Each e In mEntries
                If Not e.Value.IsErased Then f.PutRaw("Entry", DwgFiler.Format(e.Value) & " " & e.Key)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mEntries = New List(Of DBDictionaryEntry)
            For Each t In f.GetAll("Entry")
                t = t.TrimStart()
                Dim sp = t.IndexOf(" "c)
                If sp < 0 Then Continue For
                Dim id = f.ParseId(t.Substring(0, sp))
                If id.IsNull Then Continue For
                mEntries.Add(New DBDictionaryEntry(t.Substring(sp + 1), id))
            Next
        End Sub
    End Class

    ' A dictionary with a default entry (the plot style names dictionary).
    Public Class DictionaryWithDefaultDictionary
        Inherits DBDictionary

        Private mDefault As ObjectId

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property RxName As String
            Get
                Return "AcDbDictionaryWithDefault"
            End Get
        End Property

        Public Property DefaultId As ObjectId
            Get
                Return mDefault
            End Get
            Set(value As ObjectId)
                mDefault = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            f.Put("DefaultId", mDefault)
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mDefault = f.GetObjectId("DefaultId")
        End Sub
    End Class

    ' A record of typed values.
    Public Class Xrecord
        Inherits DBObject

        Private mData As New List(Of TypedValue)

        Public Sub New()
        End Sub

        Public Property Data As ResultBuffer
            Get
                If mData.Count = 0 Then Return Nothing
                Return New ResultBuffer(mData.ToArray())
            End Get
            Set(value As ResultBuffer)
                If mDb IsNot Nothing Then mDb.TouchForWrite(Me)
                mData = New List(Of TypedValue)
                If value IsNot Nothing Then mData.AddRange(value.AsArray())
            End Set
        End Property

        Protected Friend Overrides Sub WriteFields(f As DwgFiler)
            MyBase.WriteFields(f)
            For Each tv In mData
                f.PutRaw("Data", DwgFiler.FormatTypedValue(tv))
            Next
        End Sub

        Protected Friend Overrides Sub ReadFields(f As DwgFiler)
            MyBase.ReadFields(f)
            mData = New List(Of TypedValue)
            For Each t In f.GetAll("Data")
                mData.Add(f.ParseTypedValue(t))
            Next
        End Sub
    End Class

End Namespace
