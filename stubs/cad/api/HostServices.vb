' Stand-in for the CAD host's .NET API (Teigha.DatabaseServices.HostApplicationServices); not the real
' product.

Namespace Teigha.DatabaseServices

    ''' <summary>Services the host offers to the database layer: registry keys, working database.</summary>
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

    End Class

End Namespace

Namespace CadHostStandIn

    Friend NotInheritable Class HostServicesImpl
        Inherits Teigha.DatabaseServices.HostApplicationServices
    End Class

End Namespace
