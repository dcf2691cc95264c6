' Stand-in for the registry that Excel and the CAD plug-in share on Windows; not the real product.
' Mono keeps each process's registry keys in memory and writes them to ~/.mono/registry later, so a
' value one process sets (the style values the plug-in writes for the add-in) is not seen at once by
' another. The caller writes its pending keys before Application.Run, and Excel reads them afresh.

Imports System.Collections
Imports System.Reflection

Public Module RegistrySync

    Private ReadOnly HandlerType As Type = GetType(Microsoft.Win32.RegistryKey).Assembly.GetType("Microsoft.Win32.KeyHandler")
    Private Const Flags As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>Writes this process's changed keys to disk.</summary>
    Public Sub Flush()
        If HandlerType Is Nothing Then Exit Sub
        SyncLock HandlerType
            Dim Table As Hashtable = CType(HandlerType.GetField("dir_to_handler", Flags).GetValue(Nothing), Hashtable)
            For Each Handler As Object In New ArrayList(Table.Values)
                HandlerType.GetMethod("Flush", Flags).Invoke(Handler, Nothing)
            Next
        End SyncLock
    End Sub

    ''' <summary>Forgets the keys this process has read, so the next read comes from disk.</summary>
    Public Sub Reload()
        If HandlerType Is Nothing Then Exit Sub
        SyncLock HandlerType
            Flush()
            CType(HandlerType.GetField("dir_to_handler", Flags).GetValue(Nothing), Hashtable).Clear()
            CType(HandlerType.GetField("key_to_handler", Flags).GetValue(Nothing), Hashtable).Clear()
        End SyncLock
    End Sub

End Module
