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
        Public ReadOnly Documents As New Documents()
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

    Public Class Documents
        Inherits List(Of Object)

        Public Overloads Function Add(ByVal ProgID As String) As Object
            ' This stub always creates a part document and ignores the ProgID, unlike Solid Edge,
            ' which creates the document type that the ProgID names.
            Dim doc As New SolidEdgePart.PartDocument()
            MyBase.Add(doc)
            Return doc
        End Function
    End Class

End Namespace

Namespace SolidEdgePart

    Public Enum FeaturePropertyConstants
        igRight = 2
    End Enum

    Public Enum ProfileValidationType
        igProfileClosed = 1
    End Enum

    Public Class PartDocument
        Public ReadOnly RefPlanes As New RefPlanes()
        Public ReadOnly ProfileSets As New ProfileSets()
        Public ReadOnly Models As New Models()
    End Class

    Public Class RefPlane
        Public Index As Integer
    End Class

    Public Class RefPlanes
        Public Function Item(ByVal Index As Integer) As RefPlane
            Return New RefPlane With {.Index = Index}
        End Function
    End Class

    Public Class ProfileSets
        Public Function Add() As ProfileSet
            Return New ProfileSet()
        End Function
    End Class

    Public Class ProfileSet
        Public ReadOnly Profiles As New Profiles()
    End Class

    Public Class Profiles
        Public Function Add(ByVal pRefPlaneDisp As RefPlane) As Profile
            Return New Profile With {.Plane = pRefPlaneDisp}
        End Function
    End Class

    Public Class Profile
        Public Plane As RefPlane
        Public ReadOnly Lines2d As New Lines2d()
        Public ReadOnly Circles2d As New Circles2d()
        Public AxisOfRevolution As Line2d
        Public Ended As Boolean

        Public Sub SetAxisOfRevolution(ByVal Axis As Line2d)
            AxisOfRevolution = Axis
        End Sub

        ''' <summary>
        ''' This stub checks nothing and always returns 0, unlike Solid Edge, which validates the
        ''' profile against the given criteria before ending it.
        ''' </summary>
        Public Function [End](ByVal ValidationCriteria As ProfileValidationType) As Integer
            Ended = True
            Return 0
        End Function
    End Class

    Public Class Line2d
        Public X1, Y1, X2, Y2 As Double
    End Class

    Public Class Lines2d
        Inherits List(Of Line2d)

        Public Function AddBy2Points(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Line2d
            Dim line As New Line2d With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2}
            Add(line)
            Return line
        End Function
    End Class

    Public Class Circle2d
        Public X, Y, Radius As Double
    End Class

    Public Class Circles2d
        Inherits List(Of Circle2d)

        ''' <summary>
        ''' This stub only records the circle, unlike Solid Edge, which draws it in the profile's
        ''' sketch.
        ''' </summary>
        Public Function AddByCenterRadius(ByVal x As Double, ByVal y As Double, ByVal Radius As Double) As Circle2d
            Dim circle As New Circle2d With {.X = x, .Y = y, .Radius = Radius}
            Add(circle)
            Return circle
        End Function
    End Class

    ''' <summary>
    ''' A feature: an extrusion by Distance or a revolution by Angle (radians) of its profiles.
    ''' </summary>
    Public Class Model
        Public Kind As String
        Public Distance As Double
        Public Angle As Double
        Public Profiles As Array
    End Class

    Public Class Models
        Inherits List(Of Model)

        Public Function AddFiniteExtrudedProtrusion(ByVal NumberOfProfiles As Integer, ByRef ProfileArray As Array,
                                                    ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal ExtrusionDistance As Double) As Model
            ' This stub only records the extrusion's values, unlike Solid Edge, which builds the
            ' solid feature from the profiles.
            Dim feature As New Model With {.Kind = "extruded protrusion", .Distance = ExtrusionDistance, .Profiles = ProfileArray}
            Add(feature)
            Return feature
        End Function

        Public Function AddFiniteRevolvedProtrusion(ByVal NumberOfProfiles As Integer, ByRef ProfileArray As Array, ByVal ReferenceAxis As Object,
                                                    ByVal ProfilePlaneSide As FeaturePropertyConstants, ByVal AngleofRevolution As Double) As Model
            Dim feature As New Model With {.Kind = "revolved protrusion", .Angle = AngleofRevolution, .Profiles = ProfileArray}
            Add(feature)
            Return feature
        End Function
    End Class

End Namespace
