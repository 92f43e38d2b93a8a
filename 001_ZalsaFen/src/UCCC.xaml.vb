' Component and cladding panel built from one ClsCCSettings. It holds a settings input and a grid
' for the active entries, and it refreshes the grid's data only while the C&C tab is selected.
Imports ZalsaDex

<Serializable>
Public Class UCCC
    Private ReadOnly CCSettings As ClsCCSettings
    Private CCUC As UCUserInputDG
    Public Sub New(_CCSettings As ClsCCSettings)
        InitializeComponent()
        CCSettings = _CCSettings

        UCSettings.Children.Add(New UCUserInput(CCSettings, "Parameters", "Description", "Value", "Units", True, True, True, True, 10))
        CCUC = New UCUserInputDG(CCSettings.ActiveCC, False, True, False)
        UCList.Children.Add(CCUC)
    End Sub

    Public Sub UpdateCC()
        If MainMenuGlobal.MainWindowMaster.TabCC.IsSelected Then CCUC.UpdateDataContext(CCSettings?.ActiveCC)
    End Sub
End Class
