Option Strict Off
Option Explicit On
Imports System.Xml

Module XML

    ''' <summary>
    ''' Looks up the attribute named by modulname on the first calculation element of the settings
    ''' document and appends its text to basePath, so IniXML must already have filled objINIXML and
    ''' basePath. Because of On Error Resume Next, a missing element or attribute makes the
    ''' assignment fail silently and the function returns Nothing.
    ''' </summary>
    Function GetCallPathFree(ByRef modulname As String) As String

        Dim tmpNodes As XmlNodeList

        On Error Resume Next

        tmpNodes = objINIXML.GetElementsByTagName("calculation")
        GetCallPathFree = basePath + tmpNodes.Item(0).Attributes.GetNamedItem(modulname).Value

    End Function


    ''' <summary>
    ''' Builds the address of the project manager page for a calculation module, with the stored
    ''' credentials as query parameters. When user or password is empty, no address is built: the
    ''' user is asked whether to register, the register page is optionally opened, and the result is
    ''' Nothing either way.
    ''' </summary>
    Function GetCallPathModul(ByRef modulname As String, Optional ByRef DatFileName As String = "") As String

        GetCallPathModul = Nothing
        Dim tmpNodes As XmlNodeList
        Dim modul As String
        Dim msgboxtext As String

        'überprüfung, ob schon mal registriert wurde

        If user = "" Or password = "" Then

            ' The prompt is made of three localized lines joined with line breaks.
            msgboxtext = lang.getText("msg_data_eassistant1") + vbNewLine + lang.getText("msg_data_eassistant2") + vbNewLine + lang.getText("msg_data_eassistant3")
            If MsgBox(msgboxtext, MsgBoxStyle.YesNo + MsgBoxStyle.Question, lang.getText("msg_test_eassistant")) = MsgBoxResult.Yes Then
                ' earegistered is True only while OpenURL runs for the register page and is reset
                ' right after it.
                earegistered = True
                OpenURL(register, False)
                earegistered = False
                Exit Function
            End If

            Exit Function

        End If

        ' From here on earegistered stays True, even if the lookup below fails and jumps to L0
        ' with a result of Nothing.
        earegistered = True

        On Error GoTo L0

        tmpNodes = objINIXML.GetElementsByTagName("calculation")
        ' modulname must name an attribute of the first calculation element; if it is missing,
        ' reading Value raises and control jumps to L0.
        modul = tmpNodes.Item(0).Attributes.GetNamedItem(modulname).Value

        ' The two branches differ only in the trailing localFile parameter. An empty DatFileName
        ' leaves that parameter out; otherwise the path is percent-escaped, so spaces and
        ' backslashes in it become escape sequences.
        If DatFileName = "" Then
            GetCallPathModul = basePath + "AppletProjectManager.html?AGBAkzeptiert=true&userName=" + Uri.EscapeDataString(user) + "&password=" + Uri.EscapeDataString(password) + "&modulName=" + modul
        Else
            GetCallPathModul = basePath + "AppletProjectManager.html?AGBAkzeptiert=true&userName=" + Uri.EscapeDataString(user) + "&password=" + Uri.EscapeDataString(password) + "&modulName=" + modul + "&localFile=" + Uri.EscapeDataString(DatFileName)
        End If

