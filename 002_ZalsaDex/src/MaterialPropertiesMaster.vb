Imports System.Windows
Imports MathNet.Numerics.Statistics

''' <summary>
'''Structure for managing material properties.
''' </summary>
''' <remarks></remarks>
<Serializable>
Public Class MaterialPropertiesMaster
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Variables"

    ''' <summary>
    ''' Defines the dataset that contains the DTMaterials and DTMaterialData
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property DsMaterials As New DataSet
    ''' <summary>
    ''' Contains the material specifications
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Property DtMaterials As DataTable
    ''' <summary>
    ''' Material Data Table
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property DtMaterialData As DataTable
    ''' <summary>
    ''' Master dictionary containing all materials and their properties. For any given material specifcaiton there is an instance of MaterialPropertiesStructure 
    ''' that contains all the info regarding that material
    ''' </summary>
    ''' <returns></returns>
    Public Shared Property DictionaryMaster As Generic.Dictionary(Of String, MaterialPropertiesStruc)
    ''' <summary>
    ''' Dictionary with a list of specifications by database type
    ''' </summary>
    ''' <returns></returns>
    Public Shared Property DictionarySpecificationList As Generic.Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Name of the Material Specification table of the table dataset relation
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared TableMaterial = "MaterialSpecification"
    ''' <summary>
    ''' Description of column material
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnMaterial = New ColumnDT("MaterialValue", GetType(String))
    ''' <summary>
    ''' Material Specification Property
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnMaterialPropID = New ColumnDT("MaterialSpecification_Id", GetType(Integer))
    ''' <summary>
    ''' Description of temperature column for material dataset
    ''' </summary>
    Private Shared ColumnTemperature = New ColumnDT("Temperature", GetType(Double))
    ''' <summary>
    ''' Description of E column for material dataset
    ''' </summary>
    Private Shared ColumnE = New ColumnDT("ModulusOfElasticity", GetType(Double))
    ''' <summary>
    ''' Description of Yield column for material dataset
    ''' </summary>
    Private Shared ColumnFy = New ColumnDT("YieldStress", GetType(Double))
    ''' <summary>
    ''' Description of Alpha column for material dataset
    ''' </summary>
    Private Shared ColumnAlpha = New ColumnDT("Alpha", GetType(Double))
    ''' <summary>
    ''' Description of Tensile Strength column for material dataset
    ''' </summary>
    Private Shared ColumnFu = New ColumnDT("Tensile", GetType(Double))
    ''' <summary>
    ''' Description of Allowable Stresss column for material dataset
    ''' </summary>
    Private Shared ColumnSa = New ColumnDT("Allow", GetType(Double))
    ''' <summary>
    ''' AddMaterialToDataSets always writes "Not Used" to this column and to Curve.
    ''' </summary>
    Private Shared ColumnUserSelection = New ColumnDT("UserSelection", GetType(String))
    Private Shared ColumnCurve = New ColumnDT("Curve", GetType(String))

    ''' <summary>
    ''' Name of the Material Properties table of the table dataset relationship
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared TableMaterialProperties = "MaterialData"
    ''' <summary>
    ''' Material density.
    ''' </summary>
    Private Shared ColumnDensity = New ColumnDT("Density", GetType(Double))
    ''' <summary>
    ''' Default initial mill tolerance, which is the percentage that the wall thickness can deviate from the nominal value. If 1 no tolerance, If .875 then the wall thickness can deviate by 12.5%.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnMillTolerance = New ColumnDT("MillTolerance", GetType(Double))
    ''' <summary>
    ''' The maximum allowed temperature for the material.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnHighestTemperature = New ColumnDT("HighestTemperature", GetType(Double))
    ''' <summary>
    ''' The product form for which the material can be used. ie. PLate, Bolting, Flange,...
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnProductForm = New ColumnDT("ProductForm", GetType(String))
    ''' <summary>
    ''' True if component is part of the database
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnValretroDatabase = New ColumnDT("ValretroDatabase", GetType(Boolean))
    ''' <summary>
    ''' Private note which specifies why mill tolerance is specified as it is. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnNotes = New ColumnDT("Notes", GetType(Double))
    ''' <summary>
    ''' Name of the cold temperature table
    ''' </summary>
    Private Shared TableMaterialCold = "ColdTemp"
    ''' <summary>
    ''' Material thickness
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnThickness = New ColumnDT("Thickness", GetType(String))
    ''' <summary>
    ''' Cold temperature for a given thickness.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ColumnColdTemperature = New ColumnDT("ColdTemperature", GetType(String))

    ''' <summary>
    ''' Path to the material database.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ApplicationMaterialFile = AppDomain.CurrentDomain.BaseDirectory & "Resources\Material.XML"

#End Region

#Region "Setup"
    ''' <summary>
    ''' Directory of user's application data folder
    ''' </summary>
    ''' <returns></returns>
    Private Shared ReadOnly Property DirectoryPath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ValretroMaterial")
    ''' <summary>
    ''' Runs once, before the first use of any shared member. It seeds the per-user copy, optionally
    ''' merges it with the bundled file, loads it, and builds DictionaryMaster and the three
    ''' specification lists. An exception thrown here surfaces as a TypeInitializationException, and
    ''' the class stays unusable for the rest of the process.
    ''' </summary>
    Shared Sub New()

        ' On the first run for this user, the bundled file is copied into the user's application
        ' data folder. Every later read and write uses that copy.
        If IO.File.Exists(MaterialAppPath) = False Then
            ' CreateDirectory does nothing when the folder exists. It must run before the copy,
            ' which needs the folder.
            IO.Directory.CreateDirectory(DirectoryPath)
            'Since file does not exist create and then fill it.

            System.IO.File.Copy(ApplicationMaterialFile, MaterialAppPath)
        End If

        ' Positive when the program's ZalsaDex.dll was written after the user's Material.xml, as
        ' after an install or update. For example, a dll written at 10:00 and an xml written at
        ' 09:00 give 3600 s, so a normal user syncs. A master user syncs only when the gap exceeds
        ' one day.
        Dim TimeDiff = IO.File.GetLastWriteTime(Valretro_ApplicationInfo.AppInfo.GetExePath("ZalsaDex.dll")) - IO.File.GetLastWriteTime(MaterialAppPath)
        If Valretro_ApplicationInfo.IsValretroMasterUser = False AndAlso TimeDiff.TotalSeconds > 0 Then
            'This portion does the normal mode check.
            'If the current version is newer or normal has been modified the last time the Materials.xml file was loaded (TimeDiff.Totalseconds>0)
            'then SyncMaterials is called since this user is likely trying to add a new materials
            SyncMaterials()

        ElseIf Valretro_ApplicationInfo.IsValretroMasterUser = True AndAlso TimeDiff.TotalDays > 1 Then
            'this part is executed if IsValretroMasterUser. 
            'This is needed to constantly make checks to ensure that any updates to ValretroMaterials and then syncs with the Materials_Valretro
            'so that there are no un-syched data between the two.
            'So essentially the files are constantly being synchronized if a new version has been released or an update was made.
            'You won't need to perform any checks in normal mode since the measures take above will take place after that process. 
            SyncMaterials()
        Else
            ValretroLog.ValretroLogAppend("Skipped SyncMaterials process.", False)

        End If

        ' Reads the user's file after any sync, so the merged result is what gets loaded.
        DsMaterials.ReadXml(MaterialAppPath)

        ' This is the table inside DsMaterials. SaveXML clears and refills it in place, so the
        ' list functions below see saved data.
        DtMaterials = DsMaterials.Tables(TableMaterial)

        DtMaterials.DefaultView.RowFilter = Nothing
        DtMaterials.DefaultView.Sort = ColumnMaterial.Name & " ASC"
        DtMaterialData = DsMaterials.Tables(TableMaterialProperties)

        ' Assigned only here, so List_All reflects the file as loaded at startup.
        _List_All = DtMaterials.Copy.Select.Select(Function(DR) DR("MaterialValue")).Cast(Of String).ToList 'This is an important feature which allows you to create a list of materials found in DtMaterials.

