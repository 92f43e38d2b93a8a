' A modal wizard that edits the wind-load setup held in the shared MainMenuGlobal.ASCE object, one
' tab per step. The constructor loads the current settings into the form, and every tab change
' runs UpdateTabs, which saves pending grid selections, puts the right selection grid into the tab
' being entered and sets button and tab visibility. Next and Back move through a fixed tab order.
' Closing the window by any route runs Save, which writes every choice back and refreshes the main
' window, and then detaches the shared grids.
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

Public Class WindWizard
    ''' <summary>
    ''' Any exception from building or showing the wizard is reported through WPFError rather than
    ''' passed to the caller.
    ''' </summary>
    Public Shared Sub Edit()
        Try
            Dim wizard = New WindWizard
            wizard.ShowDialog()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Public Sub New()
        Me.InitializeComponent()

        ' Starting on the first tab and then calling UpdateTabs hides Back and shows Next.
        Me.TabControlWizard.SelectedIndex = 0
        UpdateTabs()

        ' The standard grid is set once here, while the exposure, category and structure grids are
        ' set each time their tab is entered.
        TabStandard.Content = MainMenuGlobal.ASCE.Standards.SelectGrid

        ' Save reads this text back through the same Mph_mPers converter.
        Me.WindSpeed.Text = Unit.Velocity.Mph_mPers.SendStrToForm(MainMenuGlobal.ASCE.Standard.V, False, False)
        ' Any DynType other than "Flexible" selects the rigid option.
        If MainMenuGlobal.ASCE.Settings.DynType = "Flexible" Then
            RdFlexible.IsChecked = True
        Else
            RdRigid.IsChecked = True
        End If
        chkASD.IsChecked = MainMenuGlobal.ASCE.Settings.WindBasis = "ASD"
        chkMWFRS.IsChecked = MainMenuGlobal.ASCE.Settings.MWFRSType <> "None"
        chkCC.IsChecked = MainMenuGlobal.ASCE.Settings.CCType <> "None"


    End Sub
    Private Sub UpdateTabs()

        ' Returns early when no ASCE object is loaded or the tab controls do not exist yet.
        If MainMenuGlobal.ASCE Is Nothing OrElse TabWindPressures Is Nothing Then Exit Sub

        ' The standard selection is saved before the next grid is fetched, so the grid shown
        ' belongs to the standard just chosen. For example, picking another standard and pressing
        ' Next shows that standard's exposures.
        If TabControlWizard.SelectedItem Is TabExposure Then
            If MainMenuGlobal.ASCE?.Standards?.SelectGrid?.SelectedItem IsNot Nothing Then
                MainMenuGlobal.ASCE?.Standards?.SaveSelectGrid()
            End If
            TabExposure.Content = MainMenuGlobal.ASCE.Standard.Exposures.SelectGrid
        ElseIf TabControlWizard.SelectedItem Is TabCategory Then
            If MainMenuGlobal.ASCE?.Standards?.SelectGrid?.SelectedItem IsNot Nothing Then
                MainMenuGlobal.ASCE?.Standards?.SaveSelectGrid()
            End If
            TabCategory.Content = MainMenuGlobal.ASCE.Standard.Categories.SelectGrid
        ElseIf TabControlWizard.SelectedItem Is TabStructureType Then
            If MainMenuGlobal.ASCE?.Standards?.SelectGrid?.SelectedItem IsNot Nothing Then
                MainMenuGlobal.ASCE?.Standards?.SaveSelectGrid()
            End If
            TabStructureType.Content = MainMenuGlobal.ASCE.Standard.Structures.SelectGrid
        End If


        ' Back is hidden on the welcome tab, and Next is hidden on the pressures tab.
        BackButton.Visibility = (Not TabControlWizard.SelectedItem Is TabWelcome).ToVisibility
        NextButton.Visibility = (Not TabControlWizard.SelectedItem Is TabWindPressures).ToVisibility
        CloseButton.IsEnabled = True


        ' The structure selection is saved on every tab change so that StrucType is current here.
        ' Choosing any type other than "Building" hides the pressures tab.
        If MainMenuGlobal.ASCE?.Standard?.Structures?.SelectGrid?.SelectedItem IsNot Nothing Then
            MainMenuGlobal.ASCE?.Standard?.Structures?.SaveSelectGrid()
        End If
        TabWindPressures.Visibility = MainMenuGlobal.ASCE.Settings.StrucType.In({"Building"}).ToVisibility

    End Sub

    ''' <summary>
    ''' On the pressures tab no branch matches, so Next does nothing.
    ''' </summary>
    Private Sub NextButton_Click(sender As Object, e As RoutedEventArgs)
        If TabControlWizard.SelectedItem Is TabWelcome Then
            TabControlWizard.SelectedItem = TabStandard
        ElseIf TabControlWizard.SelectedItem Is TabStandard Then
            TabControlWizard.SelectedItem = TabExposure
        ElseIf TabControlWizard.SelectedItem Is TabExposure Then
            TabControlWizard.SelectedItem = TabCategory
        ElseIf TabControlWizard.SelectedItem Is TabCategory Then
            TabControlWizard.SelectedItem = TabStructureType
        ElseIf TabControlWizard.SelectedItem Is TabStructureType Then
            TabControlWizard.SelectedItem = TabMisc
        ElseIf TabControlWizard.SelectedItem Is TabMisc Then
            TabControlWizard.SelectedItem = TabWindPressures
        End If
    End Sub

    Private Sub BackButton_Click(sender As Object, e As RoutedEventArgs)
        ' The welcome tab has no previous tab, so this branch is empty.
        If TabControlWizard.SelectedItem Is TabWelcome Then

        ElseIf TabControlWizard.SelectedItem Is TabStandard Then
            TabControlWizard.SelectedItem = TabWelcome
        ElseIf TabControlWizard.SelectedItem Is TabExposure Then
            TabControlWizard.SelectedItem = TabStandard
        ElseIf TabControlWizard.SelectedItem Is TabCategory Then
            TabControlWizard.SelectedItem = TabExposure
        ElseIf TabControlWizard.SelectedItem Is TabStructureType Then
            TabControlWizard.SelectedItem = TabCategory
        ElseIf TabControlWizard.SelectedItem Is TabMisc Then
            TabControlWizard.SelectedItem = TabStructureType
        ElseIf TabControlWizard.SelectedItem Is TabWindPressures Then
            TabControlWizard.SelectedItem = TabMisc
        End If
    End Sub

    Private Sub TabControlWizard_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles TabControlWizard.SelectionChanged
        UpdateTabs()
    End Sub

    ''' <summary>
    ''' Closing is enough, because Window_Closed calls Save.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only grids with a selected item are committed. When checked, MWFRS and C&amp;C take the
    ''' method at index 1 of their method lists, and "None" when unchecked.
    ''' </summary>
    Private Sub Save()

        If MainMenuGlobal.ASCE?.Standards?.SelectGrid?.SelectedItem IsNot Nothing Then
            MainMenuGlobal.ASCE?.Standards?.SaveSelectGrid()
        End If
        If MainMenuGlobal.ASCE?.Standard?.Exposures?.SelectGrid?.SelectedItem IsNot Nothing Then
            MainMenuGlobal.ASCE?.Standard?.Exposures?.SaveSelectGrid()
        End If
        If MainMenuGlobal.ASCE?.Standard?.Categories?.SelectGrid?.SelectedItem IsNot Nothing Then
            MainMenuGlobal.ASCE?.Standard?.Categories?.SaveSelectGrid()
        End If
        If MainMenuGlobal.ASCE?.Standard?.Structures?.SelectGrid?.SelectedItem IsNot Nothing Then
            MainMenuGlobal.ASCE?.Standard?.Structures?.SaveSelectGrid()
        End If


        MainMenuGlobal.ASCE.Standard.V = Unit.Velocity.Mph_mPers.GetValFromForm(Me.WindSpeed.Text)

        MainMenuGlobal.ASCE.Settings.DynType = If(RdFlexible.IsChecked, "Flexible", "Rigid")
        MainMenuGlobal.ASCE.Settings.WindBasis = If(chkASD.IsChecked, "ASD", "LRFD")


        If chkMWFRS.IsChecked = False Then
            MainMenuGlobal.ASCE.Standard.MWFRSType = "None"
        Else
            MainMenuGlobal.ASCE.Standard.MWFRSType = MainMenuGlobal.ASCE.Standard.MethodsMWFRS(1).Name
        End If
        If chkCC.IsChecked = False Then
            MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType = "None"
        Else
            MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType = MainMenuGlobal.ASCE.Standard.CCAnalysis.MethodsCC(1).Name
        End If

        ' The main window is refreshed only after every value has been written.
        MainMenuGlobal.MainWindowUpdate()


    End Sub
    Private Sub Window_Closed(sender As Object, e As EventArgs)
        ' Save runs while the grids are still attached. Clearing Content then releases the shared
        ' grid objects, so a later wizard can host them again.
        Save()
        TabStandard.Content = Nothing
        TabExposure.Content = Nothing
        TabCategory.Content = Nothing
        TabStructureType.Content = Nothing
    End Sub

End Class
