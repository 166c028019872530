Imports DaldeTro.SWSKAddin

Public Class CommandsTest
    Inherits HostTest

    <Fact>
    Public Sub ACalculationOpensItsModuleWithTheUsersAccount()
        ' Connect gives a freshly connected host and add-in; Click raises commands on the AddIn it
        ' returns.
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        DaldeTro.user = "anna"
        DaldeTro.password = "geheim"
        ' BrowserGets deletes the browser log, runs the click and polls up to 100 times at 50 ms
        ' for the URL the browser was started with, so a command that opens nothing yields Nothing
        ' after five seconds.
        Assert.Equal("http://localhost/de/AppletProjectManager.html?AGBAkzeptiert=true&userName=anna&password=geheim&modulName=GearPair", BrowserGets(Sub() Click(addin, 3)))
        DaldeTro.user = "anna b"
        DaldeTro.password = "ge&heim#1"
        ' A space, & and # would split or cut the query, so the expected URL carries them
        ' percent-encoded: "anna b" becomes anna%20b and "ge&heim#1" becomes ge%26heim%231.
        Assert.Equal("http://localhost/de/AppletProjectManager.html?AGBAkzeptiert=true&userName=anna%20b&password=ge%26heim%231&modulName=GearPair", BrowserGets(Sub() Click(addin, 3)))
    End Sub

    <Fact>
    Public Sub WithoutAnAccountTheUserIsAskedToRegister()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        DaldeTro.user = "anna"
        ' An empty password counts as no account.
        DaldeTro.password = ""
        ' Answering No to the registration question makes GetCallPathModul return Nothing, and the
        ' question is the first text recorded.
        Using boxes As New Dialogs(Sub(f) f.DialogResult = DialogResult.No)
            Assert.Null(DaldeTro.XML.GetCallPathModul("welle"))
            Assert.EndsWith("Möchten Sie sich jetzt registrieren?", boxes.Texts(0))
        End Using
        Using New Dialogs(Sub(f) f.DialogResult = DialogResult.Yes)
            Assert.Equal("http://localhost/register.html", BrowserGets(Sub() Click(addin, 35)))
        End Using
        ' Agreeing to register only opens the page and leaves earegistered False.
        Assert.False(DaldeTro.earegistered)
    End Sub

    <Fact>
    Public Sub AFreeCalculationOpensItsPage()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        ' No account is needed here, so the URL is the language path plus the page, without a
        ' query.
        Assert.Equal("http://localhost/de/HardnessConversion.html", BrowserGets(Sub() Click(addin, 14)))
    End Sub

    <Fact>
    Public Sub UserSettingsKeptPermanentlyAreReadAtTheNextStart()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        DaldeTro.user = "anna"
        DaldeTro.password = "alt"
        ' Cancelling the user form keeps the password that was set before.
        Using New Dialogs(Sub(f) f.DialogResult = DialogResult.Cancel)
            Click(addin, 25)
        End Using
        Assert.Equal("alt", DaldeTro.password)
        Dim shown As String = Nothing
        ' The dialog is a FrmUser; the answer records its prefilled user, types new values, checks
        ' the permanent box and accepts.
        Using New Dialogs(Sub(f)
                              Dim form As FrmUser = CType(f, FrmUser)
                              shown = form.txtUser.Text
                              form.txtUser.Text = "bert"
                              form.txtPassword.Text = "neu"
                              form.chkPermanent.Checked = True
                              form.AcceptButton.PerformClick()
                          End Sub)
            Click(addin, 25)
        End Using
        Assert.Equal("anna", shown)
        ' The user is cleared before reconnecting, so "bert" can be there afterwards only if it
        ' was read back from what the accepted form kept.
        DaldeTro.user = ""
        Connect()
        Assert.Equal("bert", DaldeTro.user)
        Assert.Equal("neu", DaldeTro.password)
    End Sub

    <Fact>
    Public Sub EnglishIsSavedAndItsTextsAndPagesAreTaken()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        ' The language choice is written into ConfigFile as active="E"; HostTest.Dispose writes
        ' the original configuration back afterwards.
        Click(addin, 27)
        Assert.Equal("Settings", DaldeTro.lang.getText("mnu_settings"))
        Assert.Contains("active=""E""", IO.File.ReadAllText(ConfigFile))
        Assert.Equal("http://localhost/en/Fits.html", BrowserGets(Sub() Click(addin, 12)))
        ' Switching back must restore the German texts, not just the saved key.
        Click(addin, 26)
        Assert.Equal("Einstellungen", DaldeTro.lang.getText("mnu_settings"))
    End Sub

    <Fact>
    Public Sub SetLanguageTakesTheLanguagesPathAndRefusesAnUnknownKey()
        ' The English entry's path gets a trailing slash, and IniXML rereads the configuration so
        ' the change applies.
        SetConfig("E=""en""", "E=""en/""")
        DaldeTro.XML.IniXML()
        ' An unknown key returns False and leaves basePath at the German path.
        Assert.False(DaldeTro.XML.SetLanguage("F"))
        Assert.Equal("http://localhost/de/", DaldeTro.basePath)
        Assert.True(DaldeTro.XML.SetLanguage("E"))
        ' basePath is the domain followed by the language's path.
        Assert.Equal("http://localhost/en/", DaldeTro.basePath)
    End Sub

    <Fact>
    Public Sub HelpShowsTheAddinsNameAndVersionAndOpensTheOnlineHelp()
        Dim addin As SolidEdgeFramework.AddIn = Connect()
        Using boxes As New Dialogs()
            Click(addin, 28)
            ' The first recorded text is the message box's own text, carrying the assembly
            ' version.
            Assert.Equal("DaldeTro " & GetType(DaldeTroSE).Assembly.GetName().Version.ToString(), boxes.Texts(0))
        End Using
        ' Help opens at the domain root, outside any language path.
        Assert.Equal("http://localhost/help.html", BrowserGets(Sub() Click(addin, 29)))
    End Sub
End Class