L0:

    End Function


    ''' <summary>
    ''' Loads the settings XML that sits beside the executable into objINIXML and copies its values
    ''' into module-wide variables. The other functions in this module read those variables. It
    ''' returns True only when the file exists and every read succeeds; a missing file gives False
    ''' and leaves the globals untouched. There is no error handler, so a missing mainParameters or
    ''' language attribute raises to the caller.
    ''' </summary>
    Function IniXML() As Boolean

        Dim langnode As XmlNodeList
        Dim filenameXML As String
        Dim tmpAccuracy As XmlNode

        filenameXML = My.Application.Info.DirectoryPath + "\" + "eAssistantXML.xml"

        If Dir(filenameXML) <> "" Then

            objINIXML = New XmlDocument()
            objINIXML.Load(filenameXML)

            langnode = objINIXML.GetElementsByTagName("mainParameters")

            domain = langnode.Item(0).Attributes.GetNamedItem("domain").Value
            register = langnode.Item(0).Attributes.GetNamedItem("register").Value
            eassistanthelp = langnode.Item(0).Attributes.GetNamedItem("eassistanthelp").Value
            nodecimalplaces = langnode.Item(0).Attributes.GetNamedItem("nodecimalplaces").Value

            tmpAccuracy = langnode.Item(0).Attributes.GetNamedItem("accuracy")
            ' accuracy defaults to 0.01 and is replaced only by a larger value. "0.5" gives 0.5,
            ' while "0.001", "0", or non-numeric text (which Val turns into 0) keep 0.01.
            accuracy = 0.01
            If Not tmpAccuracy Is Nothing Then
                If Val(tmpAccuracy.Value) > 0.01 Then
                    accuracy = Val(tmpAccuracy.Value)
                End If
            End If

            ' Forces a trailing slash so that domain + languagePath forms a path without a missing
            ' separator.
            If Right(domain, 1) <> "/" Then domain = domain + "/"

            langnode = objINIXML.GetElementsByTagName("language")
            ' The active attribute holds the name of another attribute on the same element, and
            ' that attribute holds the language path. For example, active="de" makes the next line
            ' read the attribute de.
            activeLang = langnode.Item(0).Attributes.GetNamedItem("active").Value
            languagePath = langnode.Item(0).Attributes.GetNamedItem(activeLang).Value
            ' langtype keeps the path as written, before the slash is added below.
            langtype = languagePath

            If Right(languagePath, 1) <> "/" Then languagePath = languagePath + "/"
            ' basePath is the prefix that GetCallPathFree and GetCallPathModul prepend to every
            ' page name.
            basePath = domain + languagePath

            langnode = objINIXML.GetElementsByTagName("user")
            ' The user element is optional; without it, user and password keep whatever they held
            ' before, and empty values trigger the registration prompt in GetCallPathModul.
            If Not langnode(0) Is Nothing Then
                user = langnode.Item(0).Attributes.GetNamedItem("username").Value
                password = langnode.Item(0).Attributes.GetNamedItem("password").Value

            End If

            IniXML = True

        End If


    End Function

    ''' <summary>
    ''' Sets the session credentials and, when permanent is True, also stores them in the settings
    ''' file. The two assignments run before the error handler is armed, so the new credentials take
    ''' effect for the session even if saving fails afterwards. The result is False only when the
    ''' permanent branch raises.
    ''' </summary>
    Function SetUserData(ByRef usr As String, ByRef pw As String, ByRef permanent As Boolean) As Boolean


        Dim rootElem As XmlNode
        Dim langnode As XmlNodeList
        Dim usrnode As XmlElement

        SetUserData = False


        user = usr
        password = pw

        On Error GoTo L0

        If permanent Then

            rootElem = objINIXML.DocumentElement
            langnode = objINIXML.GetElementsByTagName("user")
            ' Only the first existing user element is removed before a new one is added, so a file
            ' holding at most one user element still holds exactly one afterwards.
            If Not langnode(0) Is Nothing Then
                langnode(0).ParentNode.RemoveChild(langnode(0))
            End If

            usrnode = objINIXML.CreateElement("user")
            usrnode.SetAttribute("username", usr)
            usrnode.SetAttribute("password", pw)

            ' The new user element becomes the last child of the root, which is where IniXML later
            ' finds it by tag name.
            rootElem.AppendChild(usrnode)

            objINIXML.Save(My.Application.Info.DirectoryPath + "\" + "eAssistantXML.xml")

        End If

        SetUserData = True

        Exit Function

L0:

    End Function

    ''' <summary>
    ''' Switches the active language in the settings file and rebuilds languagePath and basePath
    ''' from the path stored under that language's attribute. It relies on domain having been set by
    ''' IniXML. If langStr names no attribute, reading Value raises, control jumps to L0, and the
    ''' result is False.
    ''' </summary>
    Function SetLanguage(ByRef langStr As String) As Boolean


        Dim langnode As XmlNodeList
        Dim langElem As XmlElement

        SetLanguage = False

        On Error GoTo L0

        langnode = objINIXML.GetElementsByTagName("language")
        langElem = langnode.Item(0)
        langElem.SetAttribute("active", langStr)
        langtype = langElem.Attributes.GetNamedItem(langStr).Value

        languagePath = langtype
        If Right(languagePath, 1) <> "/" Then languagePath = languagePath + "/"
        basePath = domain + languagePath

        objINIXML.Save(My.Application.Info.DirectoryPath + "\" + "eAssistantXML.xml")

        SetLanguage = True

        Exit Function

L0:

    End Function

    ''' <summary>
    ''' Both parameters are untyped and bound late under Option Strict Off. The document is returned
    ''' only when the file exists, parses, and its first Calculation element has a type equal to
    ''' calctype; every other outcome, including parse errors, returns Nothing.
    ''' </summary>
    Function LoadXML(ByRef filename, ByRef calctype) As XmlDocument

        LoadXML = Nothing

        On Error GoTo L0

        Dim document As New XmlDocument()
        Dim calc As XmlNodeList

        If Dir(filename) <> "" Then

            ' With no resolver, external DTDs and entities referenced by the file are not fetched
            ' while loading.
            document.XmlResolver = Nothing
            document.Load(filename)

            calc = document.GetElementsByTagName("Calculation")

            ' GetElementsByTagName returns an empty list rather than Nothing, so a file without a
            ' Calculation element makes Item(0) Nothing; the attribute access then raises and ends
            ' at L0.
            If Not calc Is Nothing Then

                If calctype = calc.Item(0).Attributes.GetNamedItem("type").Value Then

                    LoadXML = document

                End If

            End If
        End If