#Region "Create DictionaryMaster"
        DictionaryMaster = New Generic.Dictionary(Of String, MaterialPropertiesStruc)
        Dim AllSpecificationList As New List(Of String)
        Dim CustomSpecificationList As New List(Of String)
        Dim ValretroSpecificationList As New List(Of String)
        For Each row In DtMaterials.Rows
            Dim MaterialValue = row("MaterialValue")
            ' Rows whose name contains "New Material" never enter DictionaryMaster or any
            ' specification list.
            If Not MaterialValue.contains("New Material") Then
                Dim NewMaterial = New MaterialPropertiesStruc
                With NewMaterial
                    .Density = row("Density")
                    Dim MillTolerance = row("MillTolerance")
                    ' Text (an empty cell read from the file) and zero both become 1.0, meaning no
                    ' tolerance. A value such as 0.875 is kept.
                    .MillTolerance = If(MillTolerance.GetType Is GetType(String), 1.0, If(CDbl(MillTolerance).IsZero, 1.0, MillTolerance))
                    .ProductForm = If(row("ProductForm") IsNot Nothing AndAlso Not IsDBNull(row("ProductForm")), row("ProductForm"), "All")
                    .HighestTemperature = row("HighestTemperature")
                    .Notes = row("Notes")
                    .Database = If(row("ValretroDatabase"), "Valretro", "Custom")
                    ' The specification row is known to exist here, as GetMaterialPropertyRowCol
                    ' requires.
                    .MaterialProperties = GetMaterialPropertyRowCol(MaterialValue)
                End With
                ' Add throws if two rows share a MaterialValue. Names must be unique in the loaded
                ' file.
                DictionaryMaster.Add(MaterialValue, NewMaterial)
                If row("ValretroDatabase") Then
                    ValretroSpecificationList.Add(MaterialValue)
                Else
                    CustomSpecificationList.Add(MaterialValue)
                End If
                AllSpecificationList.Add(MaterialValue)
            End If
        Next
        'Now that the dictionary which contains materials is created, initialize the SpecificationList dictionary which contains a list of materials by database.

        DictionarySpecificationList = New Generic.Dictionary(Of String, List(Of String)) From {{"All", AllSpecificationList}, {"Valretro", ValretroSpecificationList}, {"Custom", CustomSpecificationList}}
#End Region

    End Sub
    Public Sub New()
        'Default to the "All" list of specifications. This will prevent making a request for a specification that doesn't yet exist.
        _Database = DatabaseList.FirstOrDefault
        DatabaseUI = New UIDropDown(Me, NameOf(Database), "Database", "Select the material Database. The 'Valretro' database is all materials that are included with the application by default. The 'Custom' database are those materials that the designer has added in their local copy of the application. The 'All' is a combined list that contains both 'Valretro' and 'Custom' entries.", "DatabaseUI") With {
            .Description = "Material Database",
            .BindItemSource = NameOf(DatabaseList),
           .Col0Color = Windows.Media.Brushes.LightGray,
           .SetEnable = Function(x) Not x.OverrideValue
        }
        ' Unknown names passed to Specification fall back to this first entry.
        SpecConst = SpecificationList.FirstOrDefault
        _Specification = SpecificationList.FirstOrDefault
        SpecificationUI = New UIDropDown(Me, NameOf(Specification), "Specification", "This dropdown will include all entries from the selected database(s), in alphanumeric order. Select the material from this list that is to be viewed.", "SpecificationUI") With {
            .Description = "Material Specification",
            .BindItemSource = NameOf(SpecificationList),
            .Col0Color = Windows.Media.Brushes.LightGray,
            .SetEnable = Function(x) Not x.OverrideValue
        }
        ProductFormUI = New UIDropDown(Me, NameOf(ProductForm), "ProductForm", "Select the material ProductForm. If 'All' is selected then it can be used for any of the product forms. This is used to filter materials available for certain inputs. For example, for structural flange bolting only the product form of 'Bolting' materials will be shown.",
                                       "ProductFormUI") With {
            .Description = "Material ProductForm",
            .BindItemSource = NameOf(ProductFormList),
             .SetEnable = Function(x) x.OverrideValue,
            .Col0Color = Windows.Media.Brushes.LightCoral
        }
        HighestTemperatureUI = New UIEntry(Me, NameOf(HighestTemperature), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, "MaxTemp",
                                           "Maximum allowed temperature. It Is Not recommended to use this material in applications which could expose the material to temperatures above this limit.",
                                           "HighestTemperatureUI") With {
                                               .Description = "Maximum Allowed Temperature for Material",
                                               .SetEnable = Function(x) x.OverrideValue,
            .Col0Color = Windows.Media.Brushes.LightCoral
        }
        DensityUI = New UIEntry(Me, NameOf(Density), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Density.Pcf_kcm_1place, "Density",
                                "Density of material.",
                                           "DensityUI") With {
                                               .Description = "Density of Material",
                                               .SetEnable = Function(x) x.OverrideValue,
            .Col0Color = Windows.Media.Brushes.LightCoral
        }
        MillToleranceUI = New UIEntry(Me, NameOf(MillTolerance), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "MIlTol", "Mil tolerance, which Is used to account for normal variations in material thickness. A value of 1 Is no variation, a value of 0.875 would indicate that the thickness can vary by ±12.5%. At this time this property isn't being used, but plans are to incorporate it in the future.", "MillToleranceUI") With {
                                            .Description = "Mill Tolerance",
            .SetVisibility = Function(x) Valretro_ApplicationInfo.IsValretroMasterUser,
        .SetEnable = Function(x) x.OverrideValue,
            .Col0Color = Windows.Media.Brushes.LightCoral
        }
        NotesUI = New UIButton(Me, NameOf(NotesButtonText), "Notes", "Click to view notes on source of these material properties.", "NotesUI") With {
            .Description = "Notes regarding source of data.",
            .ClickMethod = AddressOf NotesClick,
            .Col0Color = Windows.Media.Brushes.LightCoral
        }
        ' Must exist before SpecificationUpdate, which clears and fills it.
        MaterialProperties = New MaterialPropertyRowCol With {
            .Parent = Me
        }

        AddMatlUI = New UIButton(Me, NameOf(AddMatlText), "Add", "Click to add a New material to the database.", "AddMatlUI") With {
            .Description = "Add New Material",
            .ClickMethod = AddressOf AddMatlClick,
              .SetEnable = Function(x) Not x.OverrideValue
        }
        AddingMaterial = False
        HasAnythingChanged = 0
        DeleteMatlUI = New UIButton(Me, NameOf(DeleteMatlText), "Delete", "Click to add to delete the material to the database.", "DeleteMatlUI") With {
            .Description = "Delete Material",
            .ClickMethod = AddressOf DeleteMatlClick,
            .SetVisibility = Function(x As MaterialPropertiesMaster) If(x.Spec?.Database = "Custom", True, If(Valretro_ApplicationInfo.IsValretroMasterUser, True, False)),
            .SetEnable = Function(x) Not x.OverrideValue AndAlso x.OverrideEnable
            }


        'Initialize.
        Status = ""


        Override = New Units.Boolean(Me, NameOf(Override), "Modify Material Properties", "Check to override the modify the properties. This option is only available when it is a material contained in the custom database (not the Valretro database).",
                                      "Override") With {
                                          .SetEnable = Function(x) x.OverrideEnable,
            .BaseOverride = NameOf(OverrideValue),
                                      .SetVisibility = Function(x As MaterialPropertiesMaster) x.Specification.In(DictionarySpecificationList("Custom"))
        }


        ' Validation is enabled only here, after every UI element is built, because Validate
        ' notifies each of them.
        SpecificationUpdate()
        DisableValidation = False
        Validate()

    End Sub
