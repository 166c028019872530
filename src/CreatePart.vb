Option Strict Off
Option Explicit On

''' <summary>
''' Builds a part in a new part document of Solid Edge from a loaded calculation: a spur gear, a shaft, or
''' the shaft or hub of a spline or profile-shaft joint. The calculation's values are in mm, Solid Edge
''' works in metres.
''' </summary>
Module CreatePart

    ''' <summary>
    ''' The gear of the given index (0 to 2): the tooth-gap contour of ClGear rotated for each of the z teeth,
    ''' each gap joined to the next, with the bore circle where there is one, extruded by the face width b.
    ''' Nothing when SetData builds no contour for the gear.
    ''' </summary>
    Function NewGear(ByVal app As SolidEdgeFramework.Application, ByVal calc As XmlDocument, ByVal gearnr As Short) As SolidEdgePart.PartDocument

        Dim gear As New ClGear
        Dim gap As New List(Of ClGearPoint)
        Dim outline As New List(Of Double())
        Dim points, point As Object
        Dim tooth As Integer
        Dim angle As Double
        Dim doc As SolidEdgePart.PartDocument = Nothing
        Dim profile As SolidEdgePart.Profile

        If Not gear.SetData(calc, gearnr) Then Return Nothing

        For Each points In New Object() {gear.KK1array, gear.FL1array, gear.FUarray, gear.FL2array, gear.KK2array}
            If Not points Is Nothing Then gap.AddRange(points)
        Next

        For tooth = 0 To gear.z - 1
            angle = tooth * 2 * Math.PI / gear.z
            For Each point In gap
                outline.Add(New Double() {point.x * Math.Cos(angle) - point.y * Math.Sin(angle), point.x * Math.Sin(angle) + point.y * Math.Cos(angle)})
            Next
        Next
        outline.Add(outline(0))

        profile = NewProfile(app, doc)
        DrawOutline(profile, outline)
        If gear.Innendurchmesser > 0 Then
            profile.Circles2d.AddByCenterRadius(0, 0, gear.Innendurchmesser / 2000)
        End If
        profile.End(SolidEdgePart.ProfileValidationType.igProfileClosed)
        doc.Models.AddFiniteExtrudedProtrusion(1, New Object() {profile}, SolidEdgePart.FeaturePropertyConstants.igRight, gear.b / 1000)

        Return doc

    End Function

    ''' <summary>
    ''' The shaft: the half outline of its segments (length, diameter_1, diameter_2), closed on the axis and
    ''' revolved about it by 360°.
    ''' </summary>
    Function NewShaft(ByVal app As SolidEdgeFramework.Application, ByVal calc As XmlDocument) As SolidEdgePart.PartDocument

        Dim outline As New List(Of Double())
        Dim segment As XmlNode
        Dim x As Double = 0
        Dim doc As SolidEdgePart.PartDocument = Nothing
        Dim profile As SolidEdgePart.Profile
        Dim axis As SolidEdgePart.Line2d

        outline.Add(New Double() {0, 0})
        For Each segment In calc.GetElementsByTagName("Segment")
            outline.Add(New Double() {x, getAttrValuedbl(segment, "diameter_1") / 2})
            x = x + getAttrValuedbl(segment, "length")
            outline.Add(New Double() {x, getAttrValuedbl(segment, "diameter_2") / 2})
        Next
        outline.Add(New Double() {x, 0})
        outline.Add(New Double() {0, 0})

        profile = NewProfile(app, doc)
        axis = DrawOutline(profile, outline)
        profile.SetAxisOfRevolution(axis)
        profile.End(SolidEdgePart.ProfileValidationType.igProfileClosed)
        doc.Models.AddFiniteRevolvedProtrusion(1, New Object() {profile}, axis, SolidEdgePart.FeaturePropertyConstants.igRight, 2 * Math.PI)

        Return doc

    End Function

    ''' <summary>
    ''' The shaft (partnr 0: a circle of the journal's d) or the hub (partnr 1: circles of d and D2) of a
    ''' spline or profile-shaft joint, extruded by the joint's length ltr.
    ''' </summary>
    Function NewJointPart(ByVal app As SolidEdgeFramework.Application, ByVal calc As XmlDocument, ByVal partnr As Short) As SolidEdgePart.PartDocument

        Dim geometry As XmlNode = calc.GetElementsByTagName("geometry").Item(0)
        Dim doc As SolidEdgePart.PartDocument = Nothing
        Dim profile As SolidEdgePart.Profile

        profile = NewProfile(app, doc)
        profile.Circles2d.AddByCenterRadius(0, 0, getAttrValuedbl(calc.GetElementsByTagName("Journal").Item(0), "d") / 2000)
        If partnr = 1 Then
            profile.Circles2d.AddByCenterRadius(0, 0, getAttrValuedbl(geometry, "D2") / 2000)
        End If
        profile.End(SolidEdgePart.ProfileValidationType.igProfileClosed)
        doc.Models.AddFiniteExtrudedProtrusion(1, New Object() {profile}, SolidEdgePart.FeaturePropertyConstants.igRight, getAttrValuedbl(geometry, "ltr") / 1000)

        Return doc

    End Function

    ''' <summary>
    ''' A new part document and a profile on its first base plane.
    ''' </summary>
    Private Function NewProfile(ByVal app As SolidEdgeFramework.Application, ByRef doc As SolidEdgePart.PartDocument) As SolidEdgePart.Profile
        doc = app.Documents.Add("SolidEdge.PartDocument")
        NewProfile = doc.ProfileSets.Add().Profiles.Add(doc.RefPlanes.Item(1))
    End Function

    ''' <summary>
    ''' Lines between consecutive points (x, y in mm), leaving out those of no length; returns the last line.
    ''' </summary>
    Private Function DrawOutline(ByVal profile As SolidEdgePart.Profile, ByVal points As List(Of Double())) As SolidEdgePart.Line2d
        Dim i As Integer
        DrawOutline = Nothing
        For i = 1 To points.Count - 1
            If points(i - 1)(0) <> points(i)(0) Or points(i - 1)(1) <> points(i)(1) Then
                DrawOutline = profile.Lines2d.AddBy2Points(points(i - 1)(0) / 1000, points(i - 1)(1) / 1000, points(i)(0) / 1000, points(i)(1) / 1000)
            End If
        Next
    End Function

End Module
