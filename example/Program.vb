Imports DaldeTro.SWSKAddin
Imports Microsoft.Win32

''' <summary>
''' Host example: does Solid Edge's part and no more. It creates the application and add-in objects,
''' connects the add-in to an environment, lists the commands it registered and raises the commands
''' a user clicks.
'''   Example (part | assembly | draft) [version [command id ...]]
'''   Example register | unregister
''' </summary>
Module Program

    ''' <summary>
    ''' Without a first argument the host connects to the part environment of version 102; "Example
    ''' draft 110 3 5", for example, connects to the draft environment as version "110.00", lists
    ''' the commands and then raises commands 3 and 5 one after the other.
    ''' </summary>
    Sub Main(ByVal args() As String)
        ' The key is built from the Guid of the DaldeTroSE type, so register, unregister and the
        ' printout all use the same CLSID key.
        Dim clsid As String = "CLSID\{" & GetType(DaldeTroSE).GUID.ToString() & "}"
        If args.Length > 0 AndAlso args(0) = "register" Then
            DaldeTroSE.RegisterFunction(GetType(DaldeTroSE))
            ' PrintKey walks the whole subtree, so everything that RegisterFunction wrote below
            ' the CLSID key is printed; it needs the key to exist.
            PrintKey(Registry.ClassesRoot.OpenSubKey(clsid), "HKCR\" & clsid)
            Return
        ElseIf args.Length > 0 AndAlso args(0) = "unregister" Then
            DaldeTroSE.UnregisterFunction(GetType(DaldeTroSE))
            Console.WriteLine("HKCR\" & clsid & If(Registry.ClassesRoot.OpenSubKey(clsid) Is Nothing, " removed", " still there"))
            Return
        End If

        ' These map the environment names on the command line to Solid Edge environment category
        ' ids; any other first argument makes the lookup in OnConnectToEnvironment's call throw
        ' KeyNotFoundException.
        Dim environments As New Dictionary(Of String, String) From {
            {"part", "{26618396-09D6-11d1-BA07-080036230602}"},
            {"assembly", "{26618395-09D6-11d1-BA07-080036230602}"},
            {"draft", "{08244193-B78D-11d2-9216-00C04F79BE98}"}}
        Dim environment As String = If(args.Length > 0, args(0), "part")
        Dim app As New SolidEdgeFramework.Application()
        ' The version argument only gets ".00" appended, so "102" becomes "102.00"; the add-in
        ' tests show that a version above 102 is refused at connection.
        app.Version = If(args.Length > 1, args(1), "102") & ".00"
        Dim addin As New SolidEdgeFramework.AddIn()
        Dim daldetro As New DaldeTroSE()

        Console.WriteLine("Solid Edge " & app.Version & ": connecting the add-in")
        ' The calls come in the order the host makes them: connection first, which hands over the
        ' application and add-in objects, then the environment connection, which registers the
        ' commands.
        daldetro.OnConnection(app, SolidEdgeFramework.SeConnectMode.seConnectAtStartup, addin)
        daldetro.OnConnectToEnvironment(environments(environment), Nothing, True)
        Console.WriteLine("add-in: description " & Replace(addin.Description, vbLf, "") & ", GUI version " & addin.GuiVersion & ", visible " & addin.Visible)
        ' CommandNames stays Nothing until SetAddInInfo has run, as after a refused version.
        If addin.CommandNames Is Nothing Then
            Console.WriteLine("no commands registered")
        Else
            Console.WriteLine(addin.CommandNames.Length & " commands registered in the " & environment & " environment " & addin.EnvironmentCatID)
            For i As Integer = 0 To addin.CommandNames.Length - 1
                ' Each command name holds several parts separated by line feeds; they are joined
                ' with " | " so that every command prints on one line.
                Console.WriteLine(addin.CommandIDs(i) & vbTab & Replace(addin.CommandNames(i), vbLf, " | "))
            Next
        End If

        For i As Integer = 2 To args.Length - 1
            Console.WriteLine("command " & args(i))
            ' The count before the command lets Skip yield only the documents that this command
            ' added.
            Dim documents As Integer = app.Documents.Count
            ' AddInEvents is typed Object, so it is cast to the events class whose Command raises
            ' OnCommand; CInt throws on an argument that is not a number.
            CType(addin.AddInEvents, SolidEdgeFramework.AddInEventsSource).Command(CInt(args(i)))
            For Each doc As SolidEdgePart.PartDocument In app.Documents.Skip(documents)
                PrintPart(doc)
            Next
        Next

        Console.WriteLine("Solid Edge closes: disconnecting the add-in")
        Try
            daldetro.OnDisconnection(SolidEdgeFramework.SeDisconnectMode.seDisconnectAtShutdown)
        Catch ex As ArgumentException
            ' Marshal.ReleaseComObject takes real COM objects only, which a stand-in can't be.
            Console.WriteLine("OnDisconnection: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A feature with an angle of 0 is printed as an extrusion by its distance; any other as a
    ''' revolution by its angle.
    ''' </summary>
    Private Sub PrintPart(ByVal doc As SolidEdgePart.PartDocument)
        Console.WriteLine("new part:")
        For Each feature As SolidEdgePart.Model In doc.Models
            Console.WriteLine("  " & feature.Kind & If(feature.Angle = 0, ", distance " & feature.Distance & " m", ", angle " & feature.Angle & " rad"))
            For Each profile As SolidEdgePart.Profile In feature.Profiles
                ' Lines give their end points and circles their leftmost and rightmost points, so
                ' a circle at x 0 with radius 0.01 adds -0.01 and 0.01; a profile with neither
                ' lines nor circles makes Min throw.
                Dim xs As List(Of Double) = profile.Lines2d.SelectMany(Function(l) {l.X1, l.X2}).Concat(profile.Circles2d.SelectMany(Function(c) {c.X - c.Radius, c.X + c.Radius})).ToList()
                Dim ys As List(Of Double) = profile.Lines2d.SelectMany(Function(l) {l.Y1, l.Y2}).Concat(profile.Circles2d.SelectMany(Function(c) {c.Y - c.Radius, c.Y + c.Radius})).ToList()
                Console.WriteLine("    profile on base plane " & profile.Plane.Index & ": " & profile.Lines2d.Count & " lines, " &
                                  profile.Circles2d.Count & " circles (radius " & String.Join(", ", profile.Circles2d.Select(Function(c) c.Radius)) & " m), " &
                                  "x " & xs.Min() & " to " & xs.Max() & " m, y " & ys.Min() & " to " & ys.Max() & " m")
            Next
        Next
    End Sub

    Private Sub PrintKey(ByVal key As RegistryKey, ByVal name As String)
        Console.WriteLine(name)
        For Each value As String In key.GetValueNames()
            ' An empty value name is the key's default value.
            Console.WriteLine("    " & If(value = "", "(default)", value) & " = " & key.GetValue(value).ToString())
        Next
        For Each subKey As String In key.GetSubKeyNames()
            PrintKey(key.OpenSubKey(subKey), name & "\" & subKey)
        Next
    End Sub

End Module
