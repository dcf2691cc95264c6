' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices.HostApplicationServices, FindFileHint);
' not the real product.

Namespace Teigha.DatabaseServices

    Public Enum FindFileHint
        [Default] = 0
        FontFile = 1
        CompiledShapeFile = 2
        TrueTypeFontFile = 3
        EmbeddedImageFile = 4
        XRefDrawing = 5
        PatternFile = 6
        ARXApplication = 7
        FontMapFile = 8
        UnderlayFile = 9
    End Enum

    ''' <summary>Services the host offers to the database layer: registry keys, working database, file search.</summary>
    Public MustInherit Class HostApplicationServices

        Private Shared CurrentServices As HostApplicationServices = New CadHostStandIn.HostServicesImpl
        Private Shared WorkingDb As Database

        Public Shared Property Current As HostApplicationServices
            Get
                Return CurrentServices
            End Get
            Set(value As HostApplicationServices)
                If value IsNot Nothing Then CurrentServices = value
            End Set
        End Property

        ''' <summary>The database commands work on: the active document's unless set otherwise.</summary>
        Public Shared Property WorkingDatabase As Database
            Get
                If WorkingDb IsNot Nothing Then Return WorkingDb
                Dim doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then Return Nothing
                Return doc.Database
            End Get
            Set(value As Database)
                WorkingDb = value
            End Set
        End Property

        Public Overridable ReadOnly Property UserRegistryProductRootKey As String
            Get
                Return "Software\Bricsys\Bricscad\V21x64\en_US"
            End Get
        End Property

        Public Overridable ReadOnly Property MachineRegistryProductRootKey As String
            Get
                Return "Software\Bricsys\Bricscad\V21x64\en_US"
            End Get
        End Property

        ''' <summary>Finds a file: as given, then in the drawing's folder, the SRCHPATH folders and the current folder.</summary>
        Public Overridable Function FindFile(fileName As String, database As Database, hint As FindFileHint) As String
            If System.IO.File.Exists(fileName) Then Return System.IO.Path.GetFullPath(fileName)
            Dim name As String = fileName.Replace("\"c, "/"c)
            name = System.IO.Path.GetFileName(name)
            Dim folders As New System.Collections.Generic.List(Of String)
            If database IsNot Nothing AndAlso Not String.IsNullOrEmpty(database.Filename) Then
                folders.Add(System.IO.Path.GetDirectoryName(database.Filename))
            End If
            Dim srch As Object = Bricscad.ApplicationServices.Application.GetSystemVariable("SRCHPATH")
            If srch IsNot Nothing Then folders.AddRange(CStr(srch).Split(";"c))
            folders.Add(Environment.CurrentDirectory)
            For Each folder As String In folders
                If String.IsNullOrEmpty(folder) Then Continue For
                Dim candidate As String = System.IO.Path.Combine(folder.TrimEnd("\"c), name)
                If System.IO.File.Exists(candidate) Then Return candidate
            Next
            Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.FileNotFound, "File not found: " & fileName)
        End Function

    End Class

End Namespace

Namespace CadHostStandIn

    Friend NotInheritable Class HostServicesImpl
        Inherits Teigha.DatabaseServices.HostApplicationServices
    End Class

End Namespace
