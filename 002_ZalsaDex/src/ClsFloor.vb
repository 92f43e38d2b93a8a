' Models the floor or formed head at the bottom of a stack. It collects the floor's inputs,
' derives geometry and loads from the surrounding stack, checks the required plate and weld
' thickness, reports dead and live loads, saves and loads its inputs, and draws 3D solids. Most
' derived values are Units objects whose BaseOverrideGet lambdas read other members each time they
' are read, so ID, Slope and Area flow into Depth, the weights, the pressures and the thickness
' calculators without any cached state. Setters that matter call Validate, which rechecks the
' inputs and raises change notifications. Head weights come from a shared grid built once by the
' shared constructor.
Imports System.Math
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

<Serializable>
Public Class ClsFloor
    Inherits StackAttachDiscrete
    Implements IUserInput, ValretroFileIO.IFileIO, IStackWeight, IKeyDiagram, IModelBuild, IElevationEntities, IInputEcho

#Region "Constants & Variables"
    ''' <summary>
    ''' Name of the table read from the head-weight resource. It is also the key used to pull that
    ''' table back out of the loaded data set.
    ''' </summary>
    Private Shared ReadOnly Property TableName As String = "Floor"
    ''' <summary>
    ''' Runs once per type. The resource table carries one weight column per head style. This splits
    ''' it into three tables that each keep only the ID, the thickness and one weight column. Each
    ''' table is then turned into a diameter-by-thickness grid and stored in HeadWeightsDict under
    ''' the same names FloorType uses, so GetHeadWeight can look a grid up directly by floor type.
    ''' </summary>
    Shared Sub New()
        Dim xml = New XMLReadMultipleFiles
        xml.AddDatatables(My.Resources.HeadWeight, TableName, Nothing, 0)
        Dim WeightData = xml.DataSet_Data.Tables(TableName)
        Dim ds = New DataSet

        Dim dt_e = WeightData.Copy
        ' Removing the other two weight columns leaves the kept weight column at index 2, which is
        ' why it is renamed by position. This relies on ID and Thk being the first two columns of
        ' the resource table.
        dt_e.Columns.Remove("FandD")
        dt_e.Columns.Remove("Hemispherical")
        dt_e.Columns(2).ColumnName = "Weight"
        dt_e.TableName = "2:1 Elliptical"

        Dim dt_f = WeightData.Copy
        dt_f.Columns.Remove("Elliptical")
        dt_f.Columns.Remove("Hemispherical")
        dt_f.Columns(2).ColumnName = "Weight"
        dt_f.TableName = "Flanged & Dished"

        Dim dt_h = WeightData.Copy
        dt_h.Columns.Remove("Elliptical")
        dt_h.Columns.Remove("FandD")
        dt_h.Columns(2).ColumnName = "Weight"
        dt_h.TableName = "Hemispherical"

        ds.Tables.Add(dt_e)
        ds.Tables.Add(dt_f)
        ds.Tables.Add(dt_h)

        ' For each table, the unique sorted IDs become the first grid index and the unique sorted
        ' thicknesses the second. A cell with no matching row stays 0.
        For Each dt As DataTable In ds.Tables
            Dim DiameterList = GetUniqueSortedValues(dt, "ID")
            Dim ThicknessList = GetUniqueSortedValues(dt, "Thk")
            Dim Data(DiameterList.Count - 1, ThicknessList.Count - 1) As Double
            ' Each row is matched to its grid cell by comparing ID and thickness within 0.01. The
            ' found flag stops both loops after the first match. Two rows with the same ID and
            ' thickness write the same cell, so the later row wins.
            For Each row In dt.Rows
                Dim found = False
                For I = 0 To DiameterList.Count - 1
                    If Extensions.ConvertToDouble(row("ID")).IsEqual(DiameterList(I), 0.01) Then
                        For J = 0 To ThicknessList.Count - 1
                            If Extensions.ConvertToDouble(row("Thk")).IsEqual(ThicknessList(J), 0.01) Then
                                Data(I, J) = Extensions.ConvertToDouble(row("Weight"))
                                found = True
                                Exit For
                            End If
                        Next
                        If found Then
                            Exit For
                        End If
                    End If
                Next
            Next
            ' The key is the table name, for example "Hemispherical", which matches an entry of
            ' FloorTypeList.
            HeadWeightsDict.Add(dt.TableName, New FloorWeightDict(DiameterList, ThicknessList, Data))
        Next
    End Sub

    ''' <summary>
    ''' Shared by all floors and keyed by head style. Only the shared constructor fills it.
    ''' </summary>
    Private Shared HeadWeightsDict As New Dictionary(Of String, FloorWeightDict)
    Private Shared Function GetUniqueSortedValues(table As DataTable, columnName As String) As List(Of Double)
        'Select the values from the specified Column and remove duplicates
        Dim uniqueValues = From row In table.AsEnumerable()
                           Select Convert.ToDouble(row(columnName))
                           Distinct

        Return uniqueValues.OrderBy(Function(x) x).ToList()
    End Function

    ''' <summary>
    ''' The floor is reported to the stack as a point load type.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property

    ''' <summary>
    ''' Starts as the first list entry, "None". Defaults sets it again through the property setter.
    ''' </summary>
    Private _FloorType As String = FloorTypeList.FirstOrDefault
    Public Property Material As ClsMaterial
    ''' <summary>
    ''' True only while ModelBuild runs Entities for the floor's own viewport. While it is set,
    ''' Entities adds dimension text and the surrounding shell and skips the global elevation shift.
    ''' </summary>
    Public Property LocalModel As Boolean
    ''' <summary>
    ''' Chooses the height of the shell piece drawn in the local model. When True it runs below the
    ''' floor, limited by Depth and Elevation. When False it is only the plate thickness projected
    ''' vertically.
    ''' </summary>
    Public Property IncludeCylinderBelow As Boolean
    ' Nonzero overrides replace the values found from the stack geometry and design inputs.
    Public Property O_Slope As Double
    ''' <summary>
    ''' When nonzero, Pressure shows this value instead of the pressure found at the floor.
    ''' </summary>
    Public Property O_PressureInternal As Double
    ''' <summary>
    ''' In inches. Besides replacing ID, it also sets StackOD to this value plus 2 inches.
    ''' </summary>
    Public Property O_StackID As Double
    ''' <summary>
    ''' When nonzero, it replaces ID divided by cos(Slope) as the long dimension of the plate.
    ''' </summary>
    Public Property O_StackIDLong As Double
    ''' <summary>
    ''' Used directly as Ts in inches, bypassing the thickness lookup.
    ''' </summary>
    Public Property O_Ts As Double
    ''' <summary>
    ''' When nonzero, it replaces the shell material's hot allowable stress in Sas.
    ''' </summary>
    Public Property O_Sas As Double
    ''' <summary>
    ''' Builds every input and derived field as a Units or UI object bound to this instance. Each
    ''' SetVisibility lambda hides fields that do not apply to the current FloorType. Each
    ''' BaseOverrideGet computes a read-only value from other fields whenever it is read. Defaults
    ''' must run last: it sets FloorType, whose setter calls Validate, and Validate touches nearly
    ''' every field created here.
    ''' </summary>
    Public Sub New()
        FloorTypeUI = New UIDropDown(Me, "FloorType", "Type", $"Select the type of floor or head that is being used.{Environment.NewLine}{Environment.NewLine}Flat Plate - Flat plate that could be on an incline.{Environment.NewLine}{Environment.NewLine}2:1 Elliptical - A head used with pressure vessels that has a head width that is four times its depth.{Environment.NewLine}{Environment.NewLine}Flanged & Dished (F&D) - This is a popular head used with pressure vessels because it has flatter and has a lower profile.{Environment.NewLine}{Environment.NewLine}Hemispherical - This head is half of a sphere and is idea for pressures; however it is not typically used in the base of a stack due to it's large depth.", "FloorTypeUI") With {.Description = "Floor Type", .BindItemSource = "FloorTypeList"}

        Material = New ClsMaterial
        DensityOverride = 0
        U = 0.3

        MaterialUI = New UIButton(Me, "MaterialSpec", "Matl", "Click to Select the Floor Material", "MaterialUI") With {.Description = "Floor Material", .ClickMethod = AddressOf MaterialClick, .SetVisibility = Function(x As ClsFloor) x.IsFloor}

        Pitch = New Units.Angular(Me, "Pitch", "Pitch of Floor ", "Enter the Pitch of the floor, which is the rise that occurs in a distance of 12. When this field is changed the slope is automatically updated.", PublicConst.Sign.UnSigned, "Pitch") With {.SetVisibility = Function(x As ClsFloor) x.IsFlat, .Col0Color = Brushes.LightBlue, .SetDefaultPitch = True}
        ' Slope stores no angle of its own. Reading it returns O_Slope when that is nonzero,
        ' otherwise Pitch's angle in degrees. Writing it goes into Pitch, so the two always
        ' describe the same angle.
        Slope = New Units.Angular(Me, "Slope", "Slope of Floor", "Enter teh slope of the floor. When this value is entered the pitch is automatically updated accordingly.", PublicConst.Sign.UnSigned, "Slope") With {.SetVisibility = Function(x As ClsFloor) x.IsFlat, .Col0Color = Brushes.LightBlue, .BaseOverrideGet = Function(x As ClsFloor) If(x.O_Slope.IsNotZero, x.O_Slope, CDbl(x.Pitch.Degrees)), .BaseOverrideSet = Sub(x As ClsFloor, Value As Double) x.Pitch.Degrees.Value = Value}

        ElevUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elev", $"Enter the floor/head elevation, which is defined as follows: {Environment.NewLine}{Environment.NewLine}Flat Plate - The lowest point for the top of the floor.  If the floor is inclined then this would be the elevation where the lowest point of the incline intersects the stack ID (Top Side). {Environment.NewLine}{Environment.NewLine}2:1 Elliptical, Flanged & Dished and Hemispherical - This is the elevation where the head would weld to a straight flange, if there were a straight flange.  For the purposes of this analysis no straight flange is specified since any straight flange would be an integral portion of the stack shell.", "ElevUI") With {.Description = "Elevation of Floor", .SetVisibility = Function(x As ClsFloor) x.IsFloor}

        T = New Units.Length(Me, "T", "Floor Thickness", "Enter Thickness of floor.", PublicConst.Sign.UnSigned, "T") With {.Col0Color = Brushes.LightGoldenrodYellow, .SetVisibility = Function(x As ClsFloor) x.IsFloor}
        ' Read-only. Its value comes from TrBaseValue, which asks the thickness calculator that
        ' matches FloorType.
        Tr = New Units.Length(Me, Html.Subscript("T", "r"), "Calculated Required Thickness", $"The calculated required thickness of the head determined from ASME Sec VIII, Div. 1, UG-32 for 2:1 Elliptical, Flanged & Dished and Hemispherical and UG-34 for Flat Plate.", PublicConst.Sign.UnSigned, "Tr") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGoldenrodYellow, .BaseOverride = NameOf(TrBaseValue)}
        CA = New Units.Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance that Is to be applied to the floor.  This Is the total corrosion allowance which will be applied to only one surface of the plate.", PublicConst.Sign.UnSigned, "CA") With {.SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGoldenrodYellow}
        E = New Units.Dimensionless(Me, "E", "Floor Joint Efficiency", "The joint efficiency to be used for the floor design. Refer to the pressure vessel standard ASME Sec. VIII Div. 1 for more definitive guidance, but generally the value ranges from 0.7 To 1.0. The most conservative value would be 0.7.", PublicConst.Sign.UnSigned, "E") With {.SetVisibility = Function(x As ClsFloor) x.IsFloor}

        ' Read-only for heads. For Flanged & Dished it equals the stack OD and for Hemispherical
        ' half the ID, both in inches. For the other types it falls back to the value already
        ' stored in the field.
        DishRadius = New Units.Length(Me, "L", "Dish Radius", "Radius Of the Dished portion Of the head.", PublicConst.Sign.UnSigned, "DishRadius") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor AndAlso Not x.IsFlat, .BaseOverrideGet = Function(x As ClsFloor)
                                                                                                                                                                                                                                                                Select Case x.FloorType
                                                                                                                                                                                                                                                                    Case "Flanged & Dished"
                                                                                                                                                                                                                                                                        Return CDbl(x.StackOD.Inches)
                                                                                                                                                                                                                                                                    Case "Hemispherical"
                                                                                                                                                                                                                                                                        Return x.ID.Inches * 0.5
                                                                                                                                                                                                                                                                    Case Else
                                                                                                                                                                                                                                                                        Return x.DishRadius.NativeValue
                                                                                                                                                                                                                                                                End Select
                                                                                                                                                                                                                                                            End Function}

        Orientation = New Units.Angular(Me, "Orien", "Orientation Of Floor", "Specify the orientation Of the axis that runs through the center Of the plat from the high To low point. This Is only used For graphical purposes And has no impact On the calculations.", PublicConst.Sign.UnSigned, "Orientation") With {.SetVisibility = Function(x As ClsFloor) x.IsFlat}

        LiveLoad = New Units.WindPress(Me, "Live", "Live Load", "Enter any live load To be considered On the floor.  This Is Not combined With any internal pressure that Is included.", PublicConst.Sign.UnSigned, "LiveLoad") With {.SetVisibility = Function(x As ClsFloor) x.IsFloor}
        ' Pounds per square foot times area in square feet. For example, 150 psf on a 78.54 ft²
        ' floor gives 11,781 lb.
        LiveLoadTot = New Units.Force(Me, Html.Subscript("W", "live"), "Total Live Load", "The total live load On the floor which Is automatically calculated based upon the other parameters specified by the user.", PublicConst.Sign.UnSigned, "LiveLoadTot") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen, .BaseOverrideGet = Function(x As ClsFloor) x.LiveLoad.Psf * x.Area.SquareFeet}

        Pressure = New Units.Stress(Me, "P", "Internal Pressure", "The internal pressure acting On the head, which Is entered in the 'Design' 'Internal Pressure' menu.", PublicConst.Sign.UnSigned, "Pressure") With {.BaseOverrideGet = Function(x As ClsFloor) If(x.O_PressureInternal.IsNotZero, x.O_PressureInternal, x.PressureInternal().Pressure), .SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .SetDefaultPsiKPa = True}
        ' Pressure in psi times area in square inches gives pounds. For example, 10 psi on 11,310
        ' in² gives 113,100 lb.
        PressureTot = New Units.Force(Me, Html.Subscript("W", "press"), "Vertical Load due to Pressure", "Total vertical load attributed to the pressure acting on the floor.", PublicConst.Sign.UnSigned, "PressureTot") With {.BaseOverrideGet = Function(x As ClsFloor) x.Pressure.PSI * x.Area.SquareInches, .SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen}
        ' Spreads the total vertical load over the plan area. For example, 12,583 lb over 11,310
        ' in² is about 1.11 psi. This is the pressure handed to the thickness calculators.
        PressureEff = New Units.Stress(Me, Html.Subscript("P", "eff"), "Total Effective Pressure on Floor", "The effective pressure acting on the plate when combining dead, live and pressure.", PublicConst.Sign.UnSigned, "PressureEff") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .BaseOverrideGet = Function(x As ClsFloor) x.WeightTot.Pounds / Area.SquareInches, .SetDefaultPsiKPa = True}

        ' Nonzero only for a flat plate; heads get 0 here.
        RefractoryWt = New Units.Weight(Me, Html.Subscript("W", "ref"), "Refractory weight", $"The weight of the refractory being supported on the floor.  This is entered on the Refractory menu, and is just shown here because it is used to calculate the {PressureEff}. This option is only applicable on a flat floor.", PublicConst.Sign.UnSigned, "RefractoryWt") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen, .BaseOverrideGet = Function(x As ClsFloor) If(x.IsFlat, x.Riser.Refractory.FloorWt(), 0)}

        DisableStress = New Units.Boolean(Me, "Disable", "Disable Stress Check", "Check to disable the stress check for the floor. This would be checked if the designer wanted to account for the weight of a floor, but the options within ValretroStack don't quite reflect the actual configuration of the floor being utilized.", "DisableStress") With {.SetVisibility = Function(x As ClsFloor) x.IsFloor}

        WtOver = New Units.Boolean(Me, Html.Subscript("W", "over"), "Override Floor Dead Weight", "Check to override automatically calculated floor weight and manually enter it instead.", "WtOver") With {.SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen}
        ' The value comes from WeightValue. The field can be edited only while WtOver is checked.
        Weight = New Units.Weight(Me, Html.Subscript("W", "dead"), "Floor Dead Weight", $"Dead weight of floor. This weight is automatically estimated, unless the {WtOver} is checked and then the user manually enters the weight. This weight is considered a 'Dead' load. The weight of a flat plate option is calculated, the weights of other heads are determined using the weight data from the 'Pressure Vessel Handbook' 11th edition by Megysey. The handbook assumes straight flanges of 2 inch [51 mm] for 2:1 Elliptical and 1.5 inch [38.1 mm] for Flanged & Dished. Since the straight flange would be part of the stack shell and already considered in the shell weight calculations, the straight flange weights are removed from those taken from the Pressure Vessel Handbook.", PublicConst.Sign.UnSigned, "Weight") With {.BaseOverride = NameOf(WeightValue), .SetEnable = Function(x As ClsFloor) x.WtOver.Value, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen}

        ' Sum of the dead, live, pressure and refractory loads in pounds. It feeds PressureEff.
        WeightTot = New Units.Force(Me, Html.Subscript("W", "tot"), $"Total Vertical Load: {Weight}+{PressureTot}+{LiveLoadTot}+{RefractoryWt}", "Total vertical load acting on the floor.", PublicConst.Sign.UnSigned, "WeightTot") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightGreen, .BaseOverrideGet = Function(x As ClsFloor) x.Weight.Lb + x.LiveLoadTot.Pounds + x.PressureTot.Pounds + x.RefractoryWt.Lb}
        ' When O_StackID is nonzero it is used, in inches. Otherwise the ID is looked up at the
        ' floor elevation.
        ID = New Units.Length(Me, "ID", "Stack ID", "ID of the stack at the floor location.  This is determined automatically based upon the stack dimensions that have been specified.", PublicConst.Sign.UnSigned, "ID") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightYellow, .SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As ClsFloor) If(x.O_StackID.IsNotZero, Units.Length.From.Inches(x.O_StackID).Value, FindID(x.Elevation, 0).Inches.Value)}

        ' The thickness is looked up 0.01 above the floor elevation, so it is taken from the shell
        ' just above the floor.
        Ts = New Units.Length(Me, Html.Subscript("T", "s"), "Nominal Stack Thickness", "Thickness of stack at the floor elevation, which is automatically determined.", PublicConst.Sign.UnSigned, "Ts") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightYellow, .BaseOverrideGet = Function(x As ClsFloor) If(x.O_Ts.IsNotZero, x.O_Ts, CDbl(FindThk(x.Elevation + 0.01, False, 0).Inches))}

        ' Length of the plate across its incline: ID divided by cos(Slope). For example, ID 120 in
        ' at 10° gives 120/0.9848 = 121.85 in. At 0° it equals the ID.
        _StackIDLong = New Units.Length(Me, Html.Subscript("ID", "long"), $"Long Dimension of Plate: {ID}/Cos({Slope})", Nothing, PublicConst.Sign.Signed, "StackIDLong") With {.BaseOverrideGet = Function(x As ClsFloor) If(x.O_StackIDLong.IsNotZero, x.O_StackIDLong, x.ID.Inches / Cos(x.Slope.Radians)), .SetDefaultFeetMeters = True}

        ' An inclined circular cut through a cylinder is an ellipse with semi-axes ID/2 and
        ' StackIDLong/2, so its area is π times their product. For example, a level floor with ID
        ' 120 in gives π·60·60 = 11,310 in², which is 78.54 ft².
        _Area = New Units.Area(Me, "A", $"Floor Surface Area: π•({ID}/2)•({StackIDLong}/2)", Nothing, PublicConst.Sign.Signed, "Area") With {.BaseOverrideGet = Function(x As ClsFloor) PI * (x.ID.Inches / 2) * (x.StackIDLong.Inches / 2), .SetDefaultFeetMeters = True}

        WeldTypeUI = New UIDropDown(Me, "WeldType", "Weld", "Select the type of weld for the floor. Refer to the help for the floor to see graphics illustrating these different types of welds for the floor.", "WeldTypeUI") With {.Description = "Weld Type", .SetVisibility = Function(x As ClsFloor) x.IsFlat, .BindItemSource = "WeldTypeList", .Col0Color = Brushes.LightPink}
        ' Hidden for User Specified welds, whose size is not checked here.
        Tw = New Units.Length(Me, Html.Subscript("T", "w"), "Weld Size", "Weld size required, refer to welding diagram provided in help for more detail.", PublicConst.Sign.UnSigned, "Tw") With {.SetVisibility = Function(x As ClsFloor) x.IsFlat And Not WeldType.In("User Specified"), .Col0Color = Brushes.LightPink}

        StackOD = New Units.Length(Me, "OD", "Stack OD", $"The stack Outer Diameter at the elevation specified. If the floor is a 2:1 Elliptical or Flanged & Dished then this is the OD that is automatically assumed for the head.", PublicConst.Sign.UnSigned, "StackOD") With {.SetEnable = Function(x As ClsFloor) False, .SetVisibility = Function(x As ClsFloor) x.IsFloor, .Col0Color = Brushes.LightYellow, .BaseOverrideGet = Function(x As ClsFloor) If(x.O_StackID.IsNotZero, Units.Length.From.Inches(x.O_StackID + 2).Value, FindOD(x.Elevation, 0).Inches.Value), .SetDefaultFeetMeters = True}

        ' DisableValidation is cleared just before Defaults so the Validate call triggered by the
        ' FloorType setter actually runs, now that every field exists.
        IncludeCylinderBelow = True
        LocalModel = False
        DisableValidation = False
        Defaults()
    End Sub
    ''' <summary>
    ''' Resets to no floor. FloorType "None" hides all floor fields and makes Validate skip the
    ''' floor checks. It also sets the joint efficiency to 1 and sets the layer names used for
    ''' drawing and for elevations.
    ''' </summary>
    Private Sub Defaults()
        FloorType = "None"
        E.Places3.Value = 1
        Layer = "Floor"
        LayerElevations = "Elevation Floor"
    End Sub
    ''' <summary>
    ''' Clear only reapplies these defaults. Other entered values, such as T or CA, are kept.
    ''' </summary>
    Public Sub Clear()
        Defaults()
    End Sub
    ''' <summary>
    ''' Any type other than "None" counts as a floor. IsFlat additionally requires "Flat Plate".
    ''' </summary>
    Public ReadOnly Property IsFloor As Boolean
        Get
            Return Not FloorType.In("None")
        End Get
    End Property
    Public ReadOnly Property IsFlat As Boolean
        Get
            Return IsFloor AndAlso FloorType.In("Flat Plate")
        End Get
    End Property
    Public Property FloorType As String
        Get
            Return _FloorType
        End Get
        Set(value As String)
            ' The value is passed through MustBeIn against FloorTypeList before it is stored.
            ' Every change revalidates, so visibility, the key diagram and the derived values
            ' refresh.
            _FloorType = value.MustBeIn(FloorTypeList, Nothing)
            Validate()
        End Set
    End Property
    Public ReadOnly Property FloorTypeList As IEnumerable(Of String)
        Get
            Return {"None", "Flat Plate", "2:1 Elliptical", "Flanged & Dished", "Hemispherical"}
        End Get
    End Property
    Public Property FloorTypeUI As UIDropDown
    ''' <summary>
    ''' Writing sets both the material specification and its override.
    ''' </summary>
    Public Property MaterialSpec As String
        Get
            Return Material.MaterialSpecification
        End Get
        Set(value As String)
            Material.MaterialSpecification = value
            Material.MaterialSpecificationOverride = value
        End Set
    End Property
    Private Property MaterialOverride As Boolean
        Get
            Return Material.Override
        End Get
        Set(value As Boolean)
            Material.Override.Value = value
        End Set
    End Property

    Public Property TempH As Double
        Get
            Return Material.Temperature.Fahrenheit
        End Get
        Set(value As Double)
            Material.Temperature.Fahrenheit.Value = value
        End Set
    End Property
    ''' <summary>
    ''' A nonzero value replaces the material density in Density. Zero means the material's density
    ''' is used.
    ''' </summary>
    Public Property DensityOverride As Double
    ''' <summary>
    ''' The setter writes the material density, not DensityOverride, so a nonzero override still
    ''' takes precedence on read. The value is per cubic foot.
    ''' </summary>
    Public Property Density As Double
        Get
            Return If(DensityOverride.IsNotZero, DensityOverride, Material.DensityValue)
        End Get
        Set(Value As Double)
            Material.DensityValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Built fresh on each call from the floor material's hot allowable stress. It is passed to all
    ''' four thickness calculators.
    ''' </summary>
    Private Function Sa() As Parameter
        Return New Parameter(Html.Subscript("S", "a"), "Floor Hot Allowable Tensile Stress", Material.Hot_Sa, PublicUnits.Unit.Stress.Psi_KPa, "ENGLISH")
    End Function
    Public Property U As Double
    ''' <summary>
    ''' The live load reported to the stack is LiveLoadTot in pounds.
    ''' </summary>
    Public Overrides ReadOnly Property WeightLive As Double
        Get
            Return LiveLoadTot.Pounds
        End Get
    End Property
    Public Property MaterialUI As UIButton

    ''' <summary>
    ''' Hides four material fields the floor does not use before opening the editor. It revalidates
    ''' only when the edit is accepted.
    ''' </summary>
    Private Sub MaterialClick()

        Material.Alpha.SetVisibility = Function(x) False
        Material.Fu.SetVisibility = Function(x) False
        Material.E.SetVisibility = Function(x) False
        Material.Fy.SetVisibility = Function(x) False
        If WPFUserInput.Edit(Material, "Material", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            Validate()
        End If
    End Sub
    Public Property Pitch As Units.Angular
    Public Property Slope As Units.Angular
    ''' <summary>
    ''' The top of the floor is its elevation, and ElevBot subtracts Depth from it. Both setters
    ''' ignore the value, so these two are derived only.
    ''' </summary>
    Public Overrides Property TopElev As Double
        Get
            Return Elevation
        End Get
        Set(Value As Double)
        End Set
    End Property

    Public Overrides Property ElevBot As Double
        Get
            Return Elevation - Depth
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Overrides Property ElevUI As UIEntry

    ''' <summary>
    ''' Vertical extent below Elevation in feet, used by ElevBot, validation, drawing and label
    ''' placement. A flat plate gives ID·tan(Slope), for example 10 ft at 10° gives 1.763 ft, and
    ''' exactly 0 when level. Elliptical adds T to a quarter of the ID, and hemispherical adds T to
    ''' half of it. Flanged &amp; Dished is linear in OD and T: OD 10.1 ft with T 0.05 ft gives
    ''' 1.954 − 0.023 = 1.932 ft.
    ''' </summary>
    Private ReadOnly Property Depth As Double
        Get
            Select Case FloorType
                Case "Flat Plate"
                    Return If(Slope.Degrees.IsZero(), 0, 1 * ID.Feet * Tan(Slope.Radians))
                Case "Flanged & Dished"
                    Return 0.1935 * StackOD.Feet - 0.455 * T.Feet
                Case "2:1 Elliptical"
                    Return ID.Feet / 4 + T.Feet
                Case "Hemispherical"
                    Return ID.Feet / 2 + T.Feet
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public Property T As Units.Length

    ''' <summary>
    ''' Feeds Tr's displayed value by asking the calculator for the current FloorType, and returns 0
    ''' for "None". The setter discards its value because Tr is read-only.
    ''' </summary>
    Public Property TrBaseValue As Double
        Get
            Select Case FloorType
                Case "Flat Plate"
                    Return FlatPlate.Tr
                Case "2:1 Elliptical"
                    Return Elliptical.Tr
                Case "Flanged & Dished"
                    Return FlangeDished.Tr
                Case "Hemispherical"
                    Return Hemispherical.Tr
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Double)

        End Set
    End Property
    Public Property Tr As Units.Length 'used for the calculation of the required thickness of the floor
    ''' <summary>
    ''' Same selection as TrBaseValue, but it returns the Parameter itself so reports can show the
    ''' formula and units. For "None" it returns a zero parameter.
    ''' </summary>
    Private Function ParamTr() As Parameter
        Select Case FloorType
            Case "Flat Plate"
                Return FlatPlate.Tr
            Case "2:1 Elliptical"
                Return Elliptical.Tr
            Case "Flanged & Dished"
                Return FlangeDished.Tr
            Case "Hemispherical"
                Return Hemispherical.Tr
            Case Else
                Return New Parameter("Parameter", 0)
        End Select
    End Function
    Public Property CA As Units.Length
    Public Property E As Units.Dimensionless
    Public Property DishRadius As Units.Length
    Public Property Orientation As Units.Angular
    Public Property LiveLoad As Units.WindPress
    Public Property LiveLoadTot As Units.Force
    Public Property Pressure As Units.Stress
    Private Function PressureInternal() As ClsPressure
        Return MyBase.Riser.Pressures.Find_Press(Elevation + 0.1) 'Find the pressure at the top of the floor
    End Function
    Public Property PressureTot As Units.Force
    Public Property PressureEff As Units.Stress
    Public Property RefractoryWt As Units.Weight
    Public Property DisableStress As Units.Boolean
    Public Property WtOver As Units.Boolean
    ''' <summary>
    ''' Looks up the weight grid for HeadType; an unknown type gives 0. It interpolates on Thk in
    ''' inches and on the ID converted from feet to inches. When IncludeStraightFlange is False, it
    ''' subtracts the ring of straight flange included in the table weight. That ring is 2 in long
    ''' for 2:1 Elliptical, 1.5 in for Flanged &amp; Dished, and nothing for Hemispherical.
    ''' </summary>
    Public Function GetHeadWeight(HeadType As String, ID_ft As Double, Thk As Double, IncludeStraightFlange As Boolean) As Double
        If Not HeadWeightsDict.ContainsKey(HeadType) Then
            Return 0
        End If
        Dim Dict = HeadWeightsDict(HeadType)
        Dim TableWeight = List_InterpolateDouble(Dict.ColValues, Dict.RowValues, Dict.DataMatrix, Thk, ID_ft * 12, True)
        Dim StraightFlange As Double
        Select Case HeadType
            Case "2:1 Elliptical"
                StraightFlange = 2.0
            Case "Flanged & Dished"
                StraightFlange = 1.5
            Case Else
                StraightFlange = 0
        End Select
        ' Ring area times flange length gives in³, and Density per ft³ divided by 1728 converts to
        ' pounds. For example, an elliptical head with ID 5 ft and Thk 0.5 in gives π/4·(61² −
        ' 60²)·2 = 190.07 in³, and 190.07·490/1728 removes 53.9 lb.
        Dim StraightFlangeWeight = PI / 4 * ((ID_ft * 12 + 2 * Thk) ^ 2 - (ID_ft * 12) ^ 2) * StraightFlange * Density / 1728 'Density is per ft3, the dimensions are in inches, so convert
        If IncludeStraightFlange Then
            Return TableWeight
        Else
            Return TableWeight - StraightFlangeWeight
        End If
    End Function
    ''' <summary>
    ''' With WtOver checked, this returns the entered weight; otherwise it estimates one. A zero
    ''' density is replaced by 490 and written back to the material, so reading the weight can
    ''' change Density. A flat plate weighs area in ft² times thickness in ft times density, for
    ''' example 78.54·(0.25/12)·490 ≈ 802 lb. Heads use the table weight without the straight
    ''' flange.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get
            If WtOver Then
                Return _WeightValue
            Else
                If Density.IsZero Then
                    Density = 490 'Density of Steel lb/ft3
                End If
                Select Case FloorType
                    Case "Flat Plate"
                        Return Area.SquareFeet * T.Feet * Density
                    Case "2:1 Elliptical", "Flanged & Dished", "Hemispherical"
                        Return GetHeadWeight(FloorType, ID.Feet, T.Inches, False)
                    Case Else
                        Return 0
                End Select
            End If
        End Get
        Set(value As Double)
            ' The stored value is used only while WtOver is checked.
            _WeightValue = value
            Validate()
        End Set
    End Property
    Public Overrides Property Weight As Units.Weight


    Private ReadOnly Property Area As Units.Area
    ''' <summary>
    ''' Always returns the floor elevation. A value set through the setter is overwritten on the
    ''' next read.
    ''' </summary>
    Public Overrides Property COG As Double
        Get
            _COG = Elevation
            Return _COG 'This is the elevation
        End Get
        Set(value As Double)
            _COG = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the dead and live entries keyed "Dead" and "Live"; TOCLevel is not used.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Return New Dictionary(Of String, WeightDetails) From {{"Dead", Wt_COG()}, {"Live", Wt_COG_Live()}}
    End Function
    ''' <summary>
    ''' Returns empty details when there is no floor. Otherwise it returns one joint load of the
    ''' full dead weight at the floor elevation, so the whole floor acts as a point load on the
    ''' stack.
    ''' </summary>
    Private Function Wt_COG() As WeightDetails
        If FloorType = "None" Then Return New WeightDetails()
        Dim Wt = New WeightDetails("Dead", Header, Weight.Lb, Elevation, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)
        Wt.MemberJointLoads.AddJointLd("Floor", Elevation, Weight.Lb, "Dead", Weight.Lb, "Floor", True)
        Return Wt
    End Function
    ''' <summary>
    ''' Same as Wt_COG, but carries the live load from LiveLoadTot.
    ''' </summary>
    Private Function Wt_COG_Live() As WeightDetails
        If FloorType = "None" Then Return New WeightDetails()
        Dim Wt = New WeightDetails("Live", Header, WeightLive, Elevation, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)
        Wt.MemberJointLoads.AddJointLd("Floor", Elevation, WeightLive, "Live", WeightLive, "Floor", True)
        Return Wt
    End Function
    Public Property WeightTot As Units.Force
    Public Property ID As Units.Length
    Public Property Ts As Units.Length
    Public ReadOnly Property StackIDLong As Units.Length
    Public Property WeldType As String
        Get
            Return _WeldType
        End Get
        Set(value As String)
            ' As with FloorType, the value is checked against its list before it is stored, and
            ' then the floor is revalidated.
            _WeldType = value.MustBeIn(WeldTypeList, Nothing)
            Validate()
        End Set
    End Property
    Private _WeldType As String = WeldTypeList.FirstOrDefault
    Public ReadOnly Property WeldTypeList As IEnumerable(Of String)
        Get
            Return {"Double Fillets", "Penetration", "User Specified"}
        End Get
    End Property
    Public Property WeldTypeUI As UIDropDown
    Public Property Tw As Units.Length
    ''' <summary>
    ''' Minimum weld size in inches for a flat plate. Double fillets need the shell thickness Ts.
    ''' Penetration welds need Min(T, Max(2·Tr, 1.2·Ts)); for example, T 0.5, Tr 0.2 and Ts 0.25
    ''' give Min(0.5, Max(0.4, 0.3)) = 0.4 in. User Specified returns Nothing, and the callers skip
    ''' that weld type before using the result.
    ''' </summary>
    Private Function Tw_min() As Parameter
        Select Case WeldType
            Case "Double Fillets"
                Return New Parameter(Html.Subscript("T", "w_min"), $"Minimum Fillet weld Size: {Ts}", Ts.Inches, PublicUnits.Unit.Length.In_mm)
            Case "Penetration"
                Return New Parameter(Html.Subscript("T", "w_min"), $"Minimum Fillet weld Size: Min[{T}, Max(2•{ParamTr()},1.2•{Ts})]", Min(T.Inches, Max(2 * Tr.Inches, 1.2 * Ts.Inches)), PublicUnits.Unit.Length.In_mm, "ENGLISH")
            Case Else
                Return Nothing
        End Select
    End Function
    Public Property StackOD As Units.Length
#End Region
#Region "Interfaces"
    ''' <summary>
    ''' Entries in the order they are handed to the editor and to the help builder. A new field
    ''' appears in either only if it is added here.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {FloorTypeUI, MaterialUI, ElevUI, StackOD, ID, Ts, Pitch, Slope, Orientation, DishRadius, T, CA, E, Tr, WeldTypeUI, Tw, LiveLoad, Pressure, WtOver, Weight, PressureTot, LiveLoadTot, RefractoryWt, WeightTot, PressureEff, DisableStress}
        End Get
    End Property
    ''' <summary>
    ''' Adds introductory text and two diagrams, then the standard help built from UIEntries.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Out = New ClsOutput_Collection
            Out.AddLineMulti("The floor is used to enter a false floor or head in the bottom of the stack. There are many different variations on floors in stacks, and this template is intended for a basic floor constructed with flat plate that may be on an incline to permit liquids to drain out of the stack. If the floor is supporting something heavy such as high density refractory or brick, then it may be necessary to add stiffeners to the plate. This template is not capable of designing a flat plate with stiffeners and so the designer will need to design that outside of this template; however, this template can still be used to easily account for the weight of the floor.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Out.AddBlank()
            Out.AddImage("FloorFlat", 350, HorizontalAlignment.Center)
            Out.AddBlank()

            Out.AddLineMulti("There are some instances where there is a pressure vessel and so the 'Floor' is actually a formed head that is suitable for containing pressure.  ValretroStack is not a pressure vessel designing tool, there are many commercial software tools available which provide a far more in-depth design of pressure vessels. ValretroStack does however perform some basic checks when a head is selected that will calculate the required thickness for the head using the rules of ASME Sec. VIII, Div. 1. ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Out.AddBlank()
            Out.AddImage("FloorHead", 350, HorizontalAlignment.Center)
            Out.AddBlank()

            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Floor", "Floor", "", "Floor for Stack", Out.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Returns empty output when there is no floor. Otherwise the echo is titled with the riser
    ''' type.
    ''' </summary>
    Public Function InputEcho(ByVal TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        If FloorType = "None" Then Return New ClsOutput_Collection
        Return InputEchoBuilder.Standard(Me, TOCLevel, $"{Riser.RiserType}Floor", $"{Riser.RiserType}Floor:", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False)
    End Function
    ''' <summary>
    ''' DisableValidation stays set for the duration, so any Validate reached while this one runs
    ''' returns at once. Errors are cleared first, so only current problems remain. Checks run only
    ''' for a real floor, and the thickness checks run only while the stress check is enabled.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        Header = "Floor"
        If Not FloorType.In("None") Then

            If DisableStress = False Then
                ' T must be positive, must exceed CA, and must reach the calculated Tr, each
                ' within 0.01.
                T.Inches.ValueMeets(">", 0, "", True, False, 0.01)
                T.ValueMeets(">", CA, "", False, False, 0.01)
                T.Inches.ValueMeets(">=", Tr.Inches, $"Thickness does not meet minimum calculated thickness based upon values entered.", False, False, 0.01)
            End If

            CA.Inches.ValueMeets("<", T, $"{CA} Must be less Than {T}", True, False, 0.01)

            ' Elevation must exceed Depth so the bottom of the floor stays above elevation zero. A
            ' flat plate must also sit below the riser height by at least Depth, so its raised
            ' edge stays within the riser.
            ValueMeets("Elevation", Elevation, ">", Depth, PublicUnits.Unit.Elevation.Flex3, Header, "", True, False, 0.01)
            If FloorType = "Flat Plate" Then
                ValueMeets("Elevation", Elevation, "<", RiserHt - Depth, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)
            End If
            ' Joint efficiency must lie between 0 and 1, with 0.7 to 1.0 as the expected band.
            E.Places3.AcceptableRange(0, 1, 0.7, 1.0, ">", "<=", ">=", "<=", True)

            If GlobalValretroStack.StackSys.Codes.Code_Stress.In("STS16", "STS21") Then 'ASME STS-1 2016 and 2021 recommend a 150 psf [7.18 kPa] (Sec. 4.3.2) live load for a floor
                LiveLoad.Psf.ValueMeets(">=", 150, $"ASME STS-1 has been selected and in {Ref.Sec}4.3.2 it recommends a minimum live load of 150 psf [7.18 kPa].", True, True, 0.01)
            End If


            ' The weld size is compared with Tw_min only for the two weld types this class checks.
            If FloorType = "Flat Plate" AndAlso Not WeldType.In("User Specified") Then
                Tw.Inches.ValueMeets(">=", Tw_min, "Does not meet the minimum required weld size", True, False, 0.01)
            End If
        End If
        ' After the checks, notifications refresh the key diagram and every derived field, since
        ' their values depend on what just changed. RaiseModelUpdated then signals the model
        ' change.
        RaisePropertyChanged(NameOf(ImgKeyDiagramVisible))
        RaisePropertyChanged(NameOf(ImgKeyDiagramSource))

        T.RaisePropertyChanged()
        StackOD.RaisePropertyChanged()
        ID.RaisePropertyChanged()
        Ts.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(Tr))
        RaisePropertyChanged(NameOf(Tw_min))
        Pitch.RaisePropertyChanged()
        Slope.RaisePropertyChanged()
        Weight.RaisePropertyChanged()
        CA.RaisePropertyChanged()
        WeightTot.RaisePropertyChanged()
        Pressure.RaisePropertyChanged()
        LiveLoadTot.RaisePropertyChanged()
        PressureEff.RaisePropertyChanged()

        IEntryHelper.RaisePropertyChangedAll(Me)
        RaiseModelUpdated()
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Each entry is keyed by the prefix plus "_Floor_" and a field name, and carries a default
    ''' value. The material uses a nested prefix so its keys stay under the floor's keys.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        prefix &= "_Floor_"
        LineIO($"{prefix}FloorType", FloorType, "None")
        Slope.Degrees.LineIO($"{prefix}Slope", 0)
        LineIO($"{prefix}Elev", Elevation, 0)

        T.Inches.LineIO($"{prefix}T", 0)
        CA.Inches.LineIO($"{prefix}CA", 0)
        E.Places3.LineIO($"{prefix}E", 1)
        Orientation.Degrees.LineIO($"{prefix}Orientation", 0)
        DishRadius.Inches.LineIO($"{prefix}DishRadius", 0)
        LineIO($"{prefix}WeldType", WeldType, "Double Fillets")
        Tw.Inches.LineIO($"{prefix}Tw", 0)

        DisableStress.All.LineIO($"{prefix}DisableStress", False)
        LiveLoad.Psf.LineIO($"{prefix}LiveLoad", 0)

        WtOver.All.LineIO($"{prefix}WtOver", False)
        Weight.Lb.LineIO($"{prefix}Weight", 0)

        Material.FileIO($"{prefix}Material_")
    End Sub
    ''' <summary>
    ''' Because this is an Async Sub, callers cannot await it, and any exception is swallowed.
    ''' LocalModel is raised around the background Entities call so the floor is drawn with
    ''' dimensions and shell and without the global elevation shift, then it is cleared. Entities
    ''' are added only when the viewport is loaded.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough>
    Public Async Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional ByVal UpdateTextArrowSliders As Boolean = True) Implements IModelBuild.ModelBuild
        Try
            ValretroLog.ValretroLogAppend("Start Panels.Model3d Method.", False)
            If Eyeshot3D.VPDesign.IsLoaded Then
                Eyeshot3D.BuildLayers({"Floor", "Stack", "Dimensions"})
                LocalModel = True
                Dim allEntities = Await Task.Run(Function() Entities(Nothing))
                LocalModel = False
                If allEntities IsNot Nothing Then
                    Eyeshot3D.VPDesign.Entities.AddRange(allEntities)
                    Eyeshot3D.Update(UpdateTextArrowSliders)
                    ValretroLog.ValretroLogAppend("End Panels.Model3d Method.", False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks the solid builder for FloorType; "None" leaves the list empty. Any exception is logged
    ''' and whatever was built so far is returned.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Dim Ents As New EntityList

        Try
            Dim IncludeDimensionsFlat = LocalModel
            Dim IncludeDimensionsHeads = LocalModel

            Select Case FloorType
                Case "Flat Plate"
                    Ents = EntitiesFlat(IncludeDimensionsFlat)
                Case "2:1 Elliptical"
                    Ents = EntitiesElliptical()
                Case "Flanged & Dished"
                    Ents = EntitiesFlangeDished()
                Case "Hemispherical"
                    Ents = EntitiesHemispherical()
            End Select

            'Add the stack shell around the floor
            If IncludeDimensionsHeads Then
                ' With IncludeCylinderBelow, the shell reaches Depth below the floor, at least 1
                ' ft but never more than Elevation; for example, Elevation 20 with Depth 1.763
                ' gives 1.763. Otherwise it is the plate's vertical thickness. The cylinder also
                ' extends TextHt above, which is at least 1 ft.
                Dim CylHt = If(IncludeCylinderBelow, Math.Min(Elevation, Max(1, Depth)), T.Feet * Cos(Slope.Radians))
                Dim TextHt = Math.Max(1, Depth)

                Ents.Add(Eyeshot_Methods.DrawCone(StackOD.Feet, StackOD.Feet, Ts.Feet, CylHt + TextHt, 0, Elevation - CylHt, 0), "Stack")
            End If

            ' Outside the local model, entities are shifted vertically by the global reference
            ' elevation adjustment. Adjust then moves them to its origin.
            If Not LocalModel And Ents.HasItems Then
                Ents.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)
            End If

            If Adjust IsNot Nothing Then
                Adjust.TranslateOrigin(Ents)
            End If
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Floor (Exception): " & ex.Message, False)
        End Try
        Return Ents
    End Function
    ''' <summary>
    ''' Builds the plate at the origin, tilts and trims it, then lifts it into place. Returns an
    ''' empty list when T is zero.
    ''' </summary>
    Private Function EntitiesFlat(Optional IncludeDimensions As Boolean = False) As EntityList
        Dim Ents As New EntityList
        If T.IsZero Then Return Ents

        ' The ellipse lies in the XZ plane with its long axis along X. Extruding by −T along Y
        ' puts the thickness below the top surface.
        Dim PlateOutline = New CompositeCurve(New Ellipse(Plane.XZ, StackIDLong.Feet / 2, ID.Feet / 2))
        Dim Reg = New Region(PlateOutline)
        Dim PlateSolid = Reg.ExtrudeAsSolid(New Vector3D(0, -T.Feet, 0), 0.001)

        ' First tilts about Z by the slope, so the long axis rises toward one end. Then it turns
        ' about the vertical Y axis by Orientation, which affects only the drawing.
        PlateSolid.Rotate(-Slope.Radians, New Vector3D(0, 0, 1))
        PlateSolid.Rotate(Orientation.Radians, New Vector3D(0, 1, 0))

        'Cut Stack Hole out of the plate (with a little bit added so it intersects the plate)
        Dim InnerCircle = New CompositeCurve(New Circle(Plane.XZ, ID.Feet / 2))
        ' The ring between radius ID/2 and ID is removed from the plate, which trims away anything
        ' outside the cylinder bore.
        Dim OuterCircle = New CompositeCurve(New Circle(Plane.XZ, ID.Feet))

        Dim outerRegion = New Region(OuterCircle, InnerCircle)

        PlateSolid.ExtrudeRemove(outerRegion, StackIDLong.Feet / 2, 0.001)
        ' Removing half the long dimension both upward and downward covers the full height of the
        ' tilted plate.
        PlateSolid.ExtrudeRemove(outerRegion, -StackIDLong.Feet / 2, 0.001)

        ' The rotation was about the plate centre, which sits Depth/2 above the low edge. Lifting
        ' by Elevation + Depth/2 puts the low edge at Elevation; for example, Depth 1.763 puts the
        ' centre 0.88 ft above Elevation.
        PlateSolid.Translate(New Vector3D(0, Elevation + Depth / 2, 0))
        Ents.Add(PlateSolid, "Floor")

        If IncludeDimensions Then
            Dim TextStr = $"Flat Plate {T.DisplayUnit} thick on a {Slope.DisplayUnit} [{Pitch.DisplayUnit}:12 Pitch]"
            ' The label sits 1 ft below the bottom of the incline.
            Dim DimText = New Text(Plane.XY, TextStr, 0.2, Text.alignmentType.MiddleCenter) With {.InsertionPoint = New Point3D(0, Elevation - 1 - Depth, 0)}
            Ents.Add(DimText, "Dimensions")
        End If
        Return Ents
    End Function

    ''' <summary>
    ''' Each head is a cross-section in the XY plane, revolved a full turn about the vertical Y axis
    ''' through the origin.
    ''' </summary>
    Private Function EntitiesElliptical() As EntityList
        Dim Ents As New EntityList

        Dim solid = RegionElliptical.RevolveAsSolid(0, 2 * PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
        Ents.Add(solid, "Floor")
        Return Ents
    End Function
    Private Function EntitiesFlangeDished() As EntityList
        Dim Ents As New EntityList
        ' Without a dish radius there is nothing to revolve. A failure while building the solid
        ' leaves the list empty.
        If DishRadius.Feet.IsZero Then Return Ents

        Try
            Dim solid = RegionFlangeDished.RevolveAsSolid(0, 2 * PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
            Ents.Add(solid, "Floor")
        Catch ex As Exception

        End Try

        Return Ents
    End Function
    Private Function EntitiesHemispherical() As EntityList
        Dim Ents As New EntityList
        Dim solid = RegionHemispherical.RevolveAsSolid(0, 2 * PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
        Ents.Add(solid, "Floor")
        Return Ents
    End Function


    ''' <summary>
    ''' Profile of a Flanged &amp; Dished head. A knuckle arc of radius 0.06·L, centred at STK_FLG,
    ''' meets a crown arc of radius L, and both are offset outward by T. Returns an empty region
    ''' when L is zero or construction fails.
    ''' </summary>
    Private Function RegionFlangeDished() As Region
        Dim Reg = New Region


        Dim L = DishRadius.Feet
        If L.IsZero Then Return Reg
        Try

            Dim knuckleR = 0.06 * L
            'Figure out angle of region by setting OD dim line at ID
            Dim theta = Acos((ID.Feet / 2 - knuckleR) / (L - knuckleR))

            Dim STK_OD = New Point3D(ID.Feet / 2 + T.Feet, Elevation, 0)
            Dim ST_ID = New Point3D(ID.Feet / 2, Elevation, 0)
            Dim STK_FLG = New Point3D(ID.Feet / 2 - knuckleR, Elevation, 0)
            Dim KNUCKLE1 = STK_FLG + New Point3D(knuckleR * Cos(theta), -knuckleR * Sin(theta), 0)
            ' KNUCKLE2 is the crown centre, L from KNUCKLE1 along the knuckle radius, so the two
            ' arcs are tangent there. The theta above makes its x equal ID/2 − kr − (L − kr)·cosθ
            ' = 0, which is on the revolve axis. For example, ID 10 and L 10.1 give kr 0.606, cosθ
            ' = 4.394/9.494 = 0.463, and θ ≈ 1.09 rad.
            Dim KNUCKLE2 = KNUCKLE1 + New Point3D(-L * Cos(theta), +L * Sin(theta), 0)
            ' The inner apex lies directly below the crown centre, and the outer apex is T lower.
            Dim KNUCKLE3 = KNUCKLE2 + New Point3D(0, -L, 0)
            Dim KNUCKLE3_OD = KNUCKLE3 + New Point3D(0, -T.Feet, 0)

            Dim lnE1 = New Line(ST_ID, STK_OD)
            Dim lnE3 = New Line(KNUCKLE3, KNUCKLE3_OD)

            Dim arcE2_flg = New Arc(STK_FLG, knuckleR, 0, -theta)
            Dim arcE2_OD = New Arc(STK_FLG, knuckleR + T.Feet, 0, -theta)
            Dim arcE3_knuckle = New Arc(KNUCKLE2, L, -theta, -PI / 2)
            Dim arcE3_knuckle_OD = New Arc(KNUCKLE2, L + T.Feet, -theta, -PI / 2)

            ' The curves run in order around the closed outline: flange line, inner knuckle, inner
            ' crown, apex line, outer crown, outer knuckle.
            Dim ccE = New CompositeCurve(lnE1, arcE2_flg, arcE3_knuckle, lnE3, arcE3_knuckle_OD, arcE2_OD)
            Reg = New Region(ccE)

        Catch ex As Exception
        End Try
        Return Reg
    End Function
    ''' <summary>
    ''' Inner quarter ellipse from (0, Elevation) with semi-axes ID/2 across and ID/4 deep; the
    ''' outer one adds T to both. Two short lines close the outline at the flange and at the axis.
    ''' For example, ID 10 ft puts the inner bottom 2.5 ft below Elevation.
    ''' </summary>
    Private Function RegionElliptical() As Region
        Dim BaseFlange = New Point3D(0, Elevation, 0)
        Dim STK_OD = New Point3D(ID.Feet / 2 + T.Feet, Elevation, 0)
        Dim ST_ID = New Point3D(ID.Feet / 2, Elevation, 0)
        Dim Bottom_OD = New Point3D(0, Elevation - ID.Feet / 4 - T.Feet, 0)
        Dim Bottom_ID = New Point3D(0, Elevation - ID.Feet / 4, 0)

        Dim lnE1 = New Line(ST_ID, STK_OD)
        Dim lnE2 = New Line(Bottom_ID, Bottom_OD)

        Dim arcE1 = New EllipticalArc(BaseFlange, ID.Feet / 2 + T.Feet, ID.Feet / 4 + T.Feet, 0, -PI / 2, False)
        Dim arcE2 = New EllipticalArc(BaseFlange, ID.Feet / 2, ID.Feet / 4, 0, -PI / 2, False)

        Dim ccE = New CompositeCurve(lnE1, arcE1, lnE2, arcE2)
        Dim regE = New Region(ccE)
        Return regE
    End Function
    ''' <summary>
    ''' Same layout as the elliptical profile, using circular quarter arcs of radius ID/2 and ID/2 +
    ''' T.
    ''' </summary>
    Private Function RegionHemispherical() As Region
        Dim BaseFlange = New Point3D(0, Elevation, 0)
        Dim STK_OD = New Point3D(ID.Feet / 2 + T.Feet, Elevation, 0)
        Dim ST_ID = New Point3D(ID.Feet / 2, Elevation, 0)
        Dim Bottom_OD = New Point3D(0, Elevation - ID.Feet / 2 - T.Feet, 0)
        Dim Bottom_ID = New Point3D(0, Elevation - ID.Feet / 2, 0)

        Dim lnE1 = New Line(ST_ID, STK_OD)
        Dim lnE2 = New Line(Bottom_ID, Bottom_OD)

        Dim arcE1 = New EllipticalArc(BaseFlange, ID.Feet / 2 + T.Feet, ID.Feet / 2 + T.Feet, 0, -PI / 2, False)
        Dim arcE2 = New EllipticalArc(BaseFlange, ID.Feet / 2, ID.Feet / 2, 0, -PI / 2, False)

        Dim ccE = New CompositeCurve(lnE1, arcE1, lnE2, arcE2)
        Dim regE = New Region(ccE)
        Return regE
    End Function
#End Region
    Public ReadOnly Property KeyFlatVisible As Visibility
        Get
            Return IsFlat.ToVisibility
        End Get
    End Property

    Public ReadOnly Property KeyHeadVisible As Visibility
        Get
            Return (Not IsFlat).ToVisibility
        End Get
    End Property

    ''' <summary>
    ''' Flat and head types each load an embedded diagram. For "None" a 1×1 bitmap is returned, so
    ''' the binding still receives an image.
    ''' </summary>
    Public ReadOnly Property ImgKeyDiagramSource As ImageSource Implements IKeyDiagram.ImgKeyDiagramSource
        Get
            Select Case FloorType
                Case "Flat Plate"
                    Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Floor/FloorFlat.png"))
                Case "2:1 Elliptical", "Flanged & Dished", "Hemispherical"
                    Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Floor/FloorHead.png"))
                Case Else
                    Return BitmapSource.Create(1, 1, 1, 1, PixelFormats.BlackWhite, Nothing, New Byte(0) {}, 1)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Works out to Visible for every floor type and Collapsed only for "None".
    ''' </summary>
    Public ReadOnly Property ImgKeyDiagramVisible As Visibility Implements IKeyDiagram.ImgKeyDiagramVisible
        Get
            Select Case FloorType
                Case "Flat Plate"
                    Return KeyFlatVisible
                Case "2:1 Elliptical", "Flanged & Dished", "Hemispherical"
                    Return KeyHeadVisible
                Case Else
                    Return Visibility.Collapsed
            End Select
        End Get
    End Property
#Region "Calculations"
    ''' <summary>
    ''' Returns an empty result when the stress check is disabled or there is no floor.
    ''' </summary>
    Public Function Calculation(ByVal TOCLevel As Integer, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
        If DisableStress Then Return New OutputResult
        Select Case FloorType
            Case "Flat Plate"
                Return CalculationFlat(TOCLevel, CheckOut)
            Case "2:1 Elliptical", "Hemispherical", "Flanged & Dished"
                Return CalculationHead(TOCLevel, CheckOut)
            Case Else
                Return New OutputResult
        End Select
    End Function
    ''' <summary>
    ''' Unity ratio is Tr/T in inches, and PASS means it is at most 1; for example, Tr 0.4 and T 0.5
    ''' give 0.8. Tr is recorded in CheckOut under the riser name. For the two checked weld types,
    ''' the weld ratio Tw_min/Tw is reported as well, but only the plate ratio goes into the
    ''' returned values.
    ''' </summary>
    Private Function CalculationFlat(ByVal TOCLevel As Integer, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
        Dim Out = New ClsOutput_Collection
        Dim UR = New Parameter("UR", $"Unity Ratio: {FlatPlate.Tr}/{T}", FlatPlate.Tr / T.Inches, PublicUnits.Unit.Unity.Places3, "ENGLISH")
        Out.AddHdr(TOCLevel, "Floor Stress", "Floor Stress", "Per ASME Boiler & Pressure Vessel Code Sec VIII, Division 1, UG-34", If(UR <= 1, "PASS", "FAIL"), HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Out.AddBlank()
        Out.Add(InputEchoBuilder.Standard(Me, TOCLevel, "", "", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False))
        Out.AddBlank()
        Out.Add(FlatPlate.Tr)
        Out.Add(T)
        Out.Add(UR)
        CheckOut.Add($"{Riser.Name}|Floor.Tr", FlatPlate.Tr.Value)


        Select Case WeldType
            Case "Double Fillets", "Penetration"
                Dim URw = New Parameter(Html.Subscript("UR", "w"), $"Weld Unity Ratio: {Tw_min()}/{Tw}", Tw_min() / Tw.Inches, PublicUnits.Unit.Unity.Places3, "ENGLISH")
                Out.Add(New IOutput() {PublicConst.Blank(), Tw_min(), Tw, URw})
                CheckOut.Add($"{Riser.Name}|Floor.Tw_min", Tw_min().Value)
        End Select 'No need to check the weld for a 'User Specified' weld because that weld is checked as part of another template
        Return New OutputResult(Out.[With](), ToResult(New Double() {UR.Value}))
    End Function
    ''' <summary>
    ''' Same flow as the flat plate, using ParamTr. There is no weld check.
    ''' </summary>
    Private Function CalculationHead(ByVal TOCLevel As Integer, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
        Dim UR = New Parameter("UR", $"Unity Ratio: {ParamTr()}/{T}", ParamTr() / T.Inches, PublicUnits.Unit.Unity.Places3, "ENGLISH")
        Dim Out = New ClsOutput_Collection
        Out.AddHdr(TOCLevel, "Head Stress", "Head Stress", "Per ASME Boiler & Pressure Vessel Code Sec VIII, Division 1, UG-32", If(UR <= 1, "PASS", "FAIL"), HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Out.AddBlank()
        Out.Add(InputEchoBuilder.Standard(Me, TOCLevel, "", "", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False))
        Out.AddBlank()
        Out.Add(ParamTr())
        Out.Add(T)
        Out.Add(UR)
        CheckOut.Add($"{Riser.Name}|Floor.Tr", ParamTr().Value)

        Return New OutputResult(Out.[With](), ToResult(New Double() {UR.Value}))
    End Function
    ''' <summary>
    ''' A new calculator is built on each access, so each result reflects the current inputs. The
    ''' flat plate also uses the long dimension, the shell thickness and stress, and both Pressure
    ''' and PressureEff.
    ''' </summary>
    Private ReadOnly Property FlatPlate As ASMENonCircularFlatHead
        Get
            Return New ASMENonCircularFlatHead(ID, StackIDLong, E, Sa, Sas, Ts, Pressure, PressureEff, CA)
        End Get
    End Property
    Private ReadOnly Property Elliptical As ASMEEllipticalHead
        Get
            Return New ASMEEllipticalHead(ID, E, Sa, PressureEff, CA)
        End Get
    End Property
    Private ReadOnly Property FlangeDished As ASMEFlangeDishedHead
        Get
            Return New ASMEFlangeDishedHead(DishRadius, E, Sa, PressureEff, CA)
        End Get
    End Property
    ''' <summary>
    ''' Receives DishRadius, which for this type reads as half the ID.
    ''' </summary>
    Private ReadOnly Property Hemispherical As ASMEHemisphericalHead
        Get
            Return New ASMEHemisphericalHead(DishRadius, E, Sa, PressureEff, CA)
        End Get
    End Property
    Private Function MatlShell() As ClsRisMatl
        Return FindMaterial(Elevation + 0.1) 'This is sent just for a value, doesn't really matter anything
    End Function
    ''' <summary>
    ''' O_Sas wins when nonzero. Otherwise this uses the hot allowable stress of the shell material
    ''' found 0.1 above the floor.
    ''' </summary>
    Private Function Sas() As Parameter
        Return New Parameter(Html.Subscript("S", "as"), "Shell Hot Allowable Tensile Stress", If(O_Sas.IsNotZero, O_Sas, MatlShell().SahValue), PublicUnits.Unit.Stress.Psi_KPa, "ENGLISH")
    End Function
#End Region
    ''' <summary>
    ''' A single elevation for a real floor, otherwise an empty list.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Return If(IsFloor, New Double() {Elevation}, New Double() {})
    End Function
    Public Overrides ReadOnly Property ButtonText As String
        Get
            Return FloorType
        End Get
    End Property
    Public Overrides Function Edit() As Boolean
        Return WPFUserInputEyeshot.Edit(Me, "Stack Floor", 0.35, 1500, 950, "Parameters", "Description", "Value", "Units", True, True, True, True, True)
    End Function
    ''' <summary>
    ''' Same rule as List_Elev, tested here with IsEqual against "None".
    ''' </summary>
    Public Overrides ReadOnly Property ElevationEntities As ElevationEntities Implements IElevationEntities.Entities
        Get
            If Not FloorType.IsEqual("None") Then
                Return New ElevationEntities From {New ElevationEntity(Elevation, "Floor", "Elevation Floor")}
            Else
                Return New ElevationEntities
            End If
        End Get
    End Property
End Class
