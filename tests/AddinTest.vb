Imports DaldeTro.SWSKAddin
Imports Microsoft.Win32

Public Class AddinTest
    Inherits HostTest

    <Fact>
    Public Sub RegisterWritesTheKeysAndUnregisterRemovesThem()
        ' This CLSID has to match the Guid of DaldeTroSE, or the key is not found.
        Dim clsid As String = "CLSID\{081cc662-3d8b-4990-bd9f-f8cfb7cb65a8}"
        DaldeTroSE.RegisterFunction(GetType(DaldeTroSE))
        Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey(clsid)
        Assert.Equal(1, key.GetValue("AutoConnect"))
        Assert.Equal("Solid Edge Part Environment", key.OpenSubKey("Environment Categories\" & CATID_Part).GetValue(""))
        DaldeTroSE.UnregisterFunction(GetType(DaldeTroSE))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(clsid))
        ' Unregistering also removes the component category key, not only the CLSID key.
        Assert.Null(Registry.ClassesRoot.OpenSubKey("Component Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"))
    End Sub

    <Fact>
    Public Sub AVersionAbove102IsRefusedAndNothingIsKept()
        Dim addin As SolidEdgeFramework.AddIn
        Using boxes As New Dialogs()
            ' A version above 102 gets two message boxes, and afterwards the add-in stays
            ' invisible with no commands registered.
            addin = Connect("103.00.00.00")
            Assert.StartsWith("This DaldeTro Version is only for Release 102", boxes.Texts(0))
            Assert.Equal("eA: SEversion > SErelease", boxes.Texts(1))
        End Using
        Assert.False(addin.Visible)
        Assert.Null(addin.CommandNames)
        ' A later connection with 102.00 still succeeds, so nothing is left behind by the refused
        ' one.
        Assert.True(Connect("102.00").Visible)
    End Sub

    <Fact>
    Public Sub DisconnectAfterARefusedVersionReturnsAtOnce()
        Dim daldetro As New DaldeTroSE()
        Using New Dialogs()
            daldetro.OnConnection(New SolidEdgeFramework.Application With {.Version = "110.1"}, SolidEdgeFramework.SeConnectMode.seConnectByUser, New SolidEdgeFramework.AddIn())
        End Using
        ' The test asserts nothing: it passes when disconnecting after a refused version 110.1
        ' throws no exception.
        daldetro.OnDisconnection(SolidEdgeFramework.SeDisconnectMode.seDisconnectAtShutdown)
    End Sub

    <Fact>
    Public Sub TheEnvironmentGetsThe35CommandsInTheConfiguredLanguage()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        Assert.Equal(CATID_Part, addin.EnvironmentCatID)
        ' The ids run from 1 to 35, so index 14 holds command 15, whose name has four parts
        ' separated by line feeds; command 22 at index 21 has no name.
        Assert.Equal(Enumerable.Range(1, 35), addin.CommandIDs.Cast(Of Integer))
        Assert.Equal("GALBEDORCommand 15" & vbLf & "Neues Teil\Welle" & vbLf & "Neues Teil Welle" & vbLf & "Neues Teil Welle", addin.CommandNames(14))
        Assert.Null(addin.CommandNames(21))
        Assert.Equal("eAssistant", DaldeTro.msgboxHeadline)

        ' Switching the active language in the configuration takes effect at the next connection,
        ' where the names are English.
        SetConfig("active=""D""", "active=""E""")
        Assert.StartsWith("GALBEDORCommand 15" & vbLf & "New part\Shaft", Connect().CommandNames(14))
    End Sub
End Class
