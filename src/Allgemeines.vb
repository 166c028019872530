Option Strict Off
Option Explicit On

''' <summary>
''' Settings and state shared by the add-in, XML.vb and ClGear.vb: the configuration that IniXML reads,
''' the user's account, the loaded translation and the current calculation file.
''' </summary>
Module Allgemeines

    ' configuration file eAssistantXML.xml and its mainParameters
    Public objINIXML As XmlDocument
    Public domain As String
    Public register As String
    Public eassistanthelp As String
    Public nodecimalplaces As Integer
    ' smallest distance in mm between two contour points that are kept apart
    Public accuracy As Double

    ' active language key (D, E), its langtype and the web pages' base path in that language
    Public activeLang As String
    Public languagePath As String
    Public langtype As String
    Public basePath As String
    Public lang As ClLanguage
    Public msgboxHeadline As String

    ' account of the web calculation
    Public user As String
    Public password As String
    Public earegistered As Boolean

    ' current calculation (SavedData) and whether checksum has already told the user of a wrong file
    Public calcfile As String = ""
    Public fileError As Boolean

    ''' <summary>
    ''' Loads the translation file of the langtype (lang_de.xml, lang_en.xml) that lies beside the DLL.
    ''' </summary>
    Sub InitLang(ByRef langtype As String)
        lang = New ClLanguage(My.Application.Info.DirectoryPath + "\" + "lang_" + langtype + ".xml")
    End Sub

    ''' <summary>
    ''' Turns a decimal comma into a point, so that Val reads "2,5" as 2.5.
    ''' </summary>
    Function testdezimal(ByRef value As String) As String
        testdezimal = Replace(value, ",", ".")
    End Function

    Function GetEnvironmentVar(ByRef name As String) As String
        GetEnvironmentVar = Environ(name)
    End Function

    ''' <summary>
    ''' Opens the URL in the browser, started the Windows way as explorer.exe with the URL. The flag is taken
    ''' in the callers' form; starting the browser needs nothing from it.
    ''' </summary>
    Sub OpenURL(ByRef URL As String, ByRef flag As Boolean)
        Process.Start("explorer.exe", Chr(34) + URL + Chr(34))
    End Sub

End Module
