' Stand-in for namespaces of the CAD host's .NET API (BricsCAD / Teigha) that the plug-in imports but
' never takes a type from; not the real product. Each holds one Friend placeholder so that it exists.

Namespace Teigha
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.Windows
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.LayerServices
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.Plottering
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.GraphicsSystem
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.BoundaryRepresentation
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Teigha.EditorInput
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad.Windows
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad.LayerManager
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad.PlottingServices
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad.Colors
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace Bricscad.Runtime
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace TD_Mgd
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace BricscadApp
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace SupportExtensionsCAD
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace

Namespace GlobalDB
    Friend NotInheritable Class NamespaceMarker
    End Class
End Namespace
