Imports System.Xml
Imports SolidEdgePart

Public Class PartsTest
    Inherits HostTest

    <Fact>
    Public Sub APickedFileOfTheWrongTypeIsRefusedAndTheCurrentCalculationKeptThenChecked()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        ' Shaft.xml stands as the current calculation that a refused pick must leave in place.
        DaldeTro.calcfile = Sample("Shaft.xml")
        Using boxes As New Dialogs(Picking(Sample("SplineJoint.xml")))
            Click(addin, 34)
            ' Picking types the path into the file dialog and opens it, then answers the refusal
            ' box with OK, so the dialog caption comes first.
            Assert.Equal({"Open", "Die Datei ist keine gültige Berechnung für dieses Teil."}, boxes.Texts)
        End Using
        Assert.Equal(Sample("Shaft.xml"), DaldeTro.calcfile)
        Using boxes As New Dialogs(Picking(Sample("ProfileShaftJoint.xml")))
            Click(addin, 34)
            Assert.Equal(2, boxes.Texts.Count)
        End Using
        ' After an accepted pick calcfile names eAssistantCAD.xml in the temp directory, not the
        ' picked file; slashes are normalised before GetFullPath for the comparison.
        Assert.Equal(IO.Path.Combine(IO.Path.GetTempPath(), "eAssistantCAD.xml"), IO.Path.GetFullPath(DaldeTro.calcfile.Replace("\", "/")))
        Using boxes As New Dialogs()
            ' Command 19 refuses the joint calculation, and with calcfile empty command 21 asks
            ' for a calculation first; neither opens a document.
            Click(addin, 19)
            DaldeTro.calcfile = ""
            Click(addin, 21)
            Assert.Equal({"Die Datei ist keine gültige Berechnung für dieses Teil.", "Es ist noch keine Berechnung gewählt: wählen Sie zuerst unter Neues Teil eine Berechnungsdatei."}, boxes.Texts)
        End Using
        Assert.Empty(App.Documents)
    End Sub

    <Fact>
    Public Sub ASpurGearHasZToothGapsInOneClosedContourAroundItsBoreExtrudedByB()
        Connect()
        Dim part As PartDocument = DaldeTro.NewGear(New SolidEdgeFramework.Application(), DaldeTro.XML.LoadXML(Sample("GearPair.xml"), "GearPair"), 0)
        Dim gear As Model = part.Models.Single()
        ' The gear is extruded by 0.02.
        Assert.Equal(0.02, gear.Distance, 9)
        Dim profile As Profile = gear.Profiles(0)
        Assert.Equal(0.01, profile.Circles2d.Single().Radius, 9)
        ' 20 tooth gaps of 17 lines each give 340 lines.
        Assert.Equal(20 * 17, profile.Lines2d.Count)
        ' Tip radius 0.022 and root radius 0.0175 are taken from line start points to four
        ' decimals.
        Assert.Equal(0.022, profile.Lines2d.Max(Function(l) Math.Sqrt(l.X1 ^ 2 + l.Y1 ^ 2)), 4)
        Assert.Equal(0.0175, profile.Lines2d.Min(Function(l) Math.Sqrt(l.X1 ^ 2 + l.Y1 ^ 2)), 4)
        Assert.InRange(profile.Lines2d.Max(Function(l) Math.Sqrt((l.X2 - l.X1) ^ 2 + (l.Y2 - l.Y1) ^ 2)), 0.0001, 0.0025)
        ' Each line must end where the next starts, the last wrapping to the first through Mod, so
        ' the contour is closed.
        For i As Integer = 0 To profile.Lines2d.Count - 1
            Dim line As Line2d = profile.Lines2d(i)
            Dim nextLine As Line2d = profile.Lines2d((i + 1) Mod profile.Lines2d.Count)
            Assert.Equal({line.X2, line.Y2}, {nextLine.X1, nextLine.Y1})
        Next
    End Sub

    <Fact>
    Public Sub AShaftIsItsHalfOutlineRevolvedAboutTheAxis()
        Dim part As PartDocument = DaldeTro.NewShaft(New SolidEdgeFramework.Application(), DaldeTro.XML.LoadXML(Sample("Shaft.xml"), "Shaft"))
        Dim shaft As Model = part.Models.Single()
        Assert.Equal(2 * Math.PI, shaft.Angle)
        Dim profile As Profile = shaft.Profiles(0)
        ' The axis runs along y = 0 from x = 0.155 back to the origin.
        Assert.Equal({0.155, 0, 0, 0}, {profile.AxisOfRevolution.X1, profile.AxisOfRevolution.Y1, profile.AxisOfRevolution.X2, profile.AxisOfRevolution.Y2})
        ' Horizontal lines above the axis give the step radii in outline order.
        Assert.Equal({0.0125, 0.015, 0.0175, 0.014}, profile.Lines2d.Where(Function(l) l.Y1 = l.Y2 And l.Y1 > 0).Select(Function(l) Math.Round(l.Y1, 6)))
        Assert.Equal(10, profile.Lines2d.Count)
    End Sub

    <Fact>
    Public Sub AJointHubIsTheRingBetweenDAndD2ExtrudedByLtr()
        Dim calc As XmlDocument = DaldeTro.XML.LoadXML(Sample("SplineJoint.xml"), "HSJoint")
        Dim hub As Model = DaldeTro.NewJointPart(New SolidEdgeFramework.Application(), calc, 1).Models.Single()
        Assert.Equal(0.032, hub.Distance, 9)
        ' The hub is the ring between radii 0.015 and 0.03, extruded by 0.032; the shaft part has
        ' only the inner circle.
        Assert.Equal({0.015, 0.03}, CType(hub.Profiles(0), Profile).Circles2d.Select(Function(c) c.Radius))
        Dim shaft As Model = DaldeTro.NewJointPart(New SolidEdgeFramework.Application(), calc, 0).Models.Single()
        Assert.Equal({0.015}, CType(shaft.Profiles(0), Profile).Circles2d.Select(Function(c) c.Radius))
    End Sub
End Class
