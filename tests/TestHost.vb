Imports System.Reflection
Imports DaldeTro.SWSKAddin

''' <summary>
''' Answers the message boxes and dialogs that the add-in opens during a test: a WinForms timer on the
''' test's thread ticks inside their modal loop, records each one's text (a message box's text, else the
''' caption) and hands the form to the answer, OK by default.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly answer As Action(Of Form)
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal answer As Action(Of Form) = Nothing)
        Me.answer = If(answer, Sub(f) f.DialogResult = DialogResult.OK)
        timer.Start()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Visible AndAlso answered.Add(f) Then
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texts.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                answer(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

''' <summary>
''' The host's side, as the example does it, and the configuration beside the DLL, put back after each test.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Public Const CATID_Part As String = "{26618396-09D6-11d1-BA07-080036230602}"
    Protected ReadOnly ConfigFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DaldeTroSE).Assembly.Location), "eAssistantXML.xml")
    Private ReadOnly originalConfig As String = IO.File.ReadAllText(ConfigFile)

    Protected App As SolidEdgeFramework.Application

    Protected Function Connect(Optional ByVal version As String = "102.00") As SolidEdgeFramework.AddIn
        Dim addin As New SolidEdgeFramework.AddIn()
        Dim daldetro As New DaldeTroSE()
        App = New SolidEdgeFramework.Application With {.Version = version}
        daldetro.OnConnection(App, SolidEdgeFramework.SeConnectMode.seConnectAtStartup, addin)
        daldetro.OnConnectToEnvironment(CATID_Part, Nothing, True)
        Return addin
    End Function

    Protected Shared Sub Click(ByVal addin As SolidEdgeFramework.AddIn, ByVal CommandID As Integer)
        CType(addin.AddInEvents, SolidEdgeFramework.AddInEventsSource).Command(CommandID)
    End Sub

    Private Shared ReadOnly browserLog As String = SetUpBrowser()

    ''' <summary>
    ''' Puts a browser on PATH, in place of stubs/explorer.exe, that writes the URL it is given into a file.
    ''' </summary>
    Private Shared Function SetUpBrowser() As String
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "daldetro-browser")).FullName
        Dim log As String = IO.Path.Combine(folder, "url")
        IO.File.WriteAllText(IO.Path.Combine(folder, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & log & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(folder, "explorer.exe")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Return log
    End Function

    ''' <summary>
    ''' The URL that the browser is started with while the action runs, Nothing when none within five seconds.
    ''' </summary>
    Protected Shared Function BrowserGets(ByVal action As Action) As String
        IO.File.Delete(browserLog)
        action()
        For i As Integer = 1 To 100
            If IO.File.Exists(browserLog) AndAlso IO.File.ReadAllText(browserLog) <> "" Then Return IO.File.ReadAllText(browserLog).Trim()
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Answers a file dialog with the file (typed into its file name box, then Open), a message box with OK.
    ''' </summary>
    Protected Shared Function Picking(ByVal file As String) As Action(Of Form)
        Return Sub(f)
                   Dim name As ComboBox = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                   If name Is Nothing Then
                       f.DialogResult = DialogResult.OK
                   Else
                       name.Text = file
                       f.AcceptButton.PerformClick()
                   End If
               End Sub
    End Function

    Protected Shared Function Sample(ByVal name As String) As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(HostTest).Assembly.Location), "data", name)
    End Function

    Protected Sub SetConfig(ByVal find As String, ByVal replacement As String)
        IO.File.WriteAllText(ConfigFile, IO.File.ReadAllText(ConfigFile).Replace(find, replacement))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.WriteAllText(ConfigFile, originalConfig)
    End Sub
End Class
