' Stand-in for the CAD host's .NET API (Bricscad.EditorInput: Editor, prompt options and results,
' SelectionFilter, SelectionSet); not the real product. Prompts read their answers from the host's
' input lines (see the comment at the top of Host.vb).

Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports CadHostStandIn

Namespace Bricscad.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    ' ---------------------------------------------------------------- keywords

    Public Class Keyword
        Private ReadOnly GName As String
        Private ReadOnly LName As String
        Private ReadOnly DName As String

        Friend Sub New(globalName As String, localName As String, displayName As String)
            GName = globalName
            LName = localName
            DName = displayName
        End Sub

        Public ReadOnly Property GlobalName As String
            Get
                Return GName
            End Get
        End Property

        Public ReadOnly Property LocalName As String
            Get
                Return LName
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return DName
            End Get
        End Property
    End Class

    Public Class KeywordCollection
        Implements IEnumerable

        Private ReadOnly Items As New List(Of Keyword)

        ''' <summary>Global name of the keyword an empty answer selects ("" = none).</summary>
        Public Property [Default] As String = ""

        Public Sub Add(globalName As String)
            Add(globalName, globalName, globalName)
        End Sub

        Public Sub Add(globalName As String, localName As String)
            Add(globalName, localName, localName)
        End Sub

        Public Sub Add(globalName As String, localName As String, displayName As String)
            Items.Add(New Keyword(globalName, localName, displayName))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Keyword
            Get
                Return Items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        ''' <summary>The global name matching an answer (case-insensitive, exact or unique prefix), or Nothing.</summary>
        Friend Function Match(answer As String) As String
            Dim a As String = answer.Trim()
            If a.Length = 0 Then Return Nothing
            For Each k As Keyword In Items
                If String.Equals(k.GlobalName, a, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(k.LocalName, a, StringComparison.OrdinalIgnoreCase) Then Return k.GlobalName
            Next
            Dim found As Keyword = Nothing
            For Each k As Keyword In Items
                If k.LocalName.StartsWith(a, StringComparison.OrdinalIgnoreCase) OrElse
                   k.GlobalName.StartsWith(a, StringComparison.OrdinalIgnoreCase) Then
                    If found IsNot Nothing Then Return Nothing
                    found = k
                End If
            Next
            If found Is Nothing Then Return Nothing
            Return found.GlobalName
        End Function

        ''' <summary>" [A/B] &lt;A&gt;" for the prompt line.</summary>
        Friend Function Display() As String
            If Items.Count = 0 Then Return ""
            Dim names As New List(Of String)
            For Each k As Keyword In Items
                names.Add(k.DisplayName)
            Next
            Dim s As String = " [" & String.Join("/", names) & "]"
            If Not String.IsNullOrEmpty([Default]) Then s &= " <" & [Default] & ">"
            Return s
        End Function
    End Class

    ' ---------------------------------------------------------------- options

    Public Class PromptOptions
        Private ReadOnly Kw As New KeywordCollection

        Public Sub New(message As String)
            Me.Message = message
        End Sub

        Public Property Message As String
        Public Property AppendKeywordsToMessage As Boolean = True

        Public ReadOnly Property Keywords As KeywordCollection
            Get
                Return Kw
            End Get
        End Property

        Friend Function PromptText() As String
            If AppendKeywordsToMessage Then Return Message & Kw.Display()
            Return Message
        End Function
    End Class

    Public Class PromptEditorOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptEditorOptions

        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
    End Class

    Public Class PromptPointOptions
        Inherits PromptCornerOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptNumericalOptions
        Inherits PromptEditorOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptNumericalOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property DefaultValue As Double
    End Class

    Public Class PromptEntityOptions
        Inherits PromptEditorOptions

        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            If String.IsNullOrEmpty(RejectMessage) Then
                Throw New InvalidOperationException("SetRejectMessage must be called before AddAllowedClass.")
            End If
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub

        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub

        Friend Function IsAllowed(t As Type) As Boolean
            If Allowed.Count = 0 Then Return True
            For Each p As KeyValuePair(Of Type, Boolean) In Allowed
                If p.Value Then
                    If t Is p.Key Then Return True
                ElseIf p.Key.IsAssignableFrom(t) Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    Public Class PromptNestedEntityOptions
        Inherits PromptEditorOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
    End Class

    Public Class PromptStringOptions
        Inherits PromptEditorOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowSpaces As Boolean
        Public Property DefaultValue As String = ""
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select entities:"
        Public Property SingleOnly As Boolean
        Public Property AllowDuplicates As Boolean
    End Class

    ' ---------------------------------------------------------------- results

    Public Class PromptResult
        Friend StatusValue As PromptStatus
        Friend Text As String = ""

        Friend Sub New(status As PromptStatus, text As String)
            StatusValue = status
            Me.Text = If(text, "")
        End Sub

        Public ReadOnly Property Status As PromptStatus
            Get
                Return StatusValue
            End Get
        End Property

        Public ReadOnly Property StringResult As String
            Get
                Return Text
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "(" & StatusValue.ToString() & "," & Text & ")"
        End Function
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult

        Friend Id As ObjectId

        Friend Sub New(status As PromptStatus, text As String)
            MyBase.New(status, text)
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return Id
            End Get
        End Property
    End Class

    Public Class PromptNestedEntityResult
        Inherits PromptEntityResult

        Friend Sub New(status As PromptStatus, text As String)
            MyBase.New(status, text)
        End Sub

    End Class

    Public Class PromptPointResult
        Inherits PromptResult

        Friend Pt As Point3d

        Friend Sub New(status As PromptStatus, text As String)
            MyBase.New(status, text)
        End Sub

        Public ReadOnly Property Value As Point3d
            Get
                Return Pt
            End Get
        End Property
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult

        Friend Number As Double

        Friend Sub New(status As PromptStatus, text As String)
            MyBase.New(status, text)
        End Sub

        Public ReadOnly Property Value As Double
            Get
                Return Number
            End Get
        End Property
    End Class

    Public Class PromptSelectionResult
        Private ReadOnly St As PromptStatus
        Private ReadOnly Ss As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            St = status
            Ss = value
        End Sub

        Public ReadOnly Property Status As PromptStatus
            Get
                Return St
            End Get
        End Property

        ''' <summary>The selection; Nothing unless Status is OK.</summary>
        Public ReadOnly Property Value As SelectionSet
            Get
                Return Ss
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- selection

    Public Class SelectedObject
        Friend Sub New()
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable

        Private ReadOnly Ids As List(Of ObjectId)

        Friend Sub New(ids As List(Of ObjectId))
            Me.Ids = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return New SelectedObject()
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return Ids.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New List(Of SelectedObject)
            For Each id As ObjectId In Ids
                items.Add(New SelectedObject())
            Next
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>DXF-code filter: 0 (type), 2 (block name), 8 (layer), 1001 (xdata app), 1000 (xdata string); all must match.</summary>
    Public Class SelectionFilter
        Private ReadOnly Values As TypedValue()

        Public Sub New(value As TypedValue())
            Values = If(value, New TypedValue() {})
        End Sub

        Public Function GetFilter() As TypedValue()
            Return CType(Values.Clone(), TypedValue())
        End Function
    End Class

    ' ---------------------------------------------------------------- editor

    ''' <summary>The command line of a document; prompts take their answers from the host's input lines.</summary>
    Public NotInheritable Class Editor

        Private ReadOnly Doc As Bricscad.ApplicationServices.Document

        Friend Sub New(document As Bricscad.ApplicationServices.Document)
            Doc = document
        End Sub

        Private ReadOnly Property Db As Database
            Get
                Return Doc.Database
            End Get
        End Property

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            If message Is Nothing Then Return
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then message = String.Format(message, parameter)
            Host.Out(message)
        End Sub

        Public Sub Regen()
        End Sub

        Public Sub UpdateScreen()
        End Sub

        Public Function GetCurrentView() As ViewTableRecord
            Dim v As New ViewTableRecord
            v.CenterPoint = Doc.ViewCenter
            v.Width = Doc.ViewWidth
            v.Height = Doc.ViewHeight
            Return v
        End Function

        Public Sub SetCurrentView(value As ViewTableRecord)
            Doc.ViewCenter = value.CenterPoint
            Doc.ViewWidth = value.Width
            Doc.ViewHeight = value.Height
        End Sub

        ' ---- points, numbers, strings

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Return ReadPoint(options, options.AllowNone)
        End Function

        Private Function ReadPoint(options As PromptOptions, allowNone As Boolean) As PromptPointResult
            Do
                Dim line As String = Host.ReadAnswer(options.PromptText())
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, "")
                If line.Trim().Length = 0 Then Return New PromptPointResult(PromptStatus.None, "")
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, kw)
                Dim p As Point3d
                If HostDb.TryParsePoint(line, p) Then
                    Dim r As New PromptPointResult(PromptStatus.OK, "")
                    r.Pt = p
                    Return r
                End If
                Host.Out("Invalid point." & vbLf)
            Loop
        End Function

        ''' <summary>A number, a point (distance from the base point) or two points separated by a space.</summary>
        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Do
                Dim line As String = Host.ReadAnswer(options.PromptText())
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, "")
                If line.Trim().Length = 0 Then
                    If options.UseDefaultValue Then
                        Dim d As New PromptDoubleResult(PromptStatus.OK, "")
                        d.Number = options.DefaultValue
                        Return d
                    End If
                    Return New PromptDoubleResult(PromptStatus.None, "")
                End If
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, kw)
                Dim value As Double
                Dim ok As Boolean = Double.TryParse(line.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value)
                If Not ok Then
                    Dim parts As String() = line.Trim().Split(New Char() {" "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim p1, p2 As Point3d
                    If parts.Length = 2 AndAlso HostDb.TryParsePoint(parts(0), p1) AndAlso HostDb.TryParsePoint(parts(1), p2) Then
                        value = p1.DistanceTo(p2) : ok = True
                    ElseIf parts.Length = 1 AndAlso options.UseBasePoint AndAlso HostDb.TryParsePoint(parts(0), p2) Then
                        value = options.BasePoint.DistanceTo(p2) : ok = True
                    End If
                End If
                If ok Then
                    If value < 0 AndAlso Not options.AllowNegative Then
                        Host.Out("Value must be positive." & vbLf)
                    ElseIf value = 0 AndAlso Not options.AllowZero Then
                        Host.Out("Value must not be zero." & vbLf)
                    Else
                        Dim r As New PromptDoubleResult(PromptStatus.OK, "")
                        r.Number = value
                        Return r
                    End If
                Else
                    Host.Out("Requires a distance or two points." & vbLf)
                End If
            Loop
        End Function

        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line As String = Host.ReadAnswer(options.PromptText())
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            If line.Length = 0 Then
                If options.UseDefaultValue Then Return New PromptResult(PromptStatus.OK, options.DefaultValue)
                Return New PromptResult(PromptStatus.None, "")
            End If
            Dim kw As String = options.Keywords.Match(line)
            If kw IsNot Nothing Then Return New PromptResult(PromptStatus.Keyword, kw)
            If Not options.AllowSpaces AndAlso line.Contains(" ") Then line = line.Substring(0, line.IndexOf(" "c))
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim line As String = Host.ReadAnswer(options.PromptText())
                If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
                If line.Trim().Length = 0 Then
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    Return New PromptResult(PromptStatus.None, "")
                End If
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptResult(PromptStatus.OK, kw)
                If options.AllowArbitraryInput Then Return New PromptResult(PromptStatus.OK, line.Trim())
                Host.Out("Invalid option keyword." & vbLf)
            Loop
        End Function

        ' ---- entities

        ''' <summary>Answer: a handle (hex), optionally followed by the picked point "x,y[,z]".</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim line As String = Host.ReadAnswer(options.PromptText())
                If line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, "")
                If line.Trim().Length = 0 Then Return New PromptEntityResult(PromptStatus.None, "")
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, kw)
                Dim ent As Entity = HostDb.EntityFromAnswer(Db, line)
                If ent Is Nothing OrElse Not HostDb.IsInLayout(ent) Then
                    Host.Out("Nothing selected." & vbLf)
                ElseIf Not options.IsAllowed(ent.GetType()) Then
                    Host.Out(If(String.IsNullOrEmpty(options.RejectMessage), "Invalid selection.", options.RejectMessage) & vbLf)
                Else
                    Dim r As New PromptEntityResult(PromptStatus.OK, "")
                    r.Id = ent.ObjectId
                    Return r
                End If
            Loop
        End Function

        ''' <summary>Answer: the handle of any entity, also one inside a block definition or an attribute.</summary>
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Do
                Dim line As String = Host.ReadAnswer(options.PromptText())
                If line Is Nothing Then Return New PromptNestedEntityResult(PromptStatus.Cancel, "")
                If line.Trim().Length = 0 Then Return New PromptNestedEntityResult(PromptStatus.None, "")
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptNestedEntityResult(PromptStatus.Keyword, kw)
                Dim ent As Entity = HostDb.EntityFromAnswer(Db, line)
                If ent Is Nothing Then
                    Host.Out("Nothing selected." & vbLf)
                Else
                    Dim r As New PromptNestedEntityResult(PromptStatus.OK, "")
                    r.Id = ent.ObjectId
                    Return r
                End If
            Loop
        End Function

        ' ---- selection sets

        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions, filter)
        End Function

        ''' <summary>Answer: handles separated by spaces or commas, or ALL; the filter applies to both.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim values As TypedValue() = If(filter Is Nothing, New TypedValue() {}, filter.GetFilter())
            Do
                Dim line As String = Host.ReadAnswer(options.MessageForAdding)
                If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                If line.Trim().Length = 0 Then Return New PromptSelectionResult(PromptStatus.None, Nothing)
                Dim ids As New List(Of ObjectId)
                Dim bad As Boolean = False
                If String.Equals(line.Trim(), "ALL", StringComparison.OrdinalIgnoreCase) Then
                    For Each ent As Entity In HostDb.SpaceEntities(Db)
                        If HostDb.Matches(ent, values) Then ids.Add(ent.ObjectId)
                    Next
                Else
                    For Each token As String In line.Split(New Char() {" "c, ","c, ";"c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
                        Dim ent As Entity = HostDb.EntityFromAnswer(Db, token)
                        If ent Is Nothing OrElse Not HostDb.IsInLayout(ent) Then
                            Host.Out("Not found: " & token & vbLf)
                            bad = True
                        ElseIf HostDb.Matches(ent, values) AndAlso (options.AllowDuplicates OrElse Not ids.Contains(ent.ObjectId)) Then
                            ids.Add(ent.ObjectId)
                        End If
                        If options.SingleOnly AndAlso ids.Count > 0 Then Exit For
                    Next
                End If
                Host.Out(ids.Count & " found" & vbLf)
                If ids.Count > 0 Then Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
                If Not bad Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Loop
        End Function

        ''' <summary>Every entity of every layout that passes the filter; Error with no value when none does.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim values As TypedValue() = If(filter Is Nothing, New TypedValue() {}, filter.GetFilter())
            Dim ids As New List(Of ObjectId)
            For Each ent As Entity In HostDb.LayoutEntities(Db)
                If HostDb.Matches(ent, values) Then ids.Add(ent.ObjectId)
            Next
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

    End Class

End Namespace
