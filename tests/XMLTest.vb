''' <summary>
''' Checks how DaldeTro.XML reads its files. IniXML holds the accuracy from the configuration at no
''' less than 0.01, so 0.001 is read as 0.01 while 0.05 is kept, and adds a slash to a domain that
''' lacks one before appending the language path. LoadXML returns Nothing for a missing file, for a
''' Calculation of another type and for one without a type.
''' </summary>
Public Class XMLTest
    Inherits HostTest

    <Fact>
    Public Sub IniXMLKeepsAnAccuracyOfAtLeastOneHundredthAndEndsTheDomainWithASlash()
        SetConfig("domain=""http://localhost/""", "domain=""http://localhost""")
        SetConfig("accuracy=""0.01""", "accuracy=""0.001""")
        DaldeTro.XML.IniXML()
        Assert.Equal(0.01, DaldeTro.accuracy)
        Assert.Equal("http://localhost/de/", DaldeTro.basePath)
        SetConfig("accuracy=""0.001""", "accuracy=""0.05""")
        DaldeTro.XML.IniXML()
        Assert.Equal(0.05, DaldeTro.accuracy)
    End Sub

    <Fact>
    Public Sub LoadXMLTakesOnlyACalculationOfTheAskedType()
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "<Calculation type=""Shaft""><Segment length=""10""/></Calculation>")
        Assert.Null(DaldeTro.XML.LoadXML(file, "GearPair"))
        Assert.Equal("10", DaldeTro.XML.LoadXML(file, "Shaft").GetElementsByTagName("Segment")(0).Attributes("length").Value)
        Assert.Null(DaldeTro.XML.LoadXML(file & ".missing", "Shaft"))
        IO.File.WriteAllText(file, "<Calculation><Segment length=""10""/></Calculation>")
        Assert.Null(DaldeTro.XML.LoadXML(file, "Shaft"))
    End Sub
End Class
