' Stand-in for the Windows registry semantics the CAD host's plug-ins rely on; not the real product.
' Mono keeps the registry in files under ~/.mono/registry, holds changes in memory for a while and
' tells value names apart by case. The host makes value names case-insensitive, as on Windows
' (a value written as "DESCRIPTION" is read as "Description"), and writes pending changes to disk
' after each command and before another process is started, so that process sees them.

Imports System.Collections
Imports System.Reflection

Namespace CadHostStandIn

    Friend Module HostRegistry

        Private ReadOnly HandlerType As Type = GetType(Microsoft.Win32.RegistryKey).Assembly.GetType("Microsoft.Win32.KeyHandler")
        Private Const Flags As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

        ' Handlers Mono creates from now on get a value table that ignores case.
        Friend Sub IgnoreValueNameCase()
            If HandlerType Is Nothing Then Return
            Dim field As FieldInfo = HandlerType.GetField("dir_to_handler", Flags)
            SyncLock HandlerType
                Dim table As New HandlerTable
                For Each entry As DictionaryEntry In CType(field.GetValue(Nothing), Hashtable)
                    table(entry.Key) = entry.Value
                Next
                field.SetValue(Nothing, table)
            End SyncLock
        End Sub

        ' Writes every changed key to disk.
        Friend Sub Flush()
            If HandlerType Is Nothing Then Return
            SyncLock HandlerType
                Dim table As Hashtable = CType(HandlerType.GetField("dir_to_handler", Flags).GetValue(Nothing), Hashtable)
                For Each handler As Object In New ArrayList(table.Values)
                    HandlerType.GetMethod("Flush", Flags).Invoke(handler, Nothing)
                Next
            End SyncLock
        End Sub

        Private Class HandlerTable
            Inherits Hashtable

            Public Overrides Property Item(key As Object) As Object
                Get
                    Return MyBase.Item(key)
                End Get
                Set(value As Object)
                    IgnoreCase(value)
                    MyBase.Item(key) = value
                End Set
            End Property

            Public Overrides Sub Add(key As Object, value As Object)
                IgnoreCase(value)
                MyBase.Add(key, value)
            End Sub

            Private Shared Sub IgnoreCase(handler As Object)
                If handler Is Nothing Then Return
                Dim field As FieldInfo = HandlerType.GetField("values", Flags)
                Dim values As Hashtable = CType(field.GetValue(handler), Hashtable)
                If values IsNot Nothing Then field.SetValue(handler, New Hashtable(values, StringComparer.OrdinalIgnoreCase))
            End Sub
        End Class

    End Module

End Namespace