#Region "MaterialAlteration"

    Private Shared OriginalMaster As Dictionary(Of String, MaterialPropertiesStruc)
    Private Shared OriginalSpecs As Dictionary(Of String, List(Of String))


    Private Shared Sub Backup()
        ' Taken when the editor opens. Restore puts these objects back as the shared dictionaries
        ' if the user does not save.
        OriginalMaster = DictionaryMaster.Clone 'When you first open the master dictionary make a clone of it so that it can be restored. This occurs when the window is first opened so this will represent the default state.
        OriginalSpecs = DictionarySpecificationList.Clone 'When you first open the master dictionary make a clone of the database list so it can be restored. This occurs when the window is first opened so this will represent the default state.

    End Sub
    Private Shared Sub Restore()
        'Restore the materials from the original Masters
        If OriginalMaster IsNot Nothing Then
            ' The Nothing checks cover a call made before any Backup.
            DictionaryMaster = OriginalMaster 'If a window was opened and before closing it you want to abort any changes that you made then this will reproduce what you started with when opening it.
        End If
        If OriginalSpecs IsNot Nothing Then
            DictionarySpecificationList = OriginalSpecs
        End If

    End Sub

    Public Shared Sub EditDatabase()
        Backup()
        Dim SelectedMaterial = New MaterialPropertiesMaster
        SelectedMaterial.MaterialProperties.ShowUC = True
        ' Edit returns False on cancel. Restore then swaps the backed-up dictionaries back in, and
        ' nothing is written.
        If WPFUserInputAndDG.Edit(SelectedMaterial, SelectedMaterial.MaterialProperties, "Material Properties Database", 500, 500, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            ' Edits still open under Override go through the same gate as switching material, so
            ' a changed material the user keeps sets HasAnythingChanged before the check below.
            If SelectedMaterial.OverrideValue Then SelectedMaterial.ProceedToNextOperation()
            If SelectedMaterial.HasAnythingChanged = True Then
                If ValretroBox.Show("Changes to the Material Database were Made, confirm that you intend to permanently keep these changes.", "Save Changes?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    ' The grid's rows are the latest edits of the selected material, so they
                    ' replace its master rows before the whole database is written. The
                    ' placeholder shown for an empty database is no key and has no rows to keep.
                    If SelectedMaterial.Spec IsNot Nothing Then
                        DictionaryMaster(SelectedMaterial.Specification).MaterialProperties.Clear()
                        For Each row In SelectedMaterial.MaterialProperties
                            DictionaryMaster(SelectedMaterial.Specification).MaterialProperties.Add(row)
                        Next
                    End If
                    SelectedMaterial.SaveXML()
                Else
                    Restore()
                End If
            Else
                Restore()
            End If
        Else
            Restore()
        End If

    End Sub
#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Everytime a spec is selected the MaterialPropertiesStruc stores the selected specification
    ''' </summary>
    ''' <returns></returns>

    Public Property Database As String
        Get
            Return _Database
        End Get
        Set(value As String)
            If ProceedToNextOperation() Then
                _Database = value.MustBeIn(DatabaseList, Nothing)
                SpecificationUpdate() 'update the spec list
                Validate()
            End If
        End Set
    End Property
    Private _Database As String
    Public ReadOnly Property DatabaseList As IEnumerable(Of String)
        Get
            Return {"All", "Valretro", "Custom"}
        End Get
    End Property
    ''' <summary>
    ''' The UI
    ''' </summary>
    ''' <returns></returns>
    Public Property DatabaseUI As UIDropDown

    Public Property Specification As String
        Get
            Return _Specification
        End Get
        Set(value As String)
            If ProceedToNextOperation() Then
                ' A name not in the current list resolves to SpecConst rather than being stored.
                _Specification = If(value.NotIn(SpecificationList), SpecConst, value)
                SpecificationUpdate()
                Validate()
            End If
        End Set
    End Property
    Private SpecConst As Object
    Private _Specification As String

    Private ReadOnly Property Spec As MaterialPropertiesStruc
        Get
            ' Nothing when no specification is set or the name is not a key. The "Add
            ' Material/Change Database" entry is never a key.
            Return If(Specification Is Nothing, Nothing, If(DictionaryMaster.ContainsKey(Specification), DictionaryMaster(Specification), Nothing))
        End Get
    End Property

    ''' <summary>
    ''' Update the table of material properties to match the selected material.
    ''' </summary>
    Private Sub SpecificationUpdate()
        MaterialProperties.Clear()
        If Spec IsNot Nothing Then
            For Each row In Spec.MaterialProperties
                ' Rows become editable only while Override is on.
                row.EnableEdit = OverrideValue
                MaterialProperties.Add(row)
            Next
        End If

    End Sub
    ''' <summary>
    ''' List of materials that appear in the material specification dropbox. This uses the current database that is selected
    ''' Whenever Database is changed the SpecificationList should be updated
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SpecificationList As IEnumerable(Of String)
        Get
            Dim SpecList As List(Of String) = DictionarySpecificationList(Database)
            ' An empty database yields one entry, so the dropdown is never empty. Spec is Nothing
            ' for that entry.
            If SpecList.Count = 0 Then Return {"Add Material/Change Database"}
            ' Sorted on each read. The stored lists themselves stay in insertion order.
            Return SpecList.OrderBy(Function(x) x)

        End Get
    End Property

    ''' <summary>
    ''' List of materials that appear in the material specification dropbox. Only when 'All' is selected.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SpecificationListAll As IEnumerable(Of String)
        Get
            Dim SpecList As List(Of String) = DictionarySpecificationList("All")
            Return SpecList.OrderBy(Function(x) x)
        End Get
    End Property
    ''' <summary>
    ''' Returns tooltip for specification
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SpecificationTT As String
        Get
            Select Case Database
                Case "All"
                    Return "When Database is 'All', this dropdown will include all entries from both 'Valretro' and 'Custom', in alphanumeric order. Select the material from this list that is to be viewed."
                Case "Valretro"
                    Return "When Database is 'Valretro', this dropdown will include all entries from the 'Valretro' database, in alphanumeric order. Select the material from this list that is to be viewed."
                Case Else
                    Return "When Database is 'Custom', this dropdown will include all entries from the 'Custom' database, in alphanumeric order. Select the material from this list that is to be viewed."
            End Select
        End Get
    End Property
    ''' <summary>
    ''' UI element
    ''' </summary>
    ''' <returns></returns>
    Public Property SpecificationUI As UIDropDown

    ''' <summary>
    ''' Propduct Form: For example, Plate, Pipe, Forging...
    ''' </summary>
    ''' <returns></returns>
    Public Property ProductForm As String
        Get
            ' With no specification this returns "All", the first product form.
            Return If(Spec?.ProductForm, ProductFormList.FirstOrDefault)
        End Get
        Set(value As String)
            ' A product form outside the list becomes "All".
            If Not value.In(ProductFormList) Then value = ProductFormList.FirstOrDefault
            If DictionaryMaster.ContainsKey(Specification) Then
                DictionaryMaster(Specification).ProductForm = value
            End If
            Validate()
        End Set
    End Property

    Public ReadOnly Property ProductFormList As IEnumerable(Of String)
        Get
            Return {"All", "Plate", "Pipe", "Forging", "Bolting", "Structural"}
        End Get
    End Property

    Public Property ProductFormUI As UIDropDown
    ''' <summary>
    ''' Maximum allowed temperature
    ''' </summary>
    ''' <returns></returns>
    Public Property HighestTemperature As Double
        Get
            Return If(Spec?.HighestTemperature, 0)
        End Get
        Set(value As Double)
            ' Writes straight into the shared master entry. The edits live there until saved or
            ' reverted.
            If Spec IsNot Nothing Then Spec.HighestTemperature = value
            Validate()
        End Set
    End Property

    Public Property HighestTemperatureUI As UIEntry
    ''' <summary>
    ''' Material Density
    ''' </summary>
    ''' <returns></returns>
    Public Property Density As Double
        Get
            Return If(Spec?.Density, 0)
        End Get
        Set(value As Double)
            If Spec IsNot Nothing Then Spec.Density = value
            Validate()
        End Set
    End Property

    Public Property DensityUI As UIEntry
    ''' <summary>
    ''' Mill tolerance: this means the maximum negative tolerance of the plate. Important for determining the true Thickness
    ''' </summary>
    ''' <returns></returns>
    Public Property MillTolerance As Double
        Get
            Return If(Spec?.MillTolerance, 0)
        End Get
        Set(value As Double)
            If Spec IsNot Nothing Then Spec.MillTolerance = value
            Validate()
        End Set
    End Property

    Public ReadOnly Property MillToleranceVisible As Windows.Visibility
        Get
            Return Valretro_ApplicationInfo.IsValretroMasterUser.ToVisibility
        End Get
    End Property
    Public Property MillToleranceUI As UIEntry
    ''' <summary>
    ''' Notes for this material
    ''' </summary>
    ''' <returns></returns>
    Public Property Notes As String
        Get
            Return If(Spec?.Notes, "")
        End Get
        Set(value As String)
            If Spec IsNot Nothing Then
                Spec.Notes = value
            End If
        End Set
    End Property
    Public ReadOnly Property NotesButtonText As String
        Get
            Return If(IsBlank(Notes), "No Notes", "Click for Notes")
        End Get
    End Property
    Public Property NotesUI As UIButton

    Private Sub NotesClick()
        ' Notes can be edited only with Override on. Otherwise they are shown read-only.
        If OverrideValue = True Then
            Dim vm = New NoteCol(Notes)
            If WPFUserInputDG.Edit(vm, "Notes", 500, 450, True, False, Nothing) Then
                Notes = vm.CombineNotes
                Validate()
            End If
        Else
            ValretroBox.Show(Notes, $"Notes for {Specification}", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub
    ''' <summary>
    ''' Property of Collection of material properties: Temperature, E,Fy,Fu,Alpha
    ''' </summary>
    ''' <returns></returns>
    Public Property MaterialProperties As MaterialPropertyRowCol

#End Region


#Region "XML stuff"

    ''' <summary>
    ''' This is the path to the user's application folder that contains the xml database.
    ''' </summary>
    ''' <returns></returns>

    Private Shared ReadOnly Property MaterialAppPath As String
        Get
            Return IO.Path.Combine(DirectoryPath, "Material.xml")
        End Get
    End Property

    ''' <summary>
    ''' Updates xml to the user's appdata folder update the xml file. Only occurs when you add, remove or when a material is changed.
    ''' </summary>
    ''' <param name="tempDataSet"></param>

    Private Shared Sub UpdateXML(tempDataSet As DataSet)
        tempDataSet.Tables(TableMaterial).DefaultView.Sort = ColumnMaterial.Name & " ASC"
        tempDataSet.Tables(TableMaterial).DefaultView.RowFilter = Nothing
        tempDataSet.WriteXml(MaterialAppPath)
        ' The shared dataset and both table references are rebound together, so they keep pointing
        ' into the same dataset.
        DsMaterials = tempDataSet.Copy 'replace original with working DsTemp
        DtMaterials = DsMaterials.Tables(TableMaterial)
        DtMaterialData = DsMaterials.Tables(TableMaterialProperties)
    End Sub

#End Region

#Region "Table Manipulation"
    ''' <summary>
    ''' Return string for Datatable.Select
    ''' </summary>
    ''' <param name="FilterField">Column name of filter field.</param>
    ''' <param name="FilterValue">What value of filter field picks the desired rows.</param>
    ''' <returns>Filter string for Datatable.select</returns>

    Protected Shared Function Filter(ByVal FilterField As String, ByVal FilterValue As String) As String
        ' Single quotes are doubled so the value stays one literal inside the DataTable
        ' expression. For example, A'B becomes 'A''B'.
        Return String.Format("{0} = '{1}'", FilterField, FilterValue?.Replace("'", "''"))
    End Function
    ''' <summary>
    ''' Create a hot temperature filter string for DataTable.Select()
    ''' </summary>
    ''' <param name="TemperatureF">Temperature desired </param>
    ''' <returns>String for DataTable.Select()</returns>
    ''' <Remarks></Remarks>
    Protected Shared Function FilterTemperature(ByVal TemperatureF As Double) As String
        ' Convert to Decimal because temperatures read from the file may be text.
        Return String.Format("Convert({0}, 'System.Decimal') ={1}", ColumnTemperature.Name, CDbl(TemperatureF))
    End Function
#End Region

#Region "Synching function"

    ''' <summary>
    ''' Synchronizes the material master lists between the installation rules file, the user database and the deployed database.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Shared Sub SyncMaterials()
        Try
            ValretroLog.ValretroLogAppend("Starting SyncMaterials process.", False)
            Dim dsTemp As New DataSet 'This contains the main database in the user's Data folder (main database) with modifications made by the designer, which includes added materials NOT in the master.
            Dim DsMainInstallation As New DataSet 'This contains the most updated default database which is ONLY included in the installation folder.
            'Load the installation data into DsMainInstallation. 
            DsMainInstallation.ReadXml(ApplicationMaterialFile)

            ' This is the same object as DsMainInstallation, not a copy. Custom rows are appended
            ' straight onto the bundled data, and bundled rows replace the user's copies of
            ' Valretro materials.
            Dim dsMain As DataSet = DsMainInstallation 'This is the object that will be saved
            'Load the current users MAIN data
            dsTemp.ReadXml(MaterialAppPath)
            'Initialize a new datatable that is the cloned specs of the main with custom datarows.
            Dim dtUserCustom = DsMainInstallation.Tables(TableMaterial).Clone 'Only contains those materials that are in the users main database but are NOT in the most updated main installation. These should be the ONLY entries.
            ' In the XML file the flag is read back as text, so custom rows are matched against
            ' the string 'False'.
            Dim CustomRows = dsTemp.Tables(TableMaterial).Select("ValretroDatabase = 'False'") 'Selects custom enteries only. ValretroDatabase is stored as a string in the xml.

            For Each row In CustomRows
                dtUserCustom.ImportRow(row)
            Next

            Dim dtMatPropTemp = DsMainInstallation.Tables(TableMaterialProperties).Clone

            For Each DRSpec In CustomRows

                ' Column ordinal 8 of the user's specification table is taken as the material id.
                ' Reordering the columns in the file changes which value is matched here and at
                ' the compare below.
                Dim DRMatprop = dsTemp.Tables(TableMaterialProperties).Select("MaterialSpecification_Id = '" & DRSpec(8).ToString & "'") 'Selects the property rows of the custom entries.

                For Each row In DRMatprop
                    dtMatPropTemp.ImportRow(row)
                Next

            Next


            ' Custom materials whose lower-cased name is in this array are not carried into the
            ' merged file.
            Dim CustomMaterial = New String() {"unobtanium"} 'Array of material names that are not to be added.
            For Each MaterialRow In dtUserCustom.Rows

                If MaterialRow("MaterialValue").tolower.ToString.In(CustomMaterial) = False Then
                    'This material does not exist in the library so we need to add it.
                    Dim IDNum As Integer = 1 + dsMain.Tables(TableMaterial).Compute("Max(" & ColumnMaterialPropID.Name & ")", "") 'Choose  the highest value.
                    Dim NewMaterialSpecificationRow As DataRow
                    NewMaterialSpecificationRow = dsMain.Tables(TableMaterial).NewRow 'First create a new row ID in the MaterialSpecification
                    NewMaterialSpecificationRow(ColumnMaterialPropID.Name) = IDNum
                    NewMaterialSpecificationRow("ProductForm") = MaterialRow("ProductForm")
                    NewMaterialSpecificationRow("MaterialValue") = MaterialRow("MaterialValue")
                    NewMaterialSpecificationRow("ValretroDatabase") = MaterialRow("ValretroDatabase")
                    NewMaterialSpecificationRow("Density") = MaterialRow("Density")
                    NewMaterialSpecificationRow("HighestTemperature") = MaterialRow("HighestTemperature")
                    NewMaterialSpecificationRow("MillTolerance") = MaterialRow("MillTolerance")
                    NewMaterialSpecificationRow("Notes") = MaterialRow("Notes")
                    dsMain.Tables(TableMaterial).Rows.Add(NewMaterialSpecificationRow)
                    dsMain.Tables(TableMaterial).AcceptChanges()


                    For temp = 0 To dtMatPropTemp.Rows.Count - 1
                        ' Property rows are matched by the old id from the user's file and
                        ' rewritten under the new IDNum.
                        If MaterialRow(8) = dtMatPropTemp.Rows(temp).Item(ColumnMaterialPropID.Name).ToString Then
                            If dsMain.Tables(TableMaterialProperties) Is Nothing Then
                                dsMain.Tables.Add(DsMainInstallation.Tables(TableMaterialProperties).Clone)
                            End If
                            Dim Newrow = dsMain.Tables(TableMaterialProperties).NewRow
                            Newrow(ColumnMaterialPropID.Name) = IDNum
                            ' Values are converted through ToString because the file is read
                            ' without a schema and cells arrive as text.
                            Newrow(ColumnTemperature.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnTemperature.Name).ToString)
                            Newrow(ColumnE.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnE.Name).ToString)
                            Newrow(ColumnFy.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnFy.Name).ToString)
                            Newrow(ColumnAlpha.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnAlpha.Name).ToString)
                            Newrow(ColumnFu.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnFu.Name).ToString)
                            Newrow(ColumnSa.Name) = Convert.ToDouble(dtMatPropTemp.Rows(temp).Item(ColumnSa.Name).ToString)

                            dsMain.Tables(TableMaterialProperties).Rows.Add(Newrow)
                            dsMain.Tables(TableMaterialProperties).AcceptChanges()
                        End If

                    Next
                End If

            Next

            'At this point the DsMain contains all of the custom materials that were contained in the user main database and is that which we want to save. So at this point we need to remove all duplicate entries.
            dsMain = RemoveDuplicateMaterial(dsMain)
            dsTemp.Clear()
            dsTemp = dsMain.Copy
            dsTemp.WriteXml(MaterialAppPath)

            ValretroLog.ValretroLogAppend("Ending SyncMaterials process.", False)

        Catch ex As Exception
            ' Rethrows with the original stack, which leaves the user's file unchanged.
            Throw
        Finally
            'Cannot Release LogFile since it'll prevent LogFile to be used and called later in the program
        End Try

    End Sub


    ''' <summary>
    ''' Removes the duplicate materials from the custom database.
    ''' </summary>
    ''' <param name="ds">Dataset containing the material spec and properties.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RemoveDuplicateMaterial(ds As DataSet) As DataSet
        ' Tables are addressed by position. 0 is taken as the specification table, 1 as the
        ' material data and 2 as the cold-temperature table, following the order in the file.
        Try
            'Now search for the material with a duplicate ID.
            Dim temp As Integer

            ' The loop walks backwards because rows are removed from the table inside it.
            For temp = ds.Tables(0).Rows.Count - 1 To 0 Step -1
                Dim rw() As DataRow
                rw = ds.Tables(0).Select(String.Format("MaterialValue = '{0}'", ds.Tables(0).Rows(temp)("MaterialValue").ToString.Replace("'", "''")))
                'This is a duplicate material so get rid of it.
                If rw.Length > 1 Then
                    'For every duplicate material remove ALL of those rows that are NOT 0.
                    Dim temp2 As Integer
                    ' Keeps the first row Select returns for the name. Every other row is removed,
                    ' together with its data and cold-temperature rows, by id.
                    For temp2 = 1 To rw.Length - 1
                        'Remove every row except the first row.
                        'Find the ID of this entry that is NOT the first item and then delete all occurences of that ID in both the data and material specification dataset
                        ds.Tables(1).Select("MaterialSpecification_Id = " & rw(temp2)(ColumnMaterialPropID.Name).ToString).ToList.ForEach(Sub(Row) ds.Tables(1).Rows.Remove(Row))
                        ds.Tables(2).Select("MaterialSpecification_Id = " & rw(temp2)(ColumnMaterialPropID.Name).ToString).ToList.ForEach(Sub(Row) ds.Tables(2).Rows.Remove(Row))
                        ds.Tables(0).Rows.Remove(rw(temp2))
                        temp -= 1
                    Next
                End If

            Next
            ds.AcceptChanges()
            Return ds
        Catch ex As Exception
            Throw ex
        End Try

    End Function


