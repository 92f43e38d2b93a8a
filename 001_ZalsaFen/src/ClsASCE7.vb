Imports ZalsaDex

<Serializable()>
Partial Public Class ClsASCE7
    Inherits WPFNotificationsBase
    Property FlagSwitchUnits As Boolean
    Property Chg_MainViewport As New ClsEntityChange_Collection
    Property Settings As New ClsSettings
    ReadOnly Property [Structure] As IStructure
        Get
            Return Standards.CurrentItem.Structure
        End Get
    End Property
    ReadOnly Property Standards As ClsStandardTypes = New ClsStandardTypes()
    ReadOnly Property Standard As IWindStandard
        Get
            Return Standards.CurrentItem
        End Get
    End Property
    Public Property StandardName As String
        Get
            Return Standards.GetButtonText
        End Get
        Set(value As String)
            Standards.UpdateSelectedItem(value)
            RaisePropertyChanged("StandardName")
        End Set
    End Property
    Public Property CCSettings As ClsCCSettings
        Get
            Return Standard.CCSettings
        End Get
        Set(value As ClsCCSettings)
            Standard.CCSettings = value
        End Set
    End Property
    ReadOnly Property Elev_List As List(Of Double)
        Get
            Dim Elevation As Double
            If Settings.StrucType <> "Building" Then
                ' Non-building structures use the standard's height. Buildings use the parapet
                ' height whenever a parapet exists, otherwise the roof height. Either height is
                ' offset by Helev, for example RHt 30 plus Helev 5 gives 35.
                Elevation = Standard.Ht + Standard.Building.Helev
            Else
                'Use parapet HT if less then building HT
                If Standard.Building.Parapet.IsParapet Then
                    Elevation = Standard.Building.HtParapet + Standard.Building.Helev
                Else
                    Elevation = Standard.Building.RHt + Standard.Building.Helev
                End If
            End If
            Return Settings.Elevs.Elev_List(Elevation)
        End Get
    End Property
    Private Shared ReadOnly Property MWFRSConversionDict As Dictionary(Of String, List(Of String))
    Property BuildingFloor As ClsBuilding
    Property BuildingEnd1 As ClsBuilding
    Property BuildingEnd2 As ClsBuilding
    Property BuildingNegY As ClsBuilding
    Property BuildingPosY As ClsBuilding

    Public Sub New()
        BuildingFloor = New ClsBuilding With {.RoofType = "Floor"}
        BuildingEnd1 = New ClsBuilding
        BuildingEnd2 = New ClsBuilding
        BuildingNegY = New ClsBuilding
        BuildingPosY = New ClsBuilding
        ' The same Building instance is registered under all three roof and wall keys.
        CC.CCLocations.Add("Roof & Wall", Building)
        CC.CCLocations.Add("Roof -Y", Building)
        CC.CCLocations.Add("Roof +Y", Building)
        CC.CCLocations.Add("Floor", BuildingFloor)
        CC.CCLocations.Add("End 1", BuildingEnd1)
        CC.CCLocations.Add("End 2", BuildingEnd2)
        ' These locations have no building attached.
        CC.CCLocations.Add("Bin/Silo/Wall", Nothing)
        CC.CCLocations.Add("Canopy", Nothing)
        CC.CCLocations.Add("Roof Pavers", Nothing)
    End Sub

    Shared Sub New()
        Dim xml As New XMLReadMultipleFiles()
        xml.AddDatatables(My.Resources.MWFRSConversion, "Methods", Nothing, 0)
        Dim dt As DataTable = xml.DataSet_Data.Tables("Methods")

        'Inserts data table into dictionary. The first column is the method, the other columns are its types.
        _MWFRSConversionDict = New Dictionary(Of String, List(Of String))
        For Each row As DataRow In dt.Rows
            Dim List As New List(Of String)
            ' Column 0 is skipped because it holds the key. The types keep their column order,
            ' which ConvertMWFRS depends on.
            For var = 1 To row.ItemArray.Length - 1
                List.Add(row(var))
            Next
            ' A method name appearing twice in column 0 makes Add throw inside the shared
            ' constructor, and every later use of ClsASCE7 then fails with a
            ' TypeInitializationException.
            MWFRSConversionDict.Add(row(0), List)
        Next

    End Sub
    Function ConvertMWFRS(oldStandard As String, newStandard As String, oldMwfrsType As String) As String
        'Functions remaps an MWFRS type from one code to another. 
        'The old type is searched for in the list of options.  The new list has the same order so the type that
        'is at the index of where the old type is at will be returned.  If old type doesn't exist 0 is assumed.
        If MWFRSConversionDict.ContainsKey(oldStandard) AndAlso MWFRSConversionDict.ContainsKey(newStandard) Then
            Dim Index As Integer
            Dim oldList = MWFRSConversionDict(oldStandard)
            If oldList.Contains(oldMwfrsType) Then
                Index = oldList.IndexOf(oldMwfrsType)
            Else
                Index = 0
            End If
            ' This relies on both lists sharing the same order. For example, if the old list is
            ' {A, B, C} and the type is B, index 1 is used and the new list's second entry is
            ' returned. An unknown old type maps to the new list's first entry. Either standard
            ' missing from the table gives "None".
            Return MWFRSConversionDict(newStandard)(Index)
        End If
        Return "None"
    End Function

    Sub FileIOTop(ReadOrWrite1 As String)
        ValretroLog.ValretroLogAppend($"FileIO Start: {ValretroFileIO.ReadOrWrite} - File: {FileMgmt.CurrentFileName}")

        Dim I1 As Integer
        Dim S1 As String = ""

        'Disables updates to the wpf since main values in the class will be changing rapidly.
        MainMenuGlobal.DisableMainWindowUpdate = True
        'ValidationClass will have to be run manually
        ValidationClass.DisableGlobalValidation = True

        ValretroFileIO.ReadOrWrite = ReadOrWrite1

        Try
            'Makes sure file name is valid, otherwise exit
            If Len(FileMgmt.CurrentFileName) = 0 Or FileMgmt.CurrentFileName = "*.wnd" Then
                ValretroLog.ValretroLogAppend("You must select 'File-Save As' on the main menu to save the file.  Caution file is not saved.")
                ValidationClass.DisableGlobalValidation = False
                MainMenuGlobal.DisableMainWindowUpdate = False
                Exit Sub
            End If
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("FileIO: Open File: Error while trying to " & ValretroFileIO.ReadOrWrite & $".{Environment.NewLine}Error = {ex.Message}{Environment.NewLine}        {ex.StackTrace}")
            Throw
        End Try

        'Open and read first line from file DXF so we know what version it is.
        Try
            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                Valretro_ApplicationInfo.AppInfo.DocumentVersion = Valretro_ApplicationInfo.AppInfo.CurrentVersion
            Else
                I1 = FreeFile()
                FileOpen(I1, FileMgmt.CurrentFileName, OpenMode.Input, OpenAccess.Read)
                ' Seek is 1-based, so this positions the file at its first byte.
                Seek(I1, 1)
                Dim S2 As String = ""
                FileSystem.Input(I1, S1)
                FileSystem.Input(I1, S2)
                S1 = Trim(UCase(S1))
                'use the version saved in the file to convert it to the proper version. If Version not saved use 0.
                If S1.Contains("VERSION") Then
                    ' The dots are stripped from the stored version, so a header value of "2.3.1"
                    ' becomes a DocumentVersion of "231".
                    Valretro_ApplicationInfo.AppInfo.DocumentVersion = S2.Replace(".", "")
                End If

                If S1.Contains("VERSION") And S2 <= "2.2.8.6" Then
                    FileSystem.Input(I1, S1)
                    FileClose(I1)
                Else
                    FileClose(I1)
                End If

            End If

        Catch ex As Exception
            ValretroLog.ValretroLogAppend("FileIO : Error in reading/saving File." & ex.Message.ToString)
        End Try

        'Read in File Info
        ValretroLog.ValretroLogAppend("FileIO Start StreamWriter / ReadFile")
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroFileIO.FileIOWriterList.Clear()
        Else
            ValretroFileIO.ReadFile(FileMgmt.CurrentFileName, True)
        End If
        ValretroLog.ValretroLogAppend("FileIO Opened StreamWriter / ReadFile")

        Try

            ' The same LineIO calls serve both reading and writing, so adding, removing or
            ' reordering a call changes the file layout and breaks reading files saved with the
            ' old order.
            ValretroFileIO.LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.CurrentVersionString)
            ValretroFileIO.LineIO("Form_Units", GlobalVars.UnitsGlobal, "ENGLISH")
            ' NONE is treated as ENGLISH, matching the default used when the field is absent.
            If GlobalVars.UnitsGlobal = "NONE" Then GlobalVars.UnitsGlobal = "ENGLISH"
            MiscInfo.ProjectInfo.FileIO("")

            'Setup of wind standards and type must be first.  Also the starting information
            'needs to be here as the main routine has a lot of back and forth FileIOs.
            ValretroFileIO.LineIO("Standard", StandardName, "ASCE 7-16")
            ValretroFileIO.LineIO("FlagSwitchUnits", FlagSwitchUnits, False)

            ValretroLog.ValretroLogAppend("FileIO Start Settings")
            Settings.FileIO("")

            ValretroLog.ValretroLogAppend("FileIO Start Structures")
            Structures.FileIO("")

            ValretroLog.ValretroLogAppend("FileIO Start Standards")
            Standard.FileIO("")
            Standard.CCAnalysis.FileIO("")

            ValretroLog.ValretroLogAppend("FileIO Start CC")
            CC.CCLocations.FileIO("")

            ValretroLog.ValretroLogAppend("FileIO Start Viewport")
            Chg_MainViewport.FileIO("MAINVIEWPORT_ENTITYCHG_")

            ' CheckOut is only ever written here, never read. Master users write it only when it
            ' has items.
            If Not Valretro_ApplicationInfo.IsValretroMasterUser OrElse Standard.CheckOut.HasItems Or ValretroFileIO.ReadOrWrite <> "WRITE" Then
                If Standard.CheckOut IsNot Nothing And ValretroFileIO.ReadOrWrite = "WRITE" Then
                    Standard.CheckOut.FileIO("CheckOut")
                End If
            End If

            'Treeview needs to be at end since it loads-reloads the main user interface.
            ValretroLog.ValretroLogAppend("FileIO Start TreeViewModel")
            TreeViewModel.FileIO()


            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                ' The writer list was cleared before the LineIO calls filled it, and the file is
                ' written only after every section has been added.
                ValretroFileIO.FileIOWriter(FileMgmt.CurrentFileName)
            End If

        Catch ex As Exception
            ValretroLog.ValretroLogAppend("FileIO : Error in reading/saving File." & ex.Message.ToString)
            Throw
        End Try
        FileClose(I1)

        ValretroLog.ValretroLogAppend("FileIO Done")

        ValidationClass.DisableGlobalValidation = False
        ' Validation is run once here because it was disabled for the whole load.
        If ValretroFileIO.ReadOrWrite = "READ" Then ValidationClass.ValidateMaster(Me)

        'Enables updates to the wpf since edits are done.
        MainMenuGlobal.DisableMainWindowUpdate = False

        'Load the tabs after ReadOrWrite has been set back to write.
        If ValretroFileIO.ReadOrWrite = "READ" AndAlso Not BatchTools.IsBatchProcess Then
            MainMenuGlobal.MainWindowMaster.LoadTabs()
        End If

        ValretroLog.ValretroLogAppend("FileIO End")

    End Sub

    Public Function List_Zones() As List(Of String)
        Return Standard.CCAnalysis.List_Zones(Standard)
    End Function

    Property Building As ClsBuilding 'Needed for CC
        Get
            If MainMenuGlobal.ASCE?.Standard?.Structure.Name = "Roof Pavers" Then
                Try
                    ' ClsRoofPavers is matched by exact type, so a subclass would not be found.
                    ' When none exists, Nothing is returned.
                    Return DirectCast(Standard.Structures.First(Function(X) X.GetType = GetType(ClsRoofPavers)), ClsBuilding)
                Catch ex As Exception
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                    Return Nothing
                End Try
            Else
                ' First throws when no structure is exactly ClsBuilding; this branch does not
                ' catch it.
                Return DirectCast(Standard.Structures.First(Function(X) X.GetType = GetType(ClsBuilding)), ClsBuilding)
            End If
        End Get
        Set(value As ClsBuilding)
            If MainMenuGlobal.ASCE?.Standard?.Structure.Name = "Roof Pavers" Then
                Dim index = DirectCast(Standard.Structures.First(Function(X) X.GetType = GetType(ClsRoofPavers)), ClsBuilding)
                ' The structure is replaced at its existing position, so list order is preserved.
                Standard.Structures.Item(Standard.Structures.IndexOf(index)) = value
            Else
                Dim index = DirectCast(Standard.Structures.First(Function(X) X.GetType = GetType(ClsBuilding)), ClsBuilding)
                Standard.Structures.Item(Standard.Structures.IndexOf(index)) = value
            End If
        End Set
    End Property

    Public Function IsBin() As Boolean
        Return [Structure].Name.In({"Bin", "Tank", "Silo"})
    End Function
    Public Function IsBuilding() As Boolean
        Return [Structure].Name.In({"Building"})
    End Function
    Public Function IsRoofPavers() As Boolean
        Return [Structure].Name.In({"Roof Pavers"})
    End Function
End Class
