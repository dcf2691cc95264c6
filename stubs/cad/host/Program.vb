' Stand-in for the CAD host program (BricsCAD's executable); not the real product.
' Usage: mono CadHost.exe [drawing] [plugin.dll ...]; the input language is described in stubs/cad/api/Host.vb.

Module Program

    ' The real host is a native program, so a plug-in sees no managed entry assembly (VB's
    ' My.Application.Info then describes the plug-in itself). The host runs in an application domain
    ' of its own for the same effect.
    <STAThread>
    Function Main(args As String()) As Integer
        Dim domain As AppDomain = AppDomain.CreateDomain("CadHost", Nothing, AppDomain.CurrentDomain.SetupInformation)
        domain.SetData("args", args)
        domain.DoCallBack(AddressOf RunHost)
        Dim code As Integer = CInt(domain.GetData("code"))
        ' Unloading the domain writes the registry changes made in it (Mono keeps them in memory).
        Try
            AppDomain.Unload(domain)
        Catch ex As CannotUnloadAppDomainException
        End Try
        Console.Out.Flush()
        ' End at once: the stdin reader thread may still be blocked.
        Environment.Exit(code)
        Return code
    End Function

    Private Sub RunHost()
        Dim code As Integer = CadHostStandIn.Host.Run(CType(AppDomain.CurrentDomain.GetData("args"), String()))
        Console.Out.Flush()
        AppDomain.CurrentDomain.SetData("code", code)
    End Sub

End Module