#End Region
    ''' <summary>
    ''' word to be used in adding a new material
    ''' </summary>
    Public ReadOnly Property AddMatlText As String = "Add New Material"

    ''' <summary>
    ''' UI element - By design the AddMatl button is only enabled when OverrideValue = False
    ''' </summary>
    ''' <returns></returns>
    Public Property AddMatlUI As UIButton
    ''' <summary>
    ''' Updates all of the information contained in the master lists that are used to fill the various comboboxes. 
    ''' </summary>
    ''' <param name="_Database"></param>
    ''' <remarks></remarks>
    Private Sub SpecificationListUpdate(_Database As String, NewMaterialSpecification As String)
        Dim specs As List(Of String) = DictionarySpecificationList(_Database)
        ' The material is added to the named list, and a sorted list is stored back under the same
        ' key.
        specs.Add(NewMaterialSpecification) 'next add this new material to the appropriate list

        DictionarySpecificationList(_Database) = specs.SortAscending

    End Sub
    Private Sub AddMatlClick()
        If ProceedToNextOperation() = False Then Exit Sub
        Dim SelectedMaterial = New MaterialAddNew With {
            .MaterialMaster = Me
        }
        If WPFUserInput.Edit(SelectedMaterial, "Add New Material", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            ' A non-master user viewing Valretro is moved to All, and a master user viewing All is
            ' moved to Valretro. Setting Database runs its setter, including the save gate.
            Select Case Database
                Case "Valretro"
                    If Valretro_ApplicationInfo.IsValretroMasterUser = False Then
                        Database = "All"
                    End If
                Case "All"
                    If Valretro_ApplicationInfo.IsValretroMasterUser = True Then
                        Database = "Valretro"
                    End If
            End Select
            RaisePropertyChanged(NameOf(Database)) 'In case database changed this needs to be called to update the value.
            ' Set before Specification is assigned below, so that setter's gate passes without
            ' prompting.
            AddingMaterial = True
            'Here you update the specs to the materials since this task has been completed.
            'Now if it's a new material then create the new material and clone it into the master list.
            Dim NewSpec = New MaterialPropertiesStruc
            ' Manual keeps the empty structure created above. The second case builds a blank
            ' material. Any other value names an existing material whose entry is cloned.
            Select Case SelectedMaterial.Basis
                Case "Manual"

                Case "Valretro Custom Addition" 'In this case create a new blank plate at the lowest temperature and highest temperature.
                    NewSpec = SelectedMaterial.CreateMaterial 'Creates a new default blank AddNew material that starts off with values that are at the lowest allowed temperature.
                Case Else
                    'This else section is used if copying properties from any other material.
                    NewSpec = DictionaryMaster(SelectedMaterial.CopyMaterial).Clone
            End Select
            HasAnythingChanged = True
            ' A new material goes to Valretro only for a master user viewing All or Valretro.
            ' Every other case goes to Custom. Because of the switch above, a master user on All
            ' has already been moved to Valretro.
            NewSpec.Database = If(Valretro_ApplicationInfo.IsValretroMasterUser AndAlso Database.In({"All", "Valretro"}), "Valretro", "Custom")
            DictionarySpecificationList("All").Add(SelectedMaterial.Specification) 'Add the material to the general spec list
            DictionarySpecificationList(NewSpec.Database).Add(SelectedMaterial.Specification) 'add the material to the specific spec list


            RaisePropertyChanged(NameOf(SpecificationList))
            ' Dictionary.Add throws if this name is already a key. The name has already been
            ' appended to the specification lists above.
            DictionaryMaster.Add(SelectedMaterial.Specification, NewSpec)
            Specification = SelectedMaterial.Specification
            RaisePropertyChanged(NameOf(Specification))

            'Ensure that the material can be edited.
            MaterialProperties.EnableEdit = True
            ' The backing field is set directly so no clone is taken. While AddingMaterial is
            ' True, ProceedToNextOperation returns before it would compare against a clone.
            _OverrideValue = True 'This acknowledges that the changes are allowed.
            RaisePropertyChanged(NameOf(OverrideValue))
            SpecificationUpdate()
            Validate()
        End If

    End Sub
    ''' <summary>
    ''' This function is executed before the next operation can occur. In other words if you have a specification and are modifying it and then suddenly go to delete that material 
    ''' this function ensures that the modification is dealth with properly. This function acts as the gatekeeper
    ''' </summary>
    ''' <returns></returns>
    Private Function ProceedToNextOperation() As Boolean
        ' While a material is being added, there is no clone to compare against, so the gate
        ' always opens.
        If AddingMaterial Then Return True 'If currently in AddingMatlMode then you aren't doing any editing of an existing material so, just send back true so that you can proceed.
        If Specification Is Nothing Then Return True
        If DictionaryMaster.ContainsKey(Specification) = False Then Return True 'Future thought is to see if the material is could possibly improperly contain material.
        ' This is the same object as the master entry, not a copy. After the rows are pushed in
        ' below, it reflects the current edits.
        Dim prevMaterial = DictionaryMaster(Specification)
        'Update the material properties for that spec with what it is currently set to.
        DictionaryMaster(Specification).MaterialProperties.Clear()
        For Each row In MaterialProperties
            DictionaryMaster(Specification).MaterialProperties.Add(row)
        Next
        ' The master entry already holds the copied-in rows, so it is compared with the clone
        ' taken when Override was switched on. The user is prompted only when something differs.
        ' When Override is off there is no clone, and AndAlso keeps MatchingMaterials from being
        ' called.
        If OverrideValue = True AndAlso MatchingMaterials(prevMaterial, OverrideMaterialClone) = False Then
            Select Case ValretroBox.Show("The properties are currently being modified, do you want to save your changes before performing this operation? 'Yes' will save the changes, 'No' will abandon changes and 'Cancel' will abort this operation and return to editing the values.", "Save Changes?", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Case MessageBoxResult.Yes
                    'Save the material changes that were done, save the OverrideMaterialClone to the indexed spec so that its actually reattributed to the database.
                    _OverrideValue = False
                    RaisePropertyChanged(NameOf(OverrideValue))
                    HasAnythingChanged = True
                    OverrideMaterialClone = Nothing
                    AddingMaterial = False
                    Return True
                Case MessageBoxResult.No
                    'Reset the material to what existed before the OverrideMaterialClone.
                    DictionaryMaster(Specification) = OverrideMaterialClone
                    SpecificationUpdate()
                    Validate()
                    _OverrideValue = False
                    RaisePropertyChanged(NameOf(OverrideValue))
                    Return True
                ' Cancel returns False, and every caller exits without applying its change.
                Case Else
                    'Abort operation
                    Return False
            End Select
        Else
            _OverrideValue = False
            RaisePropertyChanged(NameOf(OverrideValue))
            Return True
        End If
    End Function

    Public ReadOnly Property DeleteMatlText As String
        Get
            Return "Delete Material"
        End Get
    End Property

    Public ReadOnly Property DeleteMaterialEnable As Boolean
        Get
            Return Not OverrideValue AndAlso OverrideEnable
        End Get
    End Property
    ''' <summary>
    ''' UI element
    ''' </summary>
    ''' <returns></returns>
    Public Property DeleteMatlUI As UIButton
    Private Sub DeleteMatlClick()
        ' The placeholder shown for an empty database is no material, so there is nothing to delete.
        If ProceedToNextOperation() = False OrElse Spec Is Nothing Then Exit Sub
        Dim WarningMessage = If(Valretro_ApplicationInfo.IsValretroMasterUser AndAlso DictionaryMaster(Specification)?.Database = "Valretro", "WARNING!! You are Deleting a Material from the Valretro Database!!", "")
        If ValretroBox.Show($"Are you sure you want to delete the material '{Specification}'? Clicking 'Yes' will permanently delete it from the {Database} database. {WarningMessage}", "Delete Material?",
                      MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
            ' Captured before removal, because Spec reads the master entry.
            Dim Mat = Specification
            Dim Db = Spec.Database
            ' The deletion is held in memory. The file is written only when the editor is closed
            ' with Save confirmed.
            HasAnythingChanged = True
            DictionarySpecificationList(Db).Remove(Mat)
            DictionarySpecificationList("All").Remove(Mat)

            'Then delete the material from the master list
            DictionaryMaster.Remove(Mat)
            ' The backing field is set directly to avoid a second save prompt. The next entry is
            ' the first in the current list, or the placeholder when the list is empty.
            _Specification = SpecificationList.FirstOrDefault
            SpecificationUpdate()
            Validate()
            RaisePropertyChanged(NameOf(Specification))
            RaisePropertyChanged(NameOf(SpecificationList))
        End If
    End Sub
    ''' <summary>
    ''' Initialize
    ''' </summary>
    ''' <returns></returns>
    Public Property Status As String

    ''' <summary>
    ''' True while a new material is being added.
    ''' </summary>
    Private AddingMaterial
    ''' <summary>
    ''' True when the database has been modified.
    ''' </summary>
    Private HasAnythingChanged As Boolean
    ''' <summary>
    ''' Copy of the material taken when the override was switched on.
    ''' </summary>
    Private OverrideMaterialClone As MaterialPropertiesStruc

    ''' <summary>
    ''' Boolean indicating if the user has accepted the changes to the material. This prevents people from adding materials when it is inappropriate to do so.
    ''' </summary>
    ''' <returns></returns>

    Public Property OverrideValue As Boolean
        Get
            Return _OverrideValue
        End Get
        Set(value As Boolean)
            ' Or does not short-circuit, so ProceedToNextOperation always runs, even while adding.
            ' When Override is switched off, this is where the save prompt appears. When it is
            ' switched on, the gate clears Override first and the new value is then applied.
            If ProceedToNextOperation() Or AddingMaterial Then
                _OverrideValue = value
                MaterialProperties.EnableEdit = value
                ' Specification must be a key of DictionaryMaster here. The Override box is shown
                ' only for specifications in the Custom list. This clone is the baseline that
                ' later edits are compared against.
                If _OverrideValue = True Then OverrideMaterialClone = DictionaryMaster(Specification).Clone 'If you are changing Override to true then you must set material = material Clone. This way you can test changes to veify that anything has been changed in case you end up switching to other materials.
                ' Switching Override off ends add mode, so the next operation goes through the
                ' full compare and prompt.
                If AddingMaterial AndAlso _OverrideValue = False Then AddingMaterial = False
                Validate()
            End If
        End Set

    End Property
    Private _OverrideValue As Boolean

    Public ReadOnly Property OverrideEnable As Boolean
        Get
            ' Only a master user can edit or delete Valretro materials. Anyone can edit or delete
            ' Custom materials.
            Return Valretro_ApplicationInfo.IsValretroMasterUser OrElse Spec?.Database = "Custom" 'The property can't be edited unless it's a custom material or the user is the master user.
        End Get
    End Property
    Public Property Override As Units.Boolean

    ''' <summary>
    ''' Compares only density, mill tolerance, maximum temperature, product form and each property
    ''' row, so a change to Notes alone counts as matching. Rows are compared by position, so a
    ''' reordered table counts as changed.
    ''' </summary>
    Private Function MatchingMaterials(A As MaterialPropertiesStruc, B As MaterialPropertiesStruc) As Boolean
        If A.Density.IsEqual(B.Density, 0.0001) = False Or A.MillTolerance.IsEqual(B.MillTolerance, 0.0001) = False Or A.HighestTemperature.IsEqual(B.HighestTemperature, 0.0001) = False Or A.ProductForm <> B.ProductForm Then
            Return False
        Else
            If A.MaterialProperties.Count <> B.MaterialProperties.Count Then
                Return False
            End If
            For temp = 0 To A.MaterialProperties.Count - 1
                Dim PropertiesA = A.MaterialProperties(temp)
                Dim PropertiesB = B.MaterialProperties(temp)
                ' Alpha gets a 1e-9 tolerance. Expansion coefficients are of order 1e-6 per
                ' degree, so 0.0001 would call any two values equal.
                If PropertiesA.Temperature.IsEqual(PropertiesB.Temperature, 0.0001) = False Or PropertiesA.ModulusOfElasticity.IsEqual(PropertiesB.ModulusOfElasticity, 0.0001) = False Or PropertiesA.YieldStress.IsEqual(PropertiesB.YieldStress, 0.0001) = False Or PropertiesA.CoeffOfExpansion.IsEqual(PropertiesB.CoeffOfExpansion, 0.000000001) = False Or PropertiesA.UltTensileStress.IsEqual(PropertiesB.UltTensileStress, 0.0001) = False Or PropertiesA.AllowTensileStress.IsEqual(PropertiesB.AllowTensileStress, 0.0001) = False Then
                    Return False
                End If
            Next


        End If
        Return True
    End Function
#Region "Interface IUserInput Implementation"
#Region "Properties"
    ''' <summary>
    ''' All of the UI elements for this header that include a Key, description and units as well as value in a property grid like display.
    ''' </summary>
    ''' <returns></returns>

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {DatabaseUI, SpecificationUI, ProductFormUI, HighestTemperatureUI, DensityUI, MillToleranceUI, NotesUI, AddMatlUI, DeleteMatlUI, Override}
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Help text displayed when the help button is pushed in the User Input. .
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Output = New ClsOutput_Collection
            Output.AddLineMulti($"This is the {Valretro_ApplicationInfo.AppInfo.Name} Material Properties Database where all properties are stored. The properties include all mechanical properties (Yield stress, Modulus of Elasticity, etc..) at ambient as well as elevated temperatures. The properties for many materials are included in the 'Valretro' database, which can be viewed by setting the Database field to either 'Valretro' or 'All'. We understand that there are many materials not included in this database which designers use, and so the designer can add their own materials with properties using the 'Custom' database. Please note that the challenging aspect of adding a material is that it's not always easiy to obtain the material properties for a given material at elevated temperatures.  In other words, ambient properties may be readily avaialble; however, since stacks often operate at temperatures above ambient temperatures the reduced properties are needed. If the designer does not have this data available (which is often the case) then the designer will need to try to make an Engineering judgment on what to use. This may involve finding a 'similar' material and using those properties.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Output.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Material Properties Database", "Material Properties Database", "", "", Output.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Validate all reasonableness checks.
    ''' </summary>

    Public Overrides Sub Validate()
        ' This is a re-entrancy guard. The notifications below can make bound setters call
        ' Validate again while this call is still running.
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        If ZalsaDex.Validation.ValidationGlobal Then
            DisableValidation = False : Exit Sub
        End If

        Header = "Material Properties"

        MaterialProperties.ValidateSubItems()

        AcceptableRange(NameOf(Density), Density, 0, 9.0E+99, 440, 540, PublicUnits.Unit.Density.Pcf_kcm_1place, Header, ">", "<=", ">=", "<=")

        ' MathNet's Maximum returns NaN for an empty table. Both comparisons below are then false,
        ' so no temperature message appears.
        Dim MaxT = MaterialProperties.Select(Function(x) x.Temperature).Maximum
        ' A MaxTemp below the table's top temperature only warns. A MaxTemp above it is an error
        ' because no data covers it. For example, a table to 800 with MaxTemp 900 is an error.
        If Me.HighestTemperature < MaxT Then AddWarning(NameOf(HighestTemperature), $"MaxTemp({HighestTemperature}) is lower than the maximum temperature({MaxT}) included in the material properties table.", "")
        If Me.HighestTemperature > MaxT Then AddError(NameOf(HighestTemperature), $"MaxTemp({HighestTemperature}) exceeds the maximum temperature({MaxT}) included in the material properties table.", Header)
        ' With Override off and nothing changed, an error is always shown, until the user edits or
        ' switches Override on.
        If OverrideValue = False AndAlso HasAnythingChanged = False Then
            AddError(NameOf(Status), "No edited properties, you must check the Override box to edit and save changes.", Header)
        End If
        If HasAnythingChanged = True Then
            AddWarning(NameOf(Status), "The Database has been modified and if Saved these changes will be made permanent.", "")
        End If
        RaisePropertyChanged(NameOf(OverrideValue))
        Override.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(Database))
        RaisePropertyChanged(NameOf(Specification))
        RaisePropertyChanged(NameOf(SpecificationList))
        RaisePropertyChanged(NameOf(DeleteMaterialEnable))
        RaisePropertyChanged(NameOf(Status))
        RaisePropertyChanged(NameOf(HighestTemperature))
        RaisePropertyChanged(NameOf(Density))
        RaisePropertyChanged(NameOf(MillTolerance))
        RaisePropertyChanged(NameOf(SpecificationUI))
        RaisePropertyChanged(NameOf(DensityUI))
        RaisePropertyChanged(NameOf(HighestTemperatureUI))
        RaisePropertyChanged(NameOf(MillToleranceUI))
        RaisePropertyChanged(NameOf(ProductFormUI))
        RaisePropertyChanged(NameOf(DeleteMaterialEnable))
        RaisePropertyChanged(NameOf(OverrideEnable))
        RaisePropertyChanged(NameOf(SaveEnabled))
        SpecificationUI.RaisePropertyChanged()
        MillToleranceUI.RaisePropertyChanged()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Add a column to a datatable
    ''' </summary>
    ''' <param name="DT">Datatable to add column to </param>
    ''' <param name="ColDT">Column definition. </param>
    ''' <remarks></remarks>
    Private Shared Sub AddColumnDT(ByRef DT As DataTable, ByVal ColDT As ColumnDT)
        DT.Columns.Add(ColDT.Name, ColDT.Type)
    End Sub
    ''' <summary>
    ''' Creates an empty datatable with structure for a material property table
    ''' </summary>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    '''</remarks>
    Private Shared Function CreateEmptyMaterialPropertyDataTable() As DataTable
        ' Create columns and initialize material's properties table
        Dim DT As New DataTable
        AddColumnDT(DT, ColumnTemperature)
        AddColumnDT(DT, ColumnE)
        AddColumnDT(DT, ColumnFy)
        AddColumnDT(DT, ColumnAlpha)
        AddColumnDT(DT, ColumnFu)
        AddColumnDT(DT, ColumnSa)
        AddColumnDT(DT, ColumnMaterialPropID)
        ' Return empty table
        Return DT
    End Function

    ''' <summary>
    ''' Create a datatable with multiple entries containing a material's properties.
    ''' </summary>
    ''' <param name="rowMaterialData">Array of DataRows (i.e. Result of DT.Select())</param>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Private Shared Function GetMaterialPropertiesDT(ByVal rowMaterialData() As DataRow) As DataTable
        ' Initialize 
        Dim DT As DataTable = CreateEmptyMaterialPropertyDataTable()
        ' Populate datatable
        For Each rowData As DataRow In rowMaterialData
            Dim NewMaterialTempRow As DataRow
            ' Setup materials
            NewMaterialTempRow = DT.NewRow
            NewMaterialTempRow(ColumnTemperature.name) = rowData(ColumnTemperature.name)
            NewMaterialTempRow(ColumnE.Name) = rowData(ColumnE.Name)
            NewMaterialTempRow(ColumnFy.Name) = rowData(ColumnFy.Name)
            NewMaterialTempRow(ColumnAlpha.Name) = rowData(ColumnAlpha.Name)
            NewMaterialTempRow(ColumnFu.Name) = rowData(ColumnFu.Name)
            NewMaterialTempRow(ColumnSa.Name) = rowData(ColumnSa.Name)
            NewMaterialTempRow(ColumnMaterialPropID.Name) = rowData(ColumnMaterialPropID.Name)

            DT.Rows.Add(NewMaterialTempRow)
        Next
        ' Return datatable
        Return DT
    End Function

    Private Shared Function GetMaterialPropertyRowCol(MaterialSpecification As String) As MaterialPropertyRowCol
        Dim drMaterialRows = DtMaterials.Select(Filter(ColumnMaterial.Name, MaterialSpecification))
        'Find the row number of the material that you are interested in accessing
        Dim MaterialDataRow = DtMaterialData.Select(Filter(ColumnMaterialPropID.name, drMaterialRows(0)(ColumnMaterialPropID.Name).ToString))
        Dim DtMaterialDataTemp = GetMaterialPropertiesDT(MaterialDataRow)
        Dim MatPropColtemp = New MaterialPropertyRowCol
        For Each row In DtMaterialDataTemp.Rows
            Dim MatProptemp = New MaterialPropertyRow
            With MatProptemp
                ' Cells read from the file may be text, so each value is converted to Double.
                .Temperature = Convert.ToDouble(row(ColumnTemperature.name))
                .ModulusOfElasticity = Convert.ToDouble(row(ColumnE.Name))
                .YieldStress = Convert.ToDouble(row(ColumnFy.Name))
                .UltTensileStress = Convert.ToDouble(row(ColumnFu.Name))
                .AllowTensileStress = Convert.ToDouble(row(ColumnSa.Name))
                .CoeffOfExpansion = Convert.ToDouble(row(ColumnAlpha.Name))
            End With

            MatPropColtemp.Add(MatProptemp)
        Next
        Return MatPropColtemp


    End Function
    ''' <summary>
    ''' Finds the table temperatures that are closest below and above the given temperature.
    ''' </summary>
    ''' <param name="dtMaterialDataById"></param>
    ''' <param name="TempValue"></param>
    ''' <returns></returns>
    Private Shared Function FindTemperatureBounds(dtMaterialDataById As DataTable, TempValue As Double, HighestTemperature As Double) As IEnumerable(Of Double)
        'Need to search for the nearest values that are higher and lower than the TempValue.
        Dim TemperatureL, TemperatureH As Double
        TemperatureL = 0
        ' The upper bound starts at HighestTemperature, so it can never end above that limit
        ' unless no table row is at or above TempValue.
        TemperatureH = HighestTemperature


        'The following lines of code find the two temperatures that are closest to TempValue but one is higher and the other is lower.

        'Search for all entries that are less than or lower to the current TempValue value and then choose the maximum one.
        Dim FilterString1, Sortstring1, FilterString2, SortString2 As String
        ' Convert to Decimal because temperatures read from the file may be text, and a text
        ' compare would order "1000" below "200".
        FilterString1 = "Convert(" & ColumnTemperature.Name & ", 'System.Decimal') <=" & TempValue.ToString
        Sortstring1 = ColumnTemperature.Name & " DESC"
        Dim rwBelowTemp() As DataRow = dtMaterialDataById.Select(FilterString1, Sortstring1)
        'the loops for the below and above temperature line look for the temp that is closest but below or Above the Temperature value that was specified.
        If rwBelowTemp.Length > 0 Then

            For temp2 = 0 To rwBelowTemp.Length - 1

                ' A row equal to TempValue is skipped, so an exact match brackets by its
                ' neighbours. With table temperatures 70, 200 and 300, a value of 250 gives {200,
                ' 300}, and a value of 200 gives {70, 300} when HighestTemperature is at least
                ' 300. TemperatureL starts at 0, so rows at or below 0 never become the lower
                ' bound by this path.
                If TemperatureL < Extensions.ConvertToDouble(rwBelowTemp(temp2).Item(ColumnTemperature.Name)) AndAlso TempValue > Extensions.ConvertToDouble(rwBelowTemp(temp2).Item(ColumnTemperature.Name)) Then
                    'Find the highest temperature that is still below the current TempValue value and make this the lower bound.
                    TemperatureL = Extensions.ConvertToDouble(rwBelowTemp(temp2).Item(ColumnTemperature.Name))
                End If
            Next
        Else 'If there are no temperatures that are below the value entered then just select the lowest value in the dataset.
            'Have to select the lowest temperature.
            rwBelowTemp = dtMaterialDataById.Select(ColumnTemperature.Name & "=Min(" & ColumnTemperature.Name & ")")
            ' Below the whole table, the lower bound is the smallest temperature. With 70, 200 and
            ' 300, a value of 30 gives {70, 70}.
            TemperatureL = Extensions.ConvertToDouble(rwBelowTemp(0).Item(ColumnTemperature.Name))
        End If

        FilterString2 = "Convert(" & ColumnTemperature.Name & ", 'System.Decimal') >=" & TempValue.ToString
        SortString2 = ColumnTemperature.Name & " ASC"
        Dim rwAboveTemp() As DataRow = dtMaterialDataById.Select(FilterString2, SortString2)
        If rwAboveTemp.Length > 0 Then

            For temp2 = 0 To rwAboveTemp.Length - 1
                If TemperatureH > Extensions.ConvertToDouble(rwAboveTemp(temp2).Item(ColumnTemperature.Name)) AndAlso TempValue < Extensions.ConvertToDouble(rwAboveTemp(temp2).Item(ColumnTemperature.Name)) Then
                    'Find the lowest temperature that is still above the current TempValue value and make this the upper bound.
                    TemperatureH = Extensions.ConvertToDouble(rwAboveTemp(temp2).Item(ColumnTemperature.Name))
                End If
            Next
        Else 'If there are no temperatures that are above the value entered then just select the largest value in the dataset.
            rwAboveTemp = dtMaterialDataById.Select(ColumnTemperature.Name & "=Max(" & ColumnTemperature.Name & ")")
            TemperatureH = Extensions.ConvertToDouble(rwAboveTemp(0).Item(ColumnTemperature.Name))
        End If

        Return {TemperatureL, TemperatureH}
    End Function


