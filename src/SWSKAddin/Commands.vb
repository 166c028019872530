Namespace SWSKAddin

''' <summary>
''' Holds the host references that DaldeTroSE sets in OnConnection, and answers the menu commands that
''' Solid Edge raises on the add-in's events object.
''' </summary>
Public Class Commands

    Public m_SEapp As SolidEdgeFramework.Application
    Public m_myAddIn As SolidEdgeFramework.AddIn
    Public WithEvents m_addinEvents As SolidEdgeFramework.DISEAddInEvents_Event

End Class

End Namespace
