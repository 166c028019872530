Namespace SWSKAddin

''' <summary>
''' Holds the host references that DaldeTroSE sets in OnConnection, and answers the menu commands that
''' Solid Edge raises on the add-in's events object (ids as in DaldeTroSE.initcommands).
''' </summary>
Public Class Commands

    Public m_SEapp As SolidEdgeFramework.Application
    Public m_myAddIn As SolidEdgeFramework.AddIn
    Public WithEvents m_addinEvents As SolidEdgeFramework.DISEAddInEvents_Event

    Private Sub m_addinEvents_OnCommand(ByVal CommandID As Integer) Handles m_addinEvents.OnCommand

        Dim url As String

        Select Case CommandID
            Case 1 To 11, 30, 35
                ' web calculations, which need the user's account
                url = GetCallPathModul(CalcKey(CommandID))
                If url <> "" Then OpenURL(url, False)
            Case 12 To 14
                ' free calculations
                OpenURL(GetCallPathFree(CalcKey(CommandID)), False)
            Case 15 To 21, 31 To 34
                NewPartCommand(CommandID)
            Case 25
                Dim form As New FrmUser()
                If form.ShowDialog() = DialogResult.OK Then
                    SetUserData(form.txtUser.Text, form.txtPassword.Text, form.chkPermanent.Checked)
                End If
            Case 26, 27
                ' the menus take the language at the next environment connection, in initcommands
                If SetLanguage(IIf(CommandID = 26, "D", "E")) Then
                    InitLang(langtype)
                    msgboxHeadline = lang.getText("msg_headline")
                End If
            Case 28
                MsgBox(My.Application.Info.Title & " " & My.Application.Info.Version.ToString(), MsgBoxStyle.Information, msgboxHeadline)
            Case 29
                OpenURL(eassistanthelp, False)
        End Select

    End Sub

    ''' <summary>
    ''' Commands 15 to 21 and 31 to 34: the calculation picked in a file dialog (19 to 21: the current one)
    ''' becomes the current calculation when it has the part's type; after the check it is loaded and its
    ''' part built. Spur gears 1 and 2 come from a gear pair or a planetary gear train, spur gear 3 from a
    ''' planetary gear train only.
    ''' </summary>
    Private Sub NewPartCommand(ByVal CommandID As Integer)

        Dim types() As String = {"GearPair", "PlanetaryGearTrain"}
        Dim partnr As Short = 0
        Dim hstype As Short = 0
        Dim dialog As OpenFileDialog
        Dim picked As String = ""
        Dim text As String
        Dim calctype As String

        Select Case CommandID
            Case 15
                types = New String() {"Shaft"}
            Case 16, 17, 19, 20
                partnr = (CommandID - 16) Mod 3
            Case 18, 21
                types = New String() {"PlanetaryGearTrain"}
                partnr = 2
            Case 31 To 34
                ' 31/32 spline, 33/34 profile shaft; shaft, then hub
                types = New String() {"HSJoint"}
                hstype = (CommandID - 29) \ 2
                partnr = (CommandID - 31) Mod 2
        End Select

        If CommandID < 19 Or CommandID > 21 Then
            dialog = New OpenFileDialog()
            dialog.Filter = "XML (*.xml)|*.xml"
            If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            text = IO.File.ReadAllText(dialog.FileName)
            For Each calctype In types
                If picked = "" Then picked = SavedData(text, calctype, hstype)
            Next
            If picked = "" Then
                MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
                Exit Sub
            End If
            calcfile = picked
        ElseIf calcfile = "" Then
            MsgBox(lang.getText("msg_nocalc"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        calctype = GetCalcType()
        If Array.IndexOf(types, calctype) < 0 Then
            MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        fileError = False
        If Not checksum(IIf(calctype = "GearPair", "Gear", calctype)) Then
            If Not fileError Then MsgBox(lang.getText("msg_dataerror"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If

        Select Case calctype
            Case "Shaft"
                NewShaft(m_SEapp, LoadXML(calcfile, calctype))
            Case "HSJoint"
                NewJointPart(m_SEapp, LoadXML(calcfile, calctype), partnr)
            Case Else
                NewGear(m_SEapp, LoadXML(calcfile, calctype), partnr)
        End Select

    End Sub

    ''' <summary>
    ''' The attribute of the calculation node in eAssistantXML.xml that belongs to a calculation command,
    ''' named after the command's menu text key.
    ''' </summary>
    Private Function CalcKey(ByVal CommandID As Integer) As String
        Select Case CommandID
            Case 30
                Return "PlanetaryGearTrain"
            Case 35
                Return "Pinbolt"
        End Select
        Return Split("-,welle,roller,spurgear,pressfit,Passfeder,Zahnwelle,Kerbzahnwelle,Keilwelle,Druckfeder,Zugfeder,Timingbelt,Passungsberechnung,Wellendimensionierung,Haerteumrechnung", ",")(CommandID)
    End Function

End Class

End Namespace