L0:

    End Function

    ''' <summary>
    ''' Takes calculation XML as text and, if its type matches calctype, writes it to a fixed file
    ''' in the temp folder and returns that path; otherwise it returns "". The text "---" means
    ''' there is no data. There is no error handler, so malformed XML raises to the caller.
    ''' </summary>
    Function SavedData(ByRef xmlStr As String, ByRef calctype As String, Optional ByRef hstype As Short = 0) As String

        Dim calc As XmlNodeList
        Dim doc As XmlDocument
        Dim geo As XmlNode
        Dim tmphstype As Short

        SavedData = ""

        doc = New XmlDocument
        doc.XmlResolver = Nothing

        If xmlStr = "---" Then
            doc = Nothing
        Else
            doc.LoadXml(xmlStr)
        End If

        If Not doc Is Nothing Then

            calc = doc.GetElementsByTagName("Calculation")

            If Not calc.Item(0) Is Nothing Then

                If calctype = calc.Item(0).Attributes.GetNamedItem("type").Value Then

                    ' For HSJoint, the geometry typ must also equal hstype. When no geometry
                    ' element exists this check is skipped and the document is still saved.
                    If calctype = "HSJoint" Then

                        calc = doc.GetElementsByTagName("geometry")

                        If Not calc.Item(0) Is Nothing Then

                            geo = calc.Item(0)

                            ' The string from getAttrValue is converted to Short implicitly under
                            ' Option Strict Off, so non-numeric text raises here.
                            tmphstype = getAttrValue(geo, "typ")

                            If Not tmphstype = hstype Then
                                Exit Function
                            End If

                        End If

                    End If
                    Dim TempDir As String
                    ' The folder is chosen in order TEMP, then TMP, then a fixed folder. The file
                    ' name never changes, so each call overwrites the previous output.
                    TempDir = GetEnvironmentVar("temp")
                    If TempDir = "" Then TempDir = GetEnvironmentVar("tmp")
                    If TempDir = "" Then TempDir = "C:\eAssistant_temp"
                    SavedData = TempDir & "\eAssistantCAD.xml"
                    doc.Save(SavedData)
                End If
            End If
        End If

    End Function


    ''' <summary>
    ''' Raises a NullReferenceException when the node lacks the named attribute, because
    ''' GetNamedItem then returns Nothing.
    ''' </summary>
    Function getAttrValue(ByRef node As XmlNode, ByRef name As String) As String

        getAttrValue = node.Attributes.GetNamedItem(name).Value

    End Function

    ''' <summary>
    ''' The raw text passes through testdezimal before Val. Val reads digits up to the first
    ''' character it cannot parse and yields 0 when no number starts the text.
    ''' </summary>
    Function getAttrValuedbl(ByRef node As XmlNode, ByRef name As String) As Double

        getAttrValuedbl = Val(testdezimal(node.Attributes.GetNamedItem(name).Value))

    End Function


    ''' <summary>
    ''' Checks a calculation file against the id stored in its userInfo element. It sums the
    ''' truncated integer parts of selected attributes for the given typ and adds a value taken from
    ''' the userInfo datum. It squares that sum, subtracts the square from the id, and returns True
    ''' only if the difference hits one of two stepped number sequences. A typ that matches no Case
    ''' contributes only the datum part. A file whose type differs from typ shows a message, sets
    ''' fileError, and returns False. Any raised error shows its description and returns False.
    ''' </summary>
    Function checksum(ByRef typ As String) As Boolean

        Dim posk As Short

        Dim possum As Long
        Dim count As Long

        Dim dc As String
        Dim prodid As Long
        Dim value As Double
        Dim poskl As Short
        Dim poskShaft As XmlNodeList
        Dim gear As XmlNodeList
        Dim userinf As XmlNodeList
        Dim i As Short

        Dim doc As New XmlDocument()

        checksum = False

        ' possum is a Long, and the squaring further down can overflow for very large sums, which
        ' raises and ends at L0.
        possum = 0

        On Error GoTo L0

        doc.XmlResolver = Nothing
        doc.Load(calcfile)

        Select Case typ
            Case "Gear"

                gear = doc.GetElementsByTagName("Calculation")

                If gear(0).Attributes.GetNamedItem("type").Value = "GearPair" Then

                    gear = doc.GetElementsByTagName("Geometrie")

                    ' Exactly the first two Geometrie elements are read. Fix truncates toward
                    ' zero, so an m of 2.75 adds 2 and -1.5 adds -1.
                    For poskl = 0 To 2 - 1

                        ' z goes straight to Convert.ToInt32 without Val, so it must be integer
                        ' text; "20.0" raises.
                        possum = possum + Convert.ToInt32(gear.Item(poskl).Attributes.GetNamedItem("z").Value)
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("m").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("b").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("d_a").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("d").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("A_dae").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("beta").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("alpha_n").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("d_Ff").Value)
                        possum = possum + Convert.ToInt32(Fix(value))

                    Next poskl

                    gear = doc.GetElementsByTagName("Messkoerper")

                    For poskl = 0 To 2 - 1
                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("D_M").Value)
                        possum = possum + Convert.ToInt32(Fix(value))

                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("M_dK").Value)
                        possum = possum + Convert.ToInt32(Fix(value))

                        value = Val(gear.Item(poskl).Attributes.GetNamedItem("M_dR").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                    Next poskl

                    gear = doc.GetElementsByTagName("GearPair")
                    value = Val(gear.Item(0).Attributes.GetNamedItem("a_d").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(gear.Item(0).Attributes.GetNamedItem("a").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    ' Scaling by 1000 before truncating keeps three decimals, so 1.6543 adds 1654.
                    value = Val(gear.Item(0).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                    possum = possum + Convert.ToInt32(Fix(value))

                    ' Stufenzahnrad ausgenommen !!!

                    'Drehmomentrichtung ausgenommen !!!

                Else
                    MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If

            Case "Shaft"

                poskShaft = doc.GetElementsByTagName("Calculation")

                If poskShaft.Item(0).Attributes.GetNamedItem("type").Value = "Shaft" Then

                    poskShaft = doc.GetElementsByTagName("Segment")

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("length").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("diameter_1").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("diameter_2").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    poskShaft = doc.GetElementsByTagName("Material")

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("Density").Value)

                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("DINYieldStress").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("DINsig_bW").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("ShearModulus").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    poskShaft = doc.GetElementsByTagName("Calculations")


                    ' posk has not been assigned in this branch, so it is still 0 and this reads
                    ' the first Calculations element, like the line below.
                    possum = possum + Convert.ToInt32(poskShaft.Item(posk).Attributes.GetNamedItem("stressType").Value)
                    value = Val(poskShaft.Item(0).Attributes.GetNamedItem("maxLoadFactorT").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    possum = possum + Convert.ToInt32(poskShaft.Item(posk).Attributes.GetNamedItem("nextID").Value)

                Else
                    MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "HSJoint"

                gear = doc.GetElementsByTagName("Calculation")

                If gear.Item(0).Attributes.GetNamedItem("type").Value = "HSJoint" Then

                    gear = doc.GetElementsByTagName("geometry")
                    value = Val(gear.Item(0).Attributes.GetNamedItem("K_A").Value)
                    possum = possum + Convert.ToInt32(Fix(value))
                    value = Val(gear.Item(0).Attributes.GetNamedItem("ltr").Value)
                    possum = possum + Convert.ToInt32(Fix(value))
                    value = Val(gear.Item(0).Attributes.GetNamedItem("D2").Value)
                    possum = possum + Convert.ToInt32(Fix(value))
                    value = Val(gear.Item(0).Attributes.GetNamedItem("a0").Value)
                    possum = possum + Convert.ToInt32(Fix(value))
                    value = Val(gear.Item(0).Attributes.GetNamedItem("g_d1").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    ' The loop reads the elements named material1 and material2, one per
                    ' iteration.
                    For poskl = 1 To 2

                        gear = doc.GetElementsByTagName("material" + CStr(poskl))
                        value = Val(gear.Item(0).Attributes.GetNamedItem("f_H").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(0).Attributes.GetNamedItem("f_S").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        value = Val(gear.Item(0).Attributes.GetNamedItem("R").Value)
                        possum = possum + Convert.ToInt32(Fix(value))
                        possum = possum + Convert.ToInt32(gear.Item(0).Attributes.GetNamedItem("ID").Value)

                    Next

                    gear = doc.GetElementsByTagName("Journal")

                    ' Each attribute is scaled before truncation: T_eq is divided by 100, T_nenn
                    ' and p_2eq by 10, and S_1eq is multiplied by 100. For example, a T_eq of
                    ' 12345 adds 123, and an S_1eq of 1.237 adds 123.
                    value = Val(gear.Item(0).Attributes.GetNamedItem("T_eq").Value)
                    value = value / 100
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(gear.Item(0).Attributes.GetNamedItem("T_nenn").Value)
                    value = value / 10
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(gear.Item(0).Attributes.GetNamedItem("d").Value)
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(gear.Item(0).Attributes.GetNamedItem("p_2eq").Value)
                    value = value / 10
                    possum = possum + Convert.ToInt32(Fix(value))

                    value = Val(gear.Item(0).Attributes.GetNamedItem("S_1eq").Value)
                    possum = possum + Convert.ToInt32(Fix(value * 100))


                Else
                    MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


            Case "PlanetaryGearTrain"

                gear = doc.GetElementsByTagName("Calculation")

                If gear.Item(0).Attributes.GetNamedItem("type").Value = "PlanetaryGearTrain" Then

                    gear = doc.GetElementsByTagName("Geometrie")

                    For posk = 0 To gear.Count - 1

                        ' Only Geometrie elements whose parent has nr 0 or 1 count. Under Option
                        ' Strict Off the attribute text is compared numerically, so "0" and "1"
                        ' match.
                        If gear(posk).ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or gear(posk).ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            possum = possum + Convert.ToInt32(gear.Item(posk).Attributes.GetNamedItem("z").Value)
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("m").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("b").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("d_a").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("d").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("A_dae").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("beta").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("alpha_n").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("d_Ff").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                        End If

                    Next posk


                    gear = doc.GetElementsByTagName("Messkoerper")

                    For posk = 0 To gear.Count - 1

                        ' Messkoerper elements sit two levels below the element that carries nr,
                        ' hence the double ParentNode.
                        If gear(posk).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 0 Or gear(posk).ParentNode.ParentNode.Attributes.GetNamedItem("nr").Value = 1 Then
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("D_M").Value)
                            possum = possum + Convert.ToInt32(Fix(value))

                            value = Val(gear.Item(posk).Attributes.GetNamedItem("M_dK").Value)
                            possum = possum + Convert.ToInt32(Fix(value))

                            value = Val(gear.Item(posk).Attributes.GetNamedItem("M_dR").Value)
                            possum = possum + Convert.ToInt32(Fix(value))
                        End If

                    Next posk

                    gear = doc.GetElementsByTagName("GearPair")

                    For posk = 0 To gear.Count - 1

                        ' Only gear pairs marked "Sun - Planet" contribute.
                        If gear.Item(posk).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            value = Val(gear.Item(posk).Attributes.GetNamedItem("a_d").Value)
                            possum = possum + Convert.ToInt32(Fix(value))

                            value = Val(gear.Item(posk).Attributes.GetNamedItem("a").Value)
                            possum = possum + Convert.ToInt32(Fix(value))

                            value = Val(gear.Item(posk).Attributes.GetNamedItem("epsilon_alpha").Value) * 1000
                            possum = possum + Convert.ToInt32(Fix(value))
                        End If

                    Next posk

                Else
                    MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
                    fileError = True
                    Exit Function
                End If


        End Select

        userinf = doc.GetElementsByTagName("userInfo")

        ' The datum is reduced to what follows its first "-", minus one extra character, and then
        ' split at the first ":". Tracing "ab-c07:45": the dash at index 2 removes four
        ' characters, leaving "07:45". The part after the colon adds 45 and the part before adds 7
        ' × 100, for a total of 745. Without any "-", nothing is added.
        dc = userinf(0).Attributes.GetNamedItem("datum").Value

        For posk = 0 To dc.Length - 1
            If dc(posk) = "-" Then
                dc = dc.Remove(0, posk + 2)
                ' The inner loop goes up to dc.Length inclusive, so if no colon follows, indexing
                ' dc(dc.Length) raises and ends at L0 with the error message.
                For poskl = 0 To dc.Length
                    If dc(poskl) = ":" Then
                        possum = possum + Convert.ToInt32(dc.Remove(0, poskl + 1))
                        possum = possum + Convert.ToInt32(dc.Remove(poskl, dc.Length - poskl)) * 100
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        possum = possum * possum

        userinf = doc.GetElementsByTagName("userInfo")

        ' A file without an id attribute returns False without showing a message.
        If userinf(0).Attributes.GetNamedItem("id") Is Nothing Then Exit Function
        prodid = Convert.ToInt64(userinf(0).Attributes.GetNamedItem("id").Value)

        possum = prodid - possum

        ' When possum is at most 5016, the loop does not run and only 5016 itself matches.
        ' Otherwise count steps through 228 × 22 = 5016, 228 × 23 = 5244, and so on, stopping at
        ' the first value at least possum, or after 228 × 99 = 22572. For example, possum 5244
        ' stops at i = 23 with an exact hit.
        count = 5016
        i = 22
        Do Until possum <= count Or i > 99
            count = 228 * i
            i = i + 1
        Loop
        If count = possum Then checksum = True

        ' The second sequence uses multiples of 7777, from 7777 up to 7777 × 99 = 769923. It never
        ' resets a True from the first sequence, so a hit in either one passes.
        count = 7777
        i = 1
        Do Until possum <= count Or i > 99
            count = 7777 * i
            i = i + 1
        Loop
        If count = possum Then checksum = True


        Exit Function

L0:

        MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)

    End Function

    ''' <summary>
    ''' Loads calcfile and returns the type attribute of its first Calculation element. A load
    ''' failure, or a file without that element, raises to L0, shows the error description, and
    ''' returns "".
    ''' </summary>
    Function GetCalcType() As String

        Dim nodes As XmlNodeList
        Dim doc As XmlDocument = Nothing
        GetCalcType = ""

        On Error GoTo L0

        doc = New XmlDocument()
        doc.XmlResolver = Nothing
        doc.Load(calcfile)

        ' doc was just created with New, so this test always passes; the real failure cases reach
        ' L0 through raised errors.
        If Not doc Is Nothing Then


            nodes = doc.GetElementsByTagName("Calculation")

            If Not nodes Is Nothing Then
                GetCalcType = nodes.Item(0).Attributes.GetNamedItem("type").Value
            End If

        End If


        Exit Function
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
    End Function
End Module
