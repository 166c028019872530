Imports System.Xml
Imports DaldeTro

Public Class ClGearTest
    Inherits HostTest

    ''' <summary>
    ''' The find and replacement strings change the sample text before it is parsed, so a test can
    ''' vary one attribute of a sample file.
    ''' </summary>
    Private Function Load(ByVal file As String, Optional ByVal find As String = "", Optional ByVal replacement As String = "") As XmlDocument
        Dim calc As New XmlDocument()
        calc.LoadXml(Replace(IO.File.ReadAllText(Sample(file)), find, replacement))
        Return calc
    End Function

    <Fact>
    Public Sub AGearTakesTheTeethOfTheGearsItMeshesWith()
        Dim pinion As New ClGear()
        pinion.SetData(Load("GearPair.xml"), 0)
        ' Gear 0 of a gear pair meshes with one gear of 31 teeth, so the second count stays 0; the
        ' annulus, gear 2 of the planetary train, has 72 teeth and meshes with gears of 27 and 18.
        Assert.Equal({31, 0}, {pinion.z_GegenRad, pinion.z_GegenRad2})
        Dim annulus As New ClGear()
        annulus.SetData(Load("PlanetaryGearTrain.xml"), 2)
        Assert.Equal({72, 27, 18}, {CInt(annulus.z), annulus.z_GegenRad, annulus.z_GegenRad2})
    End Sub

    <Fact>
    Public Sub ACADFormatNewerThan11WithoutThisGearsContourIsRefused()
        Connect()
        Using boxes As New Dialogs()
            ' With CAD format 1.2, gear 2 is refused with a message, while gear 0 is still
            ' accepted; with format 1.1, gear 2 is refused without a further message, as Single
            ' confirms.
            Assert.False(New ClGear().SetData(Load("GearPair.xml", "<CADDATA Version=""1.1""/>", "<CADDATA Version=""1.2""/>"), 2))
            Assert.Equal({"Das CAD-Format der Berechnung ist neuer als diese Version lesen kann."}, boxes.Texts)
            Assert.True(New ClGear().SetData(Load("GearPair.xml", "<CADDATA Version=""1.1""/>", "<CADDATA Version=""1.2""/>"), 0))
            Assert.False(New ClGear().SetData(Load("GearPair.xml"), 2))
            Assert.Single(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub ATipEdgeBreakAddsItsPointsBeforeAndMirroredAfterTheFlanks()
        Connect()
        Dim gear As New ClGear()
        gear.SetData(Load("GearPair.xml"), 1)
        Assert.True(gear.KK)
        ' Each point gives its x and then its y; KK2array mirrors KK1array in x and reverses its
        ' order, so (2.801, 32.881), (2.481, 32.706) becomes (-2.481, 32.706), (-2.801, 32.881).
        Assert.Equal({2.801, 32.881, 2.481, 32.706}, CType(gear.KK1array, Object()).SelectMany(Function(p) {p.x, p.y}))
        Assert.Equal({-2.481, 32.706, -2.801, 32.881}, CType(gear.KK2array, Object()).SelectMany(Function(p) {p.x, p.y}))
        Assert.Null(New ClGear().KK1array)
    End Sub
End Class
