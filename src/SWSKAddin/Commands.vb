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
