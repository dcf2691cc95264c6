' Stand-in for the CAD host's .NET API (Teigha.Runtime); not the real product.
' Holds the plug-in entry interface, the command attribute, the host exception and a console progress meter.

Namespace Teigha.Runtime

    ' Implemented by a plug-in; the host calls Initialize after loading it and Terminate at exit.
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ' Marks a Shared or instance method as a host command.
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Private ReadOnly mGlobalName As String

        Public Sub New(globalName As String)
            mGlobalName = globalName
        End Sub

        Public ReadOnly Property GlobalName As String
            Get
                Return mGlobalName
            End Get
        End Property
    End Class

    ' Error codes the stand-in raises (names as in the real API).
    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet = 1
        NotApplicable = 2
        InvalidInput = 3
        OutOfRange = 4
        InvalidIndex = 5
        KeyNotFound = 6
        DuplicateKey = 7
        NullObjectId = 8
        WasErased = 9
        NotOpenForWrite = 10
        NoActiveTransactions = 11
        InvalidExtents = 12
        NullExtents = 13
        FileNotFound = 14
        FileAccessErr = 15
        InvalidDwgVersion = 16
        DwgNeedsRecovery = 17
        WrongObjectType = 18
        DegenerateGeometry = 19
    End Enum

    ' The exception every API failure throws; Message defaults to the code name ("eKeyNotFound").
    Public Class Exception
        Inherits System.Exception

        Public Sub New(status As ErrorStatus)
            MyBase.New("e" & status.ToString())
        End Sub

        Public Sub New(status As ErrorStatus, message As String)
            MyBase.New(message)
        End Sub
    End Class

    ' Status-bar progress meter; here it writes one line at Start and one at Stop.
    Public Class ProgressMeter
        Implements IDisposable

        Private mMessage As String = ""
        Private mPosition As Integer
        Private mRunning As Boolean

        Public Sub Start(message As String)
            mMessage = If(message, "")
            mPosition = 0
            mRunning = True
            Console.WriteLine(mMessage & " ...")
        End Sub

        Public Sub SetLimit(max As Integer)
        End Sub

        Public Sub MeterProgress()
            mPosition += 1
        End Sub

        Public Sub [Stop]()
            If mRunning Then
                mRunning = False
                Console.WriteLine(mMessage & " ... done")
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class

End Namespace