#Region "I/O"


    Public Shared Function GetMaterial(MaterialSpecification As String) As MaterialPropertiesStruc
        If DictionaryMaster.ContainsKey(MaterialSpecification) = False Then
            ' An unknown name returns a new, empty structure rather than Nothing.
            Return New MaterialPropertiesStruc
        Else
            Return DictionaryMaster(MaterialSpecification)
        End If
    End Function
    Private Sub AddMaterialToDataSets(_Specification As String)
        If DictionaryMaster.ContainsKey(_Specification) = False Then Exit Sub
        'Add data row containing the material description and material ID
        Dim dr = DsMaterials.Tables.Item(TableMaterial).NewRow
        Dim mtl = DictionaryMaster(_Specification)
        ' The id is the material's position in the unsorted All list. The third entry gets id 2.
        ' Because SaveXML clears every table first, ids are renumbered on each save, and the data
        ' and cold rows take the same id.
        Dim UniqueID As Integer = DictionarySpecificationList("All").IndexOf(_Specification) 'Each entry in the dictionary must be unique since it's a key.
        'Set the Material specification properties
        dr.Item(ColumnMaterial.Name) = _Specification
        With mtl
            dr.Item(ColumnProductForm.Name) = .ProductForm
            dr.Item(ColumnValretroDatabase.Name) = If(.Database = "Valretro", True, False)
            dr.Item(ColumnDensity.name) = .Density
            dr.Item(ColumnMillTolerance.name) = .MillTolerance
            dr.Item(ColumnHighestTemperature.Name) = .HighestTemperature
            dr.Item(ColumnNotes.name) = .Notes
            'Selected Stress Values is not utilized for SI-Reply code. Simpy load notused.
            dr.Item(ColumnUserSelection.name) = "Not Used"
            dr.Item(ColumnCurve.name) = "Not Used"
            dr.Item(ColumnMaterialPropID.Name) = UniqueID

        End With
        DsMaterials.Tables.Item(TableMaterial).Rows.add(dr)

        Dim drMatProp = DsMaterials.Tables.Item(TableMaterialProperties).newrow

        'Now we need to create new rows to add the data.
        For Each matpropRow In mtl.MaterialProperties

            '===SAVING(valretro material properties)====
            'Now we need to create new rows to add the data.
            Dim NewMaterialTempRow = DsMaterials.Tables.Item(TableMaterialProperties).NewRow
            With matpropRow
                NewMaterialTempRow.Item(ColumnTemperature.Name) = .Temperature
                NewMaterialTempRow.Item(ColumnE.Name) = .ModulusOfElasticity
                NewMaterialTempRow.Item(ColumnFy.Name) = .YieldStress
                NewMaterialTempRow.Item(ColumnFu.Name) = .UltTensileStress
                NewMaterialTempRow.Item(ColumnSa.Name) = .AllowTensileStress
                NewMaterialTempRow.Item(ColumnAlpha.Name) = .CoeffOfExpansion
                NewMaterialTempRow.Item(ColumnMaterialPropID.name) = UniqueID
            End With
            DsMaterials.Tables.Item(TableMaterialProperties).Rows.Add(NewMaterialTempRow)
        Next

        'Add data row containing the data under cold working needed to adapt the stress-strain curve to cold temperature work.
        Dim tempT, tempR0 As Object
        tempT = DsMaterials.Tables.Item(TableMaterialCold).newrow
        tempR0 = DsMaterials.Tables.Item(TableMaterialCold).NewRow
        ' One cold-temperature row per material, with zero thickness and zero temperature.
        tempR0.Item(ColumnThickness.Name) = 0
        tempR0.Item(ColumnColdTemperature.Name) = 0
        tempR0.Item(ColumnMaterialPropID.name) = UniqueID
        DsMaterials.Tables.Item(TableMaterialCold).Rows.Add(tempR0)
    End Sub
    ''' <summary>
    ''' Requires all three tables to exist in DsMaterials, as they do after loading a file that
    ''' contains them.
    ''' </summary>
    Public Sub SaveXML()


        ' The file is rebuilt entirely from DictionaryMaster. Any material not in the All list is
        ' dropped from the saved file.
        DsMaterials.Tables.Item(TableMaterialProperties).Rows.clear
        DsMaterials.Tables.Item(TableMaterialCold).Rows.clear
        DsMaterials.Tables.Item(TableMaterial).Rows.clear
        For Each SpecName In SpecificationListAll
            AddMaterialToDataSets(SpecName)
        Next
        DsMaterials.Tables(TableMaterial).DefaultView.Sort = ColumnMaterial.Name & " ASC"
        DsMaterials.Tables(TableMaterial).DefaultView.RowFilter = Nothing
        DsMaterials.WriteXml(MaterialAppPath)
    End Sub
