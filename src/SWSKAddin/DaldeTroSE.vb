Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolidEdgeFramework
Imports System.Windows.forms
Imports System.ComponentModel


Namespace SWSKAddin

''' <summary>
''' The Guid is the CLSID that RegisterFunction writes under HKCR through t.GUID, so changing it
''' orphans any existing registration.
''' </summary>
<ComVisible(True), _
Guid("081CC662-3D8B-4990-BD9F-F8CFB7CB65A8"), _
ProgId("SKNGSE.DaldeTroSE")> _
Public Class DaldeTroSE
	Implements SolidEdgeFramework.ISolidEdgeAddIn

	#Region "Custom Private Members"


    ''' <summary>
    ''' Holds the application, add-in and event references. It stays Nothing before OnConnection and
    ''' after a refused version.
    ''' </summary>
    Private m_Commands As Commands


    ''' <summary>
    ''' Both arrays have indices 0 to 34, 35 slots each, and must stay the same size for
    ''' SetAddInInfo.
    ''' </summary>
    Private CommandNames(34) As String
    Private CommandIDs(34) As Integer

    Private CATID_SEPart As String
    Private CATID_SEDraft As String
    Private CATID_SEAssembly As String


    ''' <summary>
    ''' Starts False, so the first environment connection loads configuration and translation and
    ''' later ones skip that step.
    ''' </summary>
    Public boolnotfirst As Boolean

    ' i'm adding this variable because i don't want to deal with SE V.10 only
    Private SEversion As Integer

    ' constant which is to define the latest solid egde version
    Private Const SErelease As Integer = 102

	#End Region

	#Region "Register/Unregister"
	
	''' <summary>
	''' Register the class as an implementer of ISolidEdgeAddIn
	''' so Solid Edge can create an instance of the add-in (if not already loaded)
	''' </summary>
	''' <param name="t">The Type of the class to register.</param>
	''' <remarks>This function should be public and static and only be 
	''' called once, when the add-in is registered.</remarks>
	<ComRegisterFunction()> _
	Public Shared Sub RegisterFunction(ByVal t As Type)

		Dim key As RegistryKey

		Dim registryLocation As String

		' Add your companies registry key here if applicable
		registryLocation = "CLSID\{" & t.GUID.ToString() & "}"
		' CreateSubKey opens the key if it already exists, so registering again overwrites these
		' values.
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "eAssistant CLSID")
		' Tell Solid Edge to load the add-in automatically when it starts
		key.SetValue("AutoConnect", 1)
		' "409" and "407" are the hexadecimal locale IDs for US English and German. They hold the
		' add-in name per language, and the same pair is repeated in the Summary key.
		key.SetValue("409", "eAssistant")
		key.SetValue("407", "eAssistant")
		' Add assembly environment category registry key
		registryLocation = registryLocation & "\Environment Categories\{26618395-09D6-11d1-BA07-080036230602}"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "Solid Edge Assembly Environment")
		' Add Part Environment Category
		registryLocation = "CLSID\{" & t.GUID.ToString() & "}\Environment Categories\{26618396-09D6-11d1-BA07-080036230602}"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "Solid Edge Part Environment")
		' Add Draft Environment category
		registryLocation = "CLSID\{" & t.GUID.ToString() & "}\Environment Categories\{08244193-B78D-11d2-9216-00C04F79BE98}"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "Solid Edge Draft Environment")
		' Add summary info for add-in
		registryLocation = "CLSID\{" & t.GUID.ToString() & "}" & "\Summary"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "eAssistant")
        key.SetValue("409", "PlugIn for eAssistant - web based calculation of standard machine elements")
        key.SetValue("407", "PlugIn für eAssistant - webbasierte Berechnung von Maschinenelementen")
		' addin GUID
		registryLocation = "CLSID\{" & t.GUID.ToString() & "}" & "\Implemented Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "eAssistant")
		' The CATID must be the same string here, in the Implemented Categories key above and in
		' UnregisterFunction, or unregistration deletes a different key.
		registryLocation = "Component Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "Solid Edge AddIn CATID")
		registryLocation = "Component Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}\409"
		key.Close()
		key = Registry.ClassesRoot.CreateSubKey(registryLocation)
		key.SetValue(vbNullString, "This is the CATID for SolidEdge AddIn")
		key.Close()
	End Sub


	''' <summary>
	''' Unregister the class as an implementer of ISolidEdgeAddIn
	''' </summary>
	''' <param name="t">The Type of the class to unregister.</param>
	''' <remarks>This function should be public and static and should only be 
	''' called once, when the add-in is unregistered.</remarks>
	<ComUnregisterFunction()> _
	Public Shared Sub UnregisterFunction(ByVal t As Type)
		Dim subKey As String
		Dim e As Exception

		Dim key As RegistryKey = Registry.ClassesRoot

		subKey = "CLSID\{" & t.GUID.ToString() & "}"
		' This call is outside the Try. If the CLSID key is absent, DeleteSubKeyTree throws and
		' the category keys below are not reached.
		key.DeleteSubKeyTree(subKey)

		' The 409 child is deleted before its parent because DeleteSubKey throws while a key still
		' has subkeys. Exceptions are swallowed so that missing category keys do not abort
		' unregistration.
		Try
			subKey = "Component Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}\409"
			key.DeleteSubKey(subKey)
			subKey = "Component Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"
			key.DeleteSubKey(subKey)
		Catch e
		End Try
	End Sub
	
	#End Region
	
	#Region "ISolidEdgeAddIn Members"
	
	''' <summary>
	''' Called when Solid Edge connects to the add-in
	''' </summary>
	''' <param name="Application">An instance of the Solid Edge Application object.</param>
	''' <param name="ConnectMode">Specifies how Solid Edge is loading the add-in.</param>
	''' <param name="AddInInstance">Use this object to have access to members that allow
	''' you to connect events or save data specific to this particular instance of the add-in.</param>

	Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As SeConnectMode, _
	   ByVal AddInInstance As SolidEdgeFramework.AddIn) _
	Implements ISolidEdgeAddIn.OnConnection

		m_Commands = New Commands()


		' CType throws if the host object is not a SolidEdgeFramework.Application.
		m_Commands.m_SEapp = CType(Application, SolidEdgeFramework.Application)

        Dim sversion As String
        ' Application is declared as Object, so .version is late-bound and needs Option Strict
        ' Off; CStr converts whatever the host returns to text.
        sversion = CStr(Application.version)
        sversion = sversion.Substring(0, sversion.IndexOf("."))
        SEversion = Integer.Parse(sversion)

        ' Only a major version above SErelease is refused; 102 itself passes. Clearing m_Commands
        ' makes OnDisconnection return at its first check and makes OnConnectToEnvironment stop at
        ' its own version check.
        If SEversion > SErelease Then
            MsgBox("This DaldeTro Version is only for Release " & SErelease & " and prior versions." & Chr(13) & Chr(10) & _
                   "Please contact your reseller or the manufacturer for a newer version.")
            m_Commands.m_SEapp = Nothing
            m_Commands = Nothing

            Return
        End If

		' Remember this instance of the add-in
		m_Commands.m_myAddIn = AddInInstance

		' You can examine the value of ConnectMode to know
		' if your addin is being loaded at startup
		' (seConnectAtStartup) or if the user has just
		' connected the add-in (seConnectByUser).

		' Get pointer to the Events Interface
		m_Commands.m_addinEvents = CType(AddInInstance.AddInEvents, SolidEdgeFramework.DISEAddInEvents_Event)

        If ConnectMode = SeConnectMode.seConnectByUser Then

        Else
        End If

		' Perform add-in initialization
		AddInInstance.Description = Chr(10) & "eAssistant"
		AddInInstance.GuiVersion = 2
		AddInInstance.Visible = True
	End Sub

	''' <summary>
	''' Called when the add-in is connected to an environment.
	''' </summary>
	''' <param name="EnvCatID">The category specifying the environment that the add-in connected to.</param>
	''' <param name="pEnvironmentDispatch">A reference to its corresponding Environment Object that can be programmed</param>
	''' <param name="bFirstTime">True is this is the first time the add-in is connected to the referenced environment</param>
	Public Sub OnConnectToEnvironment(ByVal EnvCatID As String, ByVal pEnvironmentDispatch As Object, ByVal bFirstTime As Boolean) Implements ISolidEdgeAddIn.OnConnectToEnvironment

        ' Repeated here because a refused version leaves m_Commands as Nothing, so m_myAddIn would
        ' be unreachable in the SetAddInInfo calls below.
        If SEversion > SErelease Then
			MsgBox("eA: SEversion > SErelease")
			Return

		End If

        ' Configuration and translation are loaded once per instance and before initcommands,
        ' because every command text comes from lang.getText. Moving initcommands above this block
        ' would build the names before any language is loaded.
        If boolnotfirst = False Then
            ' load configuration file
            Call XML.IniXML()

            ' load translation
            InitLang(langtype)
            ' This needs InitLang to have run first, because the headline text comes from the
            ' loaded translation.
            Allgemeines.msgboxHeadline = lang.getText("msg_headline")
            boolnotfirst = True
        End If

        ' set commands 

        initcommands()


        ' setting to which environments the addin has to connect
        CATID_SEAssembly = "{26618395-09D6-11d1-BA07-080036230602}"
        ' These CATIDs must match the Environment Categories written in RegisterFunction; an
        ' environment that is not registered there is never passed in here.
        CATID_SEPart = "{26618396-09D6-11d1-BA07-080036230602}"
        CATID_SEDraft = "{08244193-B78D-11d2-9216-00C04F79BE98}"

        ' if add in has to connect to assembly environment, add this block
        If LCase(EnvCatID) = LCase(CATID_SEAssembly) Then
            ' LCase on both sides makes the match independent of the case of the hex digits in the
            ' GUID string.
            m_Commands.m_myAddIn.SetAddInInfo(System.Runtime.InteropServices.Marshal.GetHINSTANCE(Me.[GetType]().Module).ToInt32(), CATID_SEAssembly, "eAssistant", 1, 2, 1, 2, UBound(CommandNames) + 1, CommandNames, CommandIDs)
        End If

        ' if add in has to connect to draft environment, add this block
        If LCase(EnvCatID) = LCase(CATID_SEDraft) Then
            m_Commands.m_myAddIn.SetAddInInfo(System.Runtime.InteropServices.Marshal.GetHINSTANCE(Me.[GetType]().Module).ToInt32(), CATID_SEDraft, "eAssistant", 1, 2, 1, 2, UBound(CommandNames) + 1, CommandNames, CommandIDs)
        End If

        ' if add in has to connect to part environment, add this block
        If LCase(EnvCatID) = LCase(CATID_SEPart) Then
            m_Commands.m_myAddIn.SetAddInInfo(System.Runtime.InteropServices.Marshal.GetHINSTANCE(Me.[GetType]().Module).ToInt32(), CATID_SEPart, "eAssistant", 1, 2, 1, 2, UBound(CommandNames) + 1, CommandNames, CommandIDs)
        End If

    End Sub

	''' <summary>
	''' Called when a add-in is programmatically unloaded or unchecked in
	''' the Community form.
	''' </summary>
	''' <param name="DisconnectMode">Specifies the reason for disconnecting</param>
	Public Sub OnDisconnection(ByVal DisconnectMode As SeDisconnectMode) Implements ISolidEdgeAddIn.OnDisconnection

		' m_Commands is Nothing when OnConnection refused the host version.
		If m_Commands Is Nothing Then
			Return
		End If

		' Each COM reference is released only if it was set, and then cleared, so a second call
		' does nothing.
		If m_Commands.m_SEapp IsNot Nothing Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_Commands.m_SEapp)
			m_Commands.m_SEapp = Nothing
		End If

		If m_Commands.m_myAddIn IsNot Nothing Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_Commands.m_myAddIn)
			m_Commands.m_myAddIn = Nothing
		End If

		If m_Commands.m_addinEvents IsNot Nothing Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_Commands.m_addinEvents)
			m_Commands.m_addinEvents = Nothing
		End If

    End Sub
#End Region

#Region "my procedures"

    ''' <summary>
    ''' Each entry is four fields joined with Chr(10): the command name "GALBEDORCommand n", a
    ''' backslash-separated path of translated texts, then two more translated texts. This runs on
    ''' every environment connection, so the names use the language loaded at that time.
    ''' </summary>
    Public Sub initcommands()

        ' defining commands and eatch entry into cmeueleiste
        CommandNames(0) = "GALBEDORCommand 1" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_welle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_welle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_welle")

        CommandNames(1) = "GALBEDORCommand 2" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_bearing") & "\" & lang.getText("mnu_roller") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_roller") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_roller")

        CommandNames(2) = "GALBEDORCommand 3" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_gear") & "\" & lang.getText("mnu_spurgear") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_spurgear") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_spurgear")

        CommandNames(3) = "GALBEDORCommand 4" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_pressfit") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_pressfit") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_pressfit")

        CommandNames(4) = "GALBEDORCommand 5" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_Passfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Passfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Passfeder")

        CommandNames(5) = "GALBEDORCommand 6" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_Zahnwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Zahnwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Zahnwelle")

        CommandNames(6) = "GALBEDORCommand 7" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_Kerbzahnwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Kerbzahnwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Kerbzahnwelle")

        CommandNames(7) = "GALBEDORCommand 8" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_Keilwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Keilwelle") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Keilwelle")

        CommandNames(8) = "GALBEDORCommand 9" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_Federberechnung") & "\" & lang.getText("mnu_Druckfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Druckfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Druckfeder")

        CommandNames(9) = "GALBEDORCommand 10" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_Federberechnung") & "\" & lang.getText("mnu_Zugfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Zugfeder") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Zugfeder")

        CommandNames(10) = "GALBEDORCommand 11" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_BeltCalculation") & "\" & lang.getText("mnu_Timingbelt") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Timingbelt") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Timingbelt")

        CommandNames(11) = "GALBEDORCommand 12" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_free") & "\" & lang.getText("mnu_Passungsberechnung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Passungsberechnung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Passungsberechnung")

        ' Wellendimensionierung
        CommandNames(12) = "GALBEDORCommand 13" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_free") & "\" & lang.getText("mnu_Wellendimensionierung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Wellendimensionierung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Wellendimensionierung")


        ' Härteumrechnung
        CommandNames(13) = "GALBEDORCommand 14" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_free") & "\" & lang.getText("mnu_Haerteumrechnung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Haerteumrechnung") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Haerteumrechnung")

        CommandNames(14) = "GALBEDORCommand 15" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_pWelle") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pWelle") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pWelle")

        CommandNames(15) = "GALBEDORCommand 16" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_pStirn1") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn1") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn1")

        CommandNames(16) = "GALBEDORCommand 17" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_pStirn2") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn2") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn2")

        CommandNames(17) = "GALBEDORCommand 18" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_pStirn3") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn3") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_pStirn3")

        ' Entries 18 to 20 nest one level deeper, with mnu_prodata and mnu_aktCalc placed before
        ' the part text.
        CommandNames(18) = "GALBEDORCommand 19" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_prodata") & "\" & lang.getText("mnu_aktCalc") & "\" & lang.getText("mnu_pStirn1") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & " " & lang.getText("mnu_pStirn1") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & lang.getText("mnu_pStirn1")

        CommandNames(19) = "GALBEDORCommand 20" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_prodata") & "\" & lang.getText("mnu_aktCalc") & "\" & lang.getText("mnu_pStirn2") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & " " & lang.getText("mnu_pStirn2") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & lang.getText("mnu_pStirn2")

        CommandNames(20) = "GALBEDORCommand 21" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_prodata") & "\" & lang.getText("mnu_aktCalc") & "\" & lang.getText("mnu_pStirn3") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & " " & lang.getText("mnu_pStirn3") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_prodata") & lang.getText("mnu_pStirn3")


        CommandNames(24) = "GALBEDORCommand 25" & Chr(10) & lang.getText("mnu_settings") & "\" & lang.getText("mnu_user") & Chr(10) & lang.getText("mnu_settings") & " " & lang.getText("mnu_user") & Chr(10) & lang.getText("mnu_settings") & " " & lang.getText("mnu_user")


        CommandNames(25) = "GALBEDORCommand 26" & Chr(10) & lang.getText("mnu_settings") & "\" & lang.getText("mnu_lang") & "\" & lang.getText("mnu_langD") & Chr(10) & lang.getText("mnu_lang") & " " & lang.getText("mnu_langD") & Chr(10) & lang.getText("mnu_lang") & " " & lang.getText("mnu_langD")


        CommandNames(26) = "GALBEDORCommand 27" & Chr(10) & lang.getText("mnu_settings") & "\" & lang.getText("mnu_lang") & "\" & lang.getText("mnu_langE") & Chr(10) & lang.getText("mnu_lang") & " " & lang.getText("mnu_langE") & Chr(10) & lang.getText("mnu_lang") & " " & lang.getText("mnu_langE")


        CommandNames(27) = "GALBEDORCommand 28" & Chr(10) & lang.getText("mnu_help") & "\" & lang.getText("mnu_SKNG") & Chr(10) & lang.getText("mnu_help") & " " & lang.getText("mnu_SKNG") & Chr(10) & lang.getText("mnu_help") & " " & lang.getText("mnu_SKNG")


        CommandNames(28) = "GALBEDORCommand 29" & Chr(10) & lang.getText("mnu_help") & "\" & lang.getText("mnu_helponline") & Chr(10) & lang.getText("mnu_help") & " " & lang.getText("mnu_helponline") & Chr(10) & lang.getText("mnu_help") & " " & lang.getText("mnu_helponline")

        CommandNames(29) = "GALBEDORCommand 30" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_gear") & "\" & lang.getText("mnu_PlanetaryGearTrain") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_PlanetaryGearTrain") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_PlanetaryGearTrain")

        CommandNames(30) = "GALBEDORCommand 31" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_Verbindungen") & "\" & lang.getText("mnu_Kerbverzahnung") & "\" & lang.getText("mnu_Kerb_Welle") & Chr(10) & lang.getText("mnu_neues Teil") & "  " & lang.getText("mnu_Kerbverzahnung") & " " & lang.getText("mnu_Kerb_Welle") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_Kerbverzahnung") & " " & lang.getText("mnu_Kerb_Welle")

        CommandNames(31) = "GALBEDORCommand 32" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_Verbindungen") & "\" & lang.getText("mnu_Kerbverzahnung") & "\" & lang.getText("mnu_Kerb_Nabe") & Chr(10) & lang.getText("mnu_neues Teil") & "  " & lang.getText("mnu_Kerbverzahnung") & " " & lang.getText("mnu_Kerb_Nabe") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_Kerbverzahnung") & " " & lang.getText("mnu_Kerb_Nabe")

        CommandNames(32) = "GALBEDORCommand 33" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_Verbindungen") & "\" & lang.getText("mnu_Profilwelle") & "\" & lang.getText("mnu_Profil_Welle") & Chr(10) & lang.getText("mnu_neues Teil") & "  " & lang.getText("mnu_Profilwelle") & " " & lang.getText("mnu_Profil_Welle") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_Profilwelle") & " " & lang.getText("mnu_Profil_Welle")

        CommandNames(33) = "GALBEDORCommand 34" & Chr(10) & lang.getText("mnu_neues Teil") & "\" & lang.getText("mnu_Verbindungen") & "\" & lang.getText("mnu_Profilwelle") & "\" & lang.getText("mnu_Profil_Nabe") & Chr(10) & lang.getText("mnu_neues Teil") & "  " & lang.getText("mnu_Profilwelle") & " " & lang.getText("mnu_Profil_Nabe") & Chr(10) & lang.getText("mnu_neues Teil") & " " & lang.getText("mnu_Profilwelle") & " " & lang.getText("mnu_Profil_Nabe")

        CommandNames(34) = "GALBEDORCommand 35" & Chr(10) & lang.getText("mnu_berechnung") & "\" & lang.getText("mnu_shaft_hub") & "\" & lang.getText("mnu_Pinbolt") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Pinbolt") & Chr(10) & lang.getText("mnu_berechnung") & " " & lang.getText("mnu_Pinbolt")


        ' thats the trick i need to add this code for doing anything
        Dim i As Short

        ' SetAddInInfo is told UBound(CommandNames) + 1 = 35 commands, so CommandIDs must be
        ' filled for every index of CommandNames. IDs run 1 to 35, so "GALBEDORCommand n" at index
        ' n-1 gets ID n, for example index 34 gets 35.
        For i = 0 To UBound(CommandNames)
            CommandIDs(i) = i + 1
        Next

    End Sub

#End Region

End Class

End Namespace
