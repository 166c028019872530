' Stand-in for Solid Edge's interop types: the CAD system is the host and is not rebuilt. It holds only the
' types and members that DaldeTro calls, and keeps what it is given so that the host example and the tests
' can read it back.

Imports System.Collections.Generic

Namespace SolidEdgeFramework

    Public Enum SeConnectMode
        seConnectAtStartup = 1
        seConnectByUser = 2
    End Enum

    Public Enum SeDisconnectMode
        seDisconnectAtShutdown = 1
    End Enum

    Public Interface ISolidEdgeAddIn
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As SeConnectMode, ByVal AddInInstance As AddIn)
        Sub OnConnectToEnvironment(ByVal EnvCatID As String, ByVal pEnvironmentDispatch As Object, ByVal bFirstTime As Boolean)
        Sub OnDisconnection(ByVal DisconnectMode As SeDisconnectMode)
    End Interface

    Public Interface DISEAddInEvents_Event
        Event OnCommand(ByVal CommandID As Integer)
    End Interface

    ''' <summary>
    ''' The events object of an add-in: the host raises a clicked command through Command.
    ''' </summary>
    Public Class AddInEventsSource
        Implements DISEAddInEvents_Event

        Public Event OnCommand(ByVal CommandID As Integer) Implements DISEAddInEvents_Event.OnCommand

        Public Sub Command(ByVal CommandID As Integer)
            RaiseEvent OnCommand(CommandID)
        End Sub
    End Class

    Public Class Application
        Public Version As String
    End Class

    Public Class AddIn
        Public ReadOnly AddInEvents As Object = New AddInEventsSource()
        Public Description As String
        Public GuiVersion As Integer
        Public Visible As Boolean
        ' What the last SetAddInInfo call registered.
        Public EnvironmentCatID As String
        Public CommandNames As Array
        Public CommandIDs As Array

        Public Sub SetAddInInfo(ByVal nInstanceHandle As Integer, ByVal EnvironmentCatID As String, ByVal CategoryName As String,
                                ByVal IDColorBitmapMedium As Integer, ByVal IDColorBitmapLarge As Integer,
                                ByVal IDMonochromeBitmapMedium As Integer, ByVal IDMonochromeBitmapLarge As Integer,
                                ByVal NumberOfCommands As Integer, ByRef CommandNames As Array, ByRef CommandIDs As Array)
            Me.EnvironmentCatID = EnvironmentCatID
            Me.CommandNames = CType(CommandNames.Clone(), Array)
            Me.CommandIDs = CType(CommandIDs.Clone(), Array)
        End Sub
    End Class

End Namespace