#End Region
#Region "Update Controls"
    ''' <summary>
    ''' returns a list of all materials that are used in bolts
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function List_BoltMatl() As List(Of String)
        ' DtMaterials is refilled only by loading or SaveXML, so unsaved additions in
        ' DictionaryMaster are not listed.
        Dim dr1 = DtMaterials.Copy.Select("ProductForm = 'Bolting'")
        Return dr1.Select(Function(DR) DR("MaterialValue")).Cast(Of String).ToList
    End Function
    ''' <summary>
    ''' returns a list of all materials that are defined for plate
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function List_Plate() As List(Of String)
        Dim dr1 = DtMaterials.Copy.Select("ProductForm = 'Plate'")
        Return dr1.Select(Function(DR) DR("MaterialValue")).Cast(Of String).ToList
    End Function
    ''' <summary>
    ''' returns a list of all materials that are defined for pipe
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function List_Pipe() As List(Of String)
        Dim dr1 = DtMaterials.Copy.Select("ProductForm = 'Pipe'")
        Return dr1.Select(Function(DR) DR("MaterialValue")).Cast(Of String).ToList
    End Function

    Public Shared ReadOnly Property List_All As List(Of String)

    ''' <summary>
    ''' Fills the combobox with a list of all material specifications.
    ''' </summary>
    ''' <param name="comboBox">ComboBox to fill.</param>
    ''' <remarks></remarks>
    Public Shared Sub BindComboBox(ByRef comboBox As Windows.Controls.ComboBox)
        'Bind the combobox to bind appropriately
        comboBox.ItemsSource = DtMaterials.Copy.DefaultView
        comboBox.DisplayMemberPath = ColumnMaterial.Name
        comboBox.SelectedValuePath = ColumnMaterial.Name
        ' Clears any selection, so the prompt text below is what shows.
        comboBox.SelectedIndex = -1
        comboBox.Text = "Select Material Specification"
    End Sub
#End Region


End Class
