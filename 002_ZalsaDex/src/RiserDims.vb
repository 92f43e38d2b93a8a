' Holds the geometry of one riser or stack: its height, bottom elevation, cone element setting,
' diameter basis, and three elevation-keyed tables for diameter, thickness and corrosion
' allowance. Each table is handed delegates that point back at FindThk, FindOD and FindCor, so a
' lookup in one table can reach the others through this class. FindOD interpolates between
' diameter rows, while FindThk and FindCor take the row found at an elevation. MinimumID,
' MaximumOD, List_Elevs and InputEcho build on those lookups. Several property setters and the
' reference-elevation button rerun Validate, which blocks reentry with DisableValidation and then
' revalidates every table row. Each constructor builds the UI entry wrappers first, then creates
' the tables either through Defaults or from cached values, and validates last.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Documents
Imports Ookii.Dialogs.Wpf

''' <summary>
''' The module only wraps ClsRiserDims and adds no members of its own.
''' </summary>
Public Module RiserDims

    ''' <summary>
    ''' Implements IUserInput to supply editable entries and help, and IInputEcho to produce the
    ''' printed geometry table.
    ''' </summary>
    <Serializable> Public Class ClsRiserDims : Inherits WPFNotificationsBaseRiser : Implements IUserInput, IInputEcho

#Region " Properties "

        ''' <summary>
        ''' Signature matches FindThk, so a collection can ask this instance for the thickness at an
        ''' elevation; DefaultValueInches is returned when no thickness row is found.
        ''' </summary>
        Public Delegate Function FindThicknessDelegate(ByVal Elev As Double, ByVal IsCorroded As Boolean, ByVal DefaultValueInches As Double) As Units.Length
        ''' <summary>
        ''' Signature matches FindOD; DefaultValueFeet replaces a result that comes out zero.
        ''' </summary>
        Public Delegate Function FindDiameterDelegate(ByVal Elev As Double, ByVal DefaultValueFeet As Double) As Units.Length
        ''' <summary>
        ''' Signature matches FindCor; DefaultValueInches is returned when no corrosion row is
        ''' found.
        ''' </summary>
        Public Delegate Function FindCorrosionDelegate(ByVal Elev As Double, ByVal DefaultValueInches As Double) As Units.Length
        ''' <summary>
        ''' Backing field for BottomElevation, whose setter revalidates after every assignment.
        ''' </summary>
        Private _BottomElevation As Double
        Private _coneNumElemsManual As Integer
        ''' <summary>
        ''' Starts as "OD"; Defaults copies it into DiameterCol so the table and this class begin on
        ''' the same basis.
        ''' </summary>
        Private _GlobalDiaType As String = "OD"

        ''' <summary>
        ''' The three tables are replaced by new instances in Defaults, so any reference held
        ''' elsewhere to an older table no longer sees later edits after Clear.
        ''' </summary>
        Public Property DiameterCol As ClsDiameter_Collection
        Public Property ThicknessCol As ClsThickness_Collection
        Public Property CorrosionCol As ClsCorrosion_Collection

        ''' <summary>
        ''' StackTopElevUI and StackHtUI both bind to RiserHt and differ only in unit, elevation
        ''' versus length. Editing either one therefore changes the same value.
        ''' </summary>
        Public Property StackTopElevUI As UIEntry
        Public Property StackHtUI As UIEntry
        ''' <summary>
        ''' The setter calls Validate, which returns at once while DisableValidation is True, so
        ''' assignments made during a validation pass do not re-enter it.
        ''' </summary>
        Public Property BottomElevation As Double
            Get
                Return _BottomElevation
            End Get
            Set(ByVal Value As Double)
                _BottomElevation = Value
                Validate()
            End Set
        End Property
        Public Property BottomElevationUI As UIEntry

        ''' <summary>
        ''' The button caption is the description of the shared reference elevations, so it changes
        ''' whenever GlobalVars.RefElevs changes.
        ''' </summary>
        Public ReadOnly Property RefElevsBtn As String
            Get
                Return GlobalVars.RefElevs.Description
            End Get
        End Property
        Public Property RefElevsBtnUI As UIButton

        ''' <summary>
        ''' Edits the reference elevations of the stack.
        ''' </summary>
        Public Sub RefElevsBtnClick()
            ' Validate runs after the edit because it raises PropertyChanged for RefElevsBtn,
            ' which refreshes the caption shown on the button.
            GlobalVars.RefElevs.Edit()
            Validate()
        End Sub

        ''' <summary>
        ''' When this is set, Validate checks ConeNumElemsManual and ConeNumElemsUI becomes visible;
        ''' when it is clear, neither happens.
        ''' </summary>
        Public Property ConeElemOverride As Units.Boolean
        Public Property ConeNumElemsManual As Integer
            Get
                Return _coneNumElemsManual
            End Get
            Set(value As Integer)
                ' Validate is called after storing the value so the cone count checks below run
                ' against the new number.
                _coneNumElemsManual = value
                Validate()
            End Set
        End Property
        Public Property ConeNumElemsUI As UIEntry

        ''' <summary>
        ''' Item source for GlobalDiaTypeUI through BindItemSource; a new two-item list is built on
        ''' every read.
        ''' </summary>
        Public ReadOnly Property GlobalDiaTypeList As List(Of String)
            Get
                Return {"OD", "ID"}.ToList
            End Get
        End Property
        Public Property GlobalDiaType As String
            Get
                Return _GlobalDiaType
            End Get
            Set(value As String)
                _GlobalDiaType = value
                ' DiameterCol keeps its own copy of the basis, which InputEcho reads for the
                ' column heading. This setter and Defaults keep the two in step.
                If DiameterCol IsNot Nothing Then DiameterCol.GlobalDiaType = value
                ' The event is raised before UpdateProperties, which raises GlobalDiaType again
                ' together with RiserHt. DiameterCol then refreshes its own bound properties for
                ' the new basis.
                Call RaisePropertyChanged("GlobalDiaType")
                Call UpdateProperties()
                DiameterCol.UpdateProperties()
            End Set
        End Property
        Public Property GlobalDiaTypeUI As UIDropDown

        ''' <summary>
        ''' Only a fixed caption, "Enter Pipe", set in each constructor; the pipe itself lives in
        ''' PipeData.
        ''' </summary>
        Public Property PipeStd As String
        Public Property PipeStdUI As UIButton
        ''' <summary>
        ''' Created once per instance, so each click of the pipe button edits the same object and
        ''' the dialog opens with the previous inputs.
        ''' </summary>
        Private Property PipeData As ClsPipeData

        ''' <summary>
        ''' Looks up the pipe data and inserts it into the diameter and thickness columns.
        ''' </summary>
        Private Sub PipeStdClick()
            ' The tables are filled only when the dialog returns True; a cancelled dialog leaves
            ' them untouched.
            If WPFUserInput.Edit(PipeData, "Pipe Lookup", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
                Call DiameterCol.InsertPipe(PipeData)   'Copies the Outer Diameter from the PipeData into the OD column
                Call ThicknessCol.InsertPipe(PipeData)  'Copies the pipe wall thickness into the thickness column
            End If
        End Sub

        ''' <summary>
        ''' Required for Interface IUserInput.  Defines a list of entries to select from
        ''' for changing their default metric or english unit that is saved in the database 
        ''' preferences.
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
            Get
                ' The array order is the order the entries appear in for unit preferences and in
                ' the help built by Help. Both StackTopElevUI and StackHtUI appear even though
                ' they edit the same RiserHt.
                Return New IEntry() {StackTopElevUI, StackHtUI, BottomElevationUI, RefElevsBtnUI, GlobalDiaTypeUI, ConeElemOverride, ConeNumElemsUI, PipeStdUI}
            End Get
        End Property

#End Region

#Region " Validate "

        ''' <summary>
        ''' Runs when bottom elevation, cone count or reference elevations change, and is also
        ''' called at the end of construction and Defaults.
        ''' </summary>
        Public Overrides Sub Validate()
            ' Errors are cleared before the early exit, so a riser that is excluded, or whose
            ' validation is disabled, shows no stale errors.
            ClearErrorsAll()
            ' Riser?.Include yields Nothing when Riser is Nothing, and Not Nothing is still
            ' Nothing. An If on a Nothing Boolean? takes the False path, so validation goes ahead
            ' when there is no riser.
            If DisableValidation = True OrElse Not Riser?.Include Then Exit Sub
            ' Set before any checks so that property-changed handlers fired below cannot start a
            ' nested Validate; it is cleared again at the end.
            DisableValidation = True
            ' Header is the group label that the ValueMeets calls attach to any errors they
            ' report.
            Header = "Riser Dimensions"
            '------------------------------------------------------------------------
            ValueMeets("RiserHt", RiserHt, ">", 0, PublicUnits.Unit.Length.Ft_m_Flex, Header, "", True, False, 0.01)
            '------------------------------------------------------------------------
            'Prevent the Cone number of elements from being < or = to 2
            If ConeElemOverride Then
                ' The same value is checked twice with different flags: above 2, with advice about
                ' using at least 3 elements, and above 0 with no message. For example, 2 fails
                ' only the first check, while 0 fails both.
                ValueMeets("ConeNumElemsManual", ConeNumElemsManual, ">", 2, PublicUnits.Unit.Integer, Header, "Typically at least 3 elements are used for a cone approximation.", True, True, 0.01)
                ValueMeets("ConeNumElemsManual", ConeNumElemsManual, ">", 0, PublicUnits.Unit.Integer, Header, "", False, False, 0.01)
            End If
            ' Under the demo license the height is compared with a fixed value chosen by
            ' GlobalVars.UnitsGlobal. "METRIC" converts the English figure using the
            ' Metric_Per_English factor, and every other setting uses the English figure directly.
            If SecurityLibrary.LicenseLevel = "Demo" Then
                Select Case GlobalVars.UnitsGlobal
                    Case "METRIC" : ValueMeets("RiserHt", RiserHt, "=", (80 / PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English), PublicUnits.Unit.Elevation.Flex3, "Demo Limitation", "", True, False, 0.01)
                    Case Else : ValueMeets("RiserHt", RiserHt, "=", 260, PublicUnits.Unit.Elevation.Flex3, "Demo Limitation", "", True, False, 0.01)
                End Select
            End If

            'Validate Diameter, Thickness and Corrosion Collections
            Call RaisePropertyChanged("RiserHt")
            ' Raised here so the reference-elevation caption refreshes after RefElevsBtnClick
            ' edits the shared elevations.
            Call RaisePropertyChanged("RefElevsBtn")
            ' Every row of each table is revalidated in turn. Only after that does the collection
            ' raise SaveEnabled and SaveToolTips, so bound controls read the state produced by the
            ' row checks.
            For Each Item In DiameterCol
                Item.ValidateMicro()
            Next
            Call DiameterCol.RaisePropertyChanged("SaveEnabled")
            Call DiameterCol.RaisePropertyChanged("SaveToolTips")

            For Each Item In ThicknessCol
                Item.ValidateMicro()
            Next
            Call ThicknessCol.RaisePropertyChanged("SaveEnabled")
            Call ThicknessCol.RaisePropertyChanged("SaveToolTips")

            For Each Item In CorrosionCol
                Item.ValidateMicro()
            Next
            Call CorrosionCol.RaisePropertyChanged("SaveEnabled")
            Call CorrosionCol.RaisePropertyChanged("SaveToolTips")

            ' The same two notifications are raised for this object once all three tables have
            ' been checked.
            Call RaisePropertyChanged("SaveEnabled")
            Call RaisePropertyChanged("SaveToolTips")

            ' Refreshes the checkbox and the cone count entry, whose visibility follows
            ' ConeElemOverride.
            Call ConeElemOverride.RaisePropertyChanged()
            Call RaisePropertyChanged("ConeNumElemsUI")

            ' Re-enables validation so that later setter calls trigger it again.
            DisableValidation = False
        End Sub

#End Region

#Region " Help "

        ''' <summary>
        ''' Builds an introduction paragraph and the cone-elements image, then passes them with the
        ''' UserInput entries to the standard help builder. TOCLevel and the header alignment are
        ''' passed through unchanged.
        ''' </summary>
        Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
            Get
                Dim O As New ClsOutput_Collection
                'Introduction------------------------------------------------------------------------------------------
                Call O.AddLineMulti("These settings are used to set the basis for diameter entry.  " &
                                "The user can specify diameters in terms of Outer Diameters, Inner Diameters, " &
                                "or they can change the basis for each individual entry.  The conical transitions are simulated by breaking it up " &
                                "into a series of stepped cylinders:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                Call O.AddBlank()
                Call O.AddImage("ConeElems", 350, HorizontalAlignment.Center)
                Call O.AddBlank()
                Return HelpBuilders.HelpBuilder.Standard(UserInput, "Stack Dimensions", "Stack Dimensions", "", "", O.[With](), TOCLevel, HeaderTextHorizontalAlignment)
            End Get
        End Property

        ''' <summary>
        ''' True only when both the diameter and thickness tables exist and have rows, and RiserHt
        ''' is above zero; the corrosion table is not required. For example, one diameter row, one
        ''' thickness row and a height of 50 give True.
        ''' </summary>
        Public ReadOnly Property IsComplete As Boolean
            Get
                Dim bolReturn As Boolean = False
                ' Single-line If…Else If: a missing table and an empty table both mark the
                ' dimensions incomplete.
                If DiameterCol Is Nothing Then bolReturn = True Else If DiameterCol.Count = 0 Then bolReturn = True
                If ThicknessCol Is Nothing Then bolReturn = True Else If ThicknessCol.Count = 0 Then bolReturn = True
                If RiserHt <= 0 Then bolReturn = True
                Return Not bolReturn
            End Get
        End Property

#End Region

#Region " Minimum and Maximum Diameters to check conflicts "

        ''' <summary>
        ''' Returns the minimum inner radius between the two elevations
        ''' </summary>
        ''' <param name="ElevTop"></param>
        ''' <param name="ElevBot"></param>
        ''' <returns></returns>
        Public Function MinimumID(ElevTop As Double, ElevBot As Double) As Units.Length
            ' Keeps diameter rows with elevations in (ElevBot, ElevTop], so the bottom elevation
            ' is excluded and the top is included. The elevation list is then merged with
            ' thickness rows in the same range.
            Dim FilteredCol = From Dia As ClsDiameter In DiameterCol Where Dia.Elevation <= ElevTop AndAlso Dia.Elevation > ElevBot
            Dim DiaCol = (From Dia In FilteredCol Select Dia.Elevation).Distinct.ToList
            For Each Item In ThicknessCol
                If Item.Elevation <= ElevTop AndAlso Item.Elevation > ElevBot Then Call ValretroFunctions.List_Add_Unique_Object(DiaCol, Item.Elevation)
            Next
            Call ValretroFunctions.List_Sort_Descending(DiaCol)
            'Now we have the major elevations required
            Dim InnerDiameters As List(Of Double)
            ' The inner diameter at each collected elevation is the interpolated OD minus twice
            ' the uncorroded thickness, in inches. For example, an OD of 24 in and a thickness of
            ' 0.5 in give 23 in.
            InnerDiameters = (From Elev As Double In DiaCol Select FindOD(Elev, 0).Inches - 2 * FindThk(Elev, False, 0).Inches).ToList
            Dim RiserID As New Units.Length(Me, Html.Subscript("ID", "min"), "Minimum ID of Stack", Nothing, PublicConst.Sign.Signed, "MinimumID")
            ' The minimum over all collected elevations becomes the result; a range with no rows
            ' gives 0.
            RiserID.SetDefaultValue = Units.Length.From.Inches(If(InnerDiameters Is Nothing OrElse InnerDiameters.Count = 0, 0, InnerDiameters.Min))
            Return RiserID
        End Function

        ''' <summary>
        ''' Returns the largest OD throughtout the entire stack.
        ''' </summary>
        ''' <returns></returns>
        Public Function MaximumOD() As Units.Length
            ' Diameter values are compared as stored in feet, whatever each row's DiaType is. An
            ' empty table gives 0 ft.
            Dim dblReturn = If(DiameterCol.HasItems, DiameterCol.Max(Function(Dia) Dia.Diameter), 0)
            Return Units.Length.From.Feet(dblReturn)
        End Function

#End Region

#Region " Constructors "

        ''' <summary>
        ''' All three constructors build the same set of UI entries, so a change to one entry has to
        ''' be repeated in each. This one leaves Parent unset.
        ''' </summary>
        Public Sub New()
            'Stack Top Elevations
            StackTopElevUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Stack Top Elev",
                                         "Enter the Top Elevation of the Stack taking into grade elevation that has been specified (if any).  " &
                                         "For example, if grade is defined as being at 10 m and the stack height is 50 m, then the Stack Top Elevation would be 10+50= 60 m",
                                         NameOf(StackTopElevUI)) With {
                                         .Description = "Top of Stack Elevation",
                                         .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            ' Bound to RiserHt like StackTopElevUI, but shown in length units rather than
            ' elevation units.
            StackHtUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Stack Height", "Enter the actual height of the Stack.  " &
                                    "If the stack is supported on another structure then this is the length from the bottom of the stack to the top of the stack.",
                                    NameOf(StackHtUI)) With {
                                    .Description = "Actual Stack Height",
                                    .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            'Stack Bottom Elevation
            BottomElevationUI = New UIEntry(Me, NameOf(BottomElevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Bottom Elevation", "Enter the bottom elevation of the riser.", NameOf(BottomElevationUI)) With {
                .Description = "Bottom Elevation",
                .SetEnable = Function(x As ClsRiserDims) Riser?.RiserType.NotIn("Stack ")
            }
            'Elevation reference points
            RefElevsBtnUI = New UIButton(Me, NameOf(RefElevsBtn), "RefElevs", "Click to specify the reference elevations for the stack.  This is how the user " &
                                        "can specify grade, or the stack elevated above grade and the stack being partially enclosed inside a building.", NameOf(RefElevsBtnUI)) With {
                                        .Description = "Reference Elevations",
                                        .ClickMethod = AddressOf RefElevsBtnClick
                                    }
            'Manually specify number of cone elements
            ConeElemOverride = New Units.Boolean(Me, "Cone", "Manually specify number of cone elements",
                                    "If unchecked then the software will automatically determine the number of cone elements, " &
                                    "otherwise if checked then the user will control the number of elements.", NameOf(ConeElemOverride))
            ' Visible only while ConeElemOverride is set; the lambda converts the Units.Boolean
            ' with CBool.
            ConeNumElemsUI = New UIEntry(Me, NameOf(ConeNumElemsManual), PublicConst.UITypes.Integer, PublicUnits.Unit.Integer, "ConeElem",
                                        "The overall stack analysis is performed using beam theory.  In order to simulate conical transitions it is divided " &
                                        "into a series of beams.   The conical transition is comprised with a series of 'Stepped' elements in an attempt to " &
                                        "simulate the stiffness of the conical transition.  " &
                                        "The more elements, the more steps, and in theory the more accurate.  " &
                                        "A typical value for a 10 ft [3.048 m] tall Conical Transition would be to have 3 cone elements.",
                                        NameOf(ConeNumElemsUI)) With {
                                        .Description = "Number of Cone Elements",
                                        .SetVisibility = Function(x As ClsRiserDims) CBool(x.ConeElemOverride)
                                    }
            ' The bound property is named by the literal "GlobalDiaType", so renaming that
            ' property also requires changing this string.
            GlobalDiaTypeUI = New UIDropDown(Me, "GlobalDiaType", "DiaType",
                                        "Specify the type of diameter, other Outer Diameter Inside Diameter of manually specify at each entry.  " &
                                        "You may globally specify the diameters to be in terms of Outer Diameter, Inner Diameter, or if you specify Manual" &
                                        " then you can select the basis for each individual entry.",
                                        NameOf(GlobalDiaTypeUI)) With {.Description = "Global Diameter Type Basis", .BindItemSource = NameOf(GlobalDiaTypeList)}
            ' Caption text for the pipe button; the button binds to this property by name.
            PipeStd = "Enter Pipe"
            PipeStdUI = New UIButton(Me, NameOf(PipeStd), NameOf(PipeStd), "A stack can be constructed from rolled plate or by using pipe.  " &
                                     "This button allows the user to specify a pipe, and it automatically determines the actual outer diameter " &
                                     "(i.e. 12 inch pipe is 12.75 inch actual Outer Diameter) and thickness based upon the schedule.  " &
                                     "The diameter and thickness tables are automatically entered.", NameOf(PipeStdUI)) With {
                                        .Description = "Click to specify a Pipe Element",
                                        .ClickMethod = AddressOf PipeStdClick
                                        }
            ' PipeData is created before Defaults so the pipe button works as soon as construction
            ' ends.
            PipeData = New ClsPipeData
            ' Defaults runs last because it validates, and validation raises notifications for the
            ' UI entries built above.
            Defaults()
        End Sub

        ''' <summary>
        ''' Same as the parameterless constructor except that Parent is stored.
        ''' </summary>
        Public Sub New(ByVal _Parent As Object)
            'Stack Top Elevations
            StackTopElevUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Stack Top Elev",
                                         "Enter the Top Elevation of the Stack taking into grade elevation that has been specified (if any).  " &
                                         "For example, if grade is defined as being at 10 m and the stack height is 50 m, then the Stack Top Elevation would be 10+50= 60 m",
                                         NameOf(StackTopElevUI)) With {
                                         .Description = "Top of Stack Elevation",
                                         .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            StackHtUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Stack Height", "Enter the actual height of the Stack.  " &
                                    "If the stack is supported on another structure then this is the length from the bottom of the stack to the top of the stack.",
                                    NameOf(StackHtUI)) With {
                                    .Description = "Actual Stack Height",
                                    .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            'Stack Bottom Elevation
            BottomElevationUI = New UIEntry(Me, NameOf(BottomElevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Bottom Elevation", "Enter the bottom elevation of the riser.", NameOf(BottomElevationUI)) With {
                .Description = "Bottom Elevation",
                .SetEnable = Function(x As ClsRiserDims) Riser?.RiserType.NotIn("Stack ")
            }
            'Elevation reference points
            RefElevsBtnUI = New UIButton(Me, NameOf(RefElevsBtn), "RefElevs", "Click to specify the reference elevations for the stack.  This is how the user " &
                                        "can specify grade, or the stack elevated above grade and the stack being partially enclosed inside a building.", NameOf(RefElevsBtnUI)) With {
                                        .Description = "Reference Elevations",
                                        .ClickMethod = AddressOf RefElevsBtnClick
                                    }
            'Manually specify number of cone elements
            ConeElemOverride = New Units.Boolean(Me, "Cone", "Manually specify number of cone elements",
                                    "If unchecked then the software will automatically determine the number of cone elements, " &
                                    "otherwise if checked then the user will control the number of elements.", NameOf(ConeElemOverride))
            ConeNumElemsUI = New UIEntry(Me, NameOf(ConeNumElemsManual), PublicConst.UITypes.Integer, PublicUnits.Unit.Integer, "ConeElem",
                                        "The overall stack analysis is performed using beam theory.  In order to simulate conical transitions it is divided " &
                                        "into a series of beams.   The conical transition is comprised with a series of 'Stepped' elements in an attempt to " &
                                        "simulate the stiffness of the conical transition.  " &
                                        "The more elements, the more steps, and in theory the more accurate.  " &
                                        "A typical value for a 10 ft [3.048 m] tall Conical Transition would be to have 3 cone elements.",
                                        NameOf(ConeNumElemsUI)) With {
                                        .Description = "Number of Cone Elements",
                                        .SetVisibility = Function(x As ClsRiserDims) CBool(x.ConeElemOverride)
                                    }
            GlobalDiaTypeUI = New UIDropDown(Me, "GlobalDiaType", "DiaType",
                                        "Specify the type of diameter, other Outer Diameter Inside Diameter of manually specify at each entry.  " &
                                        "You may globally specify the diameters to be in terms of Outer Diameter, Inner Diameter, or if you specify Manual" &
                                        " then you can select the basis for each individual entry.",
                                        NameOf(GlobalDiaTypeUI)) With {.Description = "Global Diameter Type Basis", .BindItemSource = NameOf(GlobalDiaTypeList)}
            PipeStd = "Enter Pipe"
            PipeStdUI = New UIButton(Me, NameOf(PipeStd), NameOf(PipeStd), "A stack can be constructed from rolled plate or by using pipe.  " &
                                     "This button allows the user to specify a pipe, and it automatically determines the actual outer diameter " &
                                     "(i.e. 12 inch pipe is 12.75 inch actual Outer Diameter) and thickness based upon the schedule.  " &
                                     "The diameter and thickness tables are automatically entered.", NameOf(PipeStdUI)) With {
                                        .Description = "Click to specify a Pipe Element",
                                        .ClickMethod = AddressOf PipeStdClick
                                        }
            PipeData = New ClsPipeData
            ' Parent is assigned before Defaults, so the validation run inside Defaults already
            ' has the parent available.
            Parent = _Parent
            Defaults()
        End Sub

        ''' <summary>
        ''' Constructor used for FileIO when creating riser from cache
        ''' </summary>
        ''' <param name="_StackHeight"></param>
        ''' <param name="OuterDiameter"></param>
        ''' <param name="Thickness"></param>
        ''' <param name="Corrosion"></param>
        ''' <param name="Material"></param>
        ''' <param name="_Parent"></param>
        Public Sub New(ByVal _StackHeight As Double, ByVal OuterDiameter As Double, ByVal Thickness As Double, ByVal Corrosion As Double, ByVal Material As String, ByVal _Parent As Object)
            'Stack Top Elevations
            StackTopElevUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Stack Top Elev",
                                         "Enter the Top Elevation of the Stack taking into grade elevation that has been specified (if any).  " &
                                         "For example, if grade is defined as being at 10 m and the stack height is 50 m, then the Stack Top Elevation would be 10+50= 60 m",
                                         NameOf(StackTopElevUI)) With {
                                         .Description = "Top of Stack Elevation",
                                         .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            StackHtUI = New UIEntry(Me, NameOf(RiserHt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Stack Height", "Enter the actual height of the Stack.  " &
                                    "If the stack is supported on another structure then this is the length from the bottom of the stack to the top of the stack.",
                                    NameOf(StackHtUI)) With {
                                    .Description = "Actual Stack Height",
                                    .SetEnable = Function(x As ClsRiserDims) Not SecurityLibrary.LicenseLevel.In("Demo", "None")
                                    }
            'Stack Bottom Elevation
            BottomElevationUI = New UIEntry(Me, NameOf(BottomElevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Bottom Elevation", "Enter the bottom elevation of the riser.", NameOf(BottomElevationUI)) With {
                .Description = "Bottom Elevation",
                .SetEnable = Function(x As ClsRiserDims) Riser?.RiserType.NotIn("Stack ")
            }
            'Elevation reference points
            RefElevsBtnUI = New UIButton(Me, NameOf(RefElevsBtn), "RefElevs", "Click to specify the reference elevations for the stack.  This is how the user " &
                                        "can specify grade, or the stack elevated above grade and the stack being partially enclosed inside a building.", NameOf(RefElevsBtnUI)) With {
                                        .Description = "Reference Elevations",
                                        .ClickMethod = AddressOf RefElevsBtnClick
                                    }
            'Manually specify number of cone elements
            ConeElemOverride = New Units.Boolean(Me, "Cone", "Manually specify number of cone elements",
                                    "If unchecked then the software will automatically determine the number of cone elements, " &
                                    "otherwise if checked then the user will control the number of elements.", NameOf(ConeElemOverride))
            ConeNumElemsUI = New UIEntry(Me, NameOf(ConeNumElemsManual), PublicConst.UITypes.Integer, PublicUnits.Unit.Integer, "ConeElem",
                                        "The overall stack analysis is performed using beam theory.  In order to simulate conical transitions it is divided " &
                                        "into a series of beams.   The conical transition is comprised with a series of 'Stepped' elements in an attempt to " &
                                        "simulate the stiffness of the conical transition.  " &
                                        "The more elements, the more steps, and in theory the more accurate.  " &
                                        "A typical value for a 10 ft [3.048 m] tall Conical Transition would be to have 3 cone elements.",
                                        NameOf(ConeNumElemsUI)) With {
                                        .Description = "Number of Cone Elements",
                                        .SetVisibility = Function(x As ClsRiserDims) CBool(x.ConeElemOverride)
                                    }
            GlobalDiaTypeUI = New UIDropDown(Me, "GlobalDiaType", "DiaType",
                                        "Specify the type of diameter, other Outer Diameter Inside Diameter of manually specify at each entry.  " &
                                        "You may globally specify the diameters to be in terms of Outer Diameter, Inner Diameter, or if you specify Manual" &
                                        " then you can select the basis for each individual entry.",
                                        NameOf(GlobalDiaTypeUI)) With {.Description = "Global Diameter Type Basis", .BindItemSource = NameOf(GlobalDiaTypeList)}
            PipeStd = "Enter Pipe"
            PipeStdUI = New UIButton(Me, NameOf(PipeStd), NameOf(PipeStd), "A stack can be constructed from rolled plate or by using pipe.  " &
                                     "This button allows the user to specify a pipe, and it automatically determines the actual outer diameter " &
                                     "(i.e. 12 inch pipe is 12.75 inch actual Outer Diameter) and thickness based upon the schedule.  " &
                                     "The diameter and thickness tables are automatically entered.", NameOf(PipeStdUI)) With {
                                        .Description = "Click to specify a Pipe Element",
                                        .ClickMethod = AddressOf PipeStdClick
                                        }
            ' The cache constructor builds the tables itself instead of calling Defaults, and
            ' fills each with a single row.
            PipeData = New ClsPipeData
            Parent = _Parent
            ' The height is stored first so that the rows added below can sit at that elevation.
            RiserHt = _StackHeight
            ' Each table gets one row at _StackHeight, the top of the stack. Its delegates are
            ' bound with AddressOf to this instance's lookup methods, which read the table fields
            ' at call time, so creating CorrosionCol before ThicknessCol and DiameterCol is
            ' allowed.
            CorrosionCol = New ClsCorrosion_Collection(Me) With {.FindThickness = New FindThicknessDelegate(AddressOf FindThk)}
            Call CorrosionCol.Add(_StackHeight, Corrosion)
            ThicknessCol = New ClsThickness_Collection(Me) With {.FindDiameter = New FindDiameterDelegate(AddressOf FindOD),
                                                                 .FindCorrosion = New FindCorrosionDelegate(AddressOf FindCor)}
            Call ThicknessCol.Add(_StackHeight, Thickness)
            ' Unlike in Defaults, DiameterCol.GlobalDiaType is not assigned here.
            DiameterCol = New ClsDiameter_Collection(Me) With {.FindThickness = New FindThicknessDelegate(AddressOf FindThk)}
            Call DiameterCol.Add(_StackHeight, OuterDiameter)
            Layer = "Dimensions"
            ' Validation is enabled explicitly before the final Validate so that it actually runs.
            DisableValidation = False
            Call Validate()
        End Sub

        ''' <summary>
        ''' Replaces all three tables with new empty ones wired to this instance's lookups, then
        ''' enables and runs validation.
        ''' </summary>
        Private Sub Defaults()
            Layer = "Dimensions"
            ' DiameterCol receives the current basis so that the InputEcho heading matches
            ' GlobalDiaType from the start.
            DiameterCol = New ClsDiameter_Collection(Me) With {.FindThickness = New FindThicknessDelegate(AddressOf FindThk), .GlobalDiaType = _GlobalDiaType}
            ThicknessCol = New ClsThickness_Collection(Me) With {.FindDiameter = New FindDiameterDelegate(AddressOf FindOD),
                                                                 .FindCorrosion = New FindCorrosionDelegate(AddressOf FindCor)}
            CorrosionCol = New ClsCorrosion_Collection(Me) With {.FindThickness = New FindThicknessDelegate(AddressOf FindThk)}
            ' Cleared here so the following Validate is not skipped, even if the flag was left set
            ' before.
            DisableValidation = False
            Call Validate()
        End Sub

#End Region

#Region " Clear "

        ''' <summary>
        ''' Empties the current tables, resets the height to 0, then lets Defaults install fresh
        ''' tables. Bottom elevation, diameter basis and the cone settings keep their values.
        ''' </summary>
        Public Sub Clear()
            DiameterCol.Clear()
            ThicknessCol.Clear()
            CorrosionCol.Clear()
            RiserHt = 0
            Defaults()
        End Sub

#End Region

#Region " FileIO "

        Public Overrides Sub FileIO(prefix As String)
            ' Every key below is written as the given prefix plus an underscore and a field name,
            ' and the three tables use the same prefix.
            prefix &= "_"
            ' Only when writing with lift extraction active, the height is replaced by Top −
            ' Bottom before saving; for example, 120 − 20 stores 100 as StackHt. The in-memory
            ' value changes as well.
            If ValretroFileIO.ReadOrWrite = "WRITE" And LiftExtraction.Extract = True Then RiserHt = LiftExtraction.Top - LiftExtraction.Bottom
            ' The last argument of each LineIO call is the fallback value passed alongside the
            ' key: 0 for the lengths, "OD" for the basis, 3 for the cone count and False for the
            ' override.
            Call ValretroFileIO.LineIO(prefix & "StackHt", RiserHt, 0)
            Call ValretroFileIO.LineIO(prefix & "BottomElevation", BottomElevation, 0)
            ' The tables handle their own keys, and they are read and written in the same order on
            ' both passes.
            Call DiameterCol.FileIO(prefix)
            Call ThicknessCol.FileIO(prefix)
            Call CorrosionCol.FileIO(prefix)
            Call ValretroFileIO.LineIO(prefix & "Dia_Type", GlobalDiaType, "OD")
            Call ValretroFileIO.LineIO(prefix & "Cone_Num_Elem", ConeNumElemsManual, 3)
            Call ConeElemOverride.All.LineIO(prefix & "Cone_Num_Elem_Override", False)
        End Sub

#End Region

#Region " Button Text & Edit "

        ''' <summary>
        ''' Caption summary: the height, the diameter list under the current basis label, and the
        ''' bottom elevation.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonText As String
            Get
                Return $"Ht = {PublicUnits.Unit.Elevation.Flex3.SendStrToForm(RiserHt, True, False)}, Top {GlobalDiaType} = {DiameterCol.DiameterList()}, Bottom = {PublicUnits.Unit.Elevation.Flex3.SendStrToForm(BottomElevation, True, False)}"
            End Get
        End Property

        Public Overrides Function Edit() As Boolean
            ' Opens the stack dimensions dialog on this instance; its result is returned
            ' unchanged.
            Return WPFStackDims.Edit(Me)
        End Function

        ''' <summary>
        ''' Re-raises the two notifications that the diameter-basis setter needs the UI to refresh.
        ''' </summary>
        Private Sub UpdateProperties()
            Call RaisePropertyChanged("RiserHt")
            Call RaisePropertyChanged("GlobalDiaType")
        End Sub

#End Region

#Region " Find OD, ID, Thk, Cor for HoopStress Analysis "

        ''' <summary>
        ''' The elevation is first clamped to the range 0 to RiserHt with a 0.01 tolerance, so a
        ''' query above the top reads the top row and one below zero reads elevation 0.
        ''' </summary>
        Public Overrides Function FindOD(ByVal Elev As Double, Optional ByVal DefaultValueFeet As Double = 0) As Units.Length
            If Elev.IsGreaterThanOrEqual(RiserHt, 0.01) Then Elev = RiserHt
            If Elev.IsLessThanOrEqual(0, 0.01) Then Elev = 0
            Dim ODstack As New Units.Length(Me, Html.Subscript("OD", "stack"), String.Format("OD of Stack @ @ Elevation {0}",
                    PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elev, True, False)), Nothing, PublicConst.Sign.Signed, "FindOD")
            'Exception to normal determination of OD is check for flared base
            If Riser?.Flare.OnFlare(Elev) Then Return Units.Length.From.Inches(Riser.Flare.Barrel_OD)
            If Not DiameterCol Is Nothing Then        'Some may not be defined
                ' Each row i is paired with row i+1 to form an interval. The test at the match
                ' requires Elev1 ≥ Elev2, so rows are expected to run from top to bottom.
                For i = 0 To DiameterCol.Count - 1
                    If i > DiameterCol.Count - 1 Then Exit For
                    'Linearly interpolate by dividing in inch space (since this is already done)
                    Dim Elev1, Dia1, Elev2, Dia2 As Double
                    Elev1 = DiameterCol(i).Elevation
                    Dia1 = DiameterCol(i).Diameter
                    ' For the last row, the lower end becomes elevation 0 with the same diameter,
                    ' so that row covers everything down to 0 at a constant size.
                    Elev2 = If(DiameterCol.IndexOverEnd(i + 1), 0, DiameterCol(i + 1).Elevation)
                    Dia2 = If(DiameterCol.IndexOverEnd(i + 1), Dia1, DiameterCol(i + 1).Diameter)

                    ' Every matching interval overwrites the result, so at a shared boundary the
                    ' lower interval wins. With rows (100 ft, 2 ft) and (50 ft, 3 ft): elevation
                    ' 75 interpolates to 2.5 ft, while elevations 50 and 20 both give 3 ft.
                    If Elev.IsLessThanOrEqual(Elev1, 0.01) And Elev.IsGreaterThanOrEqual(Elev2, 0.01) Then
                        Dim Temp As Double = ValretroFunctions.Interpolate_LinLin(Elev1, Elev, Elev2, Dia1, Dia2, True)
                        ' An ID row is turned into an OD by adding twice the uncorroded thickness
                        ' in feet. For example, an ID of 2 ft with a thickness of 0.5 in gives
                        ' about 2.083 ft.
                        ODstack.SetDefaultValue = Units.Length.From.Feet(If(DiameterCol(i).DiaType = "ID", Temp + 2 * FindThk(Elev, False, 0).Feet, Temp))
                    End If
                Next i
            End If
            ' A zero result, from an empty table, no matching interval, or a true zero diameter,
            ' is replaced by DefaultValueFeet.
            If ODstack.Feet.Value.IsZero(0.0001) Then ODstack.Feet.Value = DefaultValueFeet
            Return ODstack
        End Function

        Public Overrides Function FindID(ByVal Elev As Double, Optional ByVal DefaultValueFeet As Double = 0) As Units.Length
            Dim IDstack As New Units.Length(Me, Html.Subscript("ID", "stack"), String.Format("OD of Stack @ @ Elevation {0}",
                PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elev, True, False)), Nothing, PublicConst.Sign.Signed, "FindID")
            ' ID is OD minus twice the uncorroded thickness, in feet; DefaultValueFeet reaches
            ' only the OD lookup. For example, an OD of 2 ft and a thickness of 0.5 in give about
            ' 1.917 ft.
            IDstack.SetDefaultValue = Units.Length.From.Feet(FindOD(Elev, DefaultValueFeet).Feet - 2 * FindThk(Elev, False, 0).Feet)
            Return IDstack
        End Function

        Public Overrides Function FindThk(ByVal Elev As Double, ByVal IsCorroded As Boolean, Optional ByVal DefaultValueInches As Double = 0) As Units.Length
            ' ElevationFinder picks the thickness row that applies at Elev. If none is found, Thk
            ' is Nothing and the nominal value below is Nothing too.
            Dim Thk = ElevationFinder.FindAtElevation(Of ClsThickness)(ThicknessCol, Elev)
            Dim strCorroded As String = If(IsCorroded = True, "Corroded", "Un-corroded")
            Dim dblThkNominal = Thk?.Thickness
            ' Corrosion is looked up only for a corroded request and is subtracted in inches; for
            ' example, 0.5 in nominal with 0.125 in corrosion gives 0.375 in.
            Dim dblCorr As Double = If(IsCorroded = True, FindCor(Elev, 0).Inches.Value, 0)
            Dim dblThkCorr As Double? = If(dblThkNominal Is Nothing, Nothing, dblThkNominal - dblCorr)
            Dim ThkStack As New Units.Length(Me, Html.Subscript("T", "stack"), String.Format("Stack {0} Thickness @ Elevation {1}",
                strCorroded, PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elev, True, False)), Nothing, PublicConst.Sign.Signed, "FindThk")
            ' Without a row, DefaultValueInches is returned as is, with no corrosion subtracted.
            ThkStack.SetDefaultValue = Units.Length.From.Inches(If(Thk Is Nothing, DefaultValueInches, dblThkCorr).Value)
            Return ThkStack
        End Function

        Public Overrides Function FindCor(ByVal Elev As Double, Optional ByVal DefaultValueInches As Double = 0) As Units.Length
            ' Returns the corrosion row found at Elev, or DefaultValueInches when there is none.
            ' FindThk relies on this when it asks for a corroded thickness.
            Dim Cor = ElevationFinder.FindAtElevation(Of ClsCorrosion)(CorrosionCol, Elev)
            Dim CorStack As New Units.Length(Me, Html.Subscript("CA", "stack"), String.Format("Stack Corrosion Allowance @ Elevation {0}",
                PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elev, True, False)), Nothing, PublicConst.Sign.Signed, "FindCor")
            CorStack.SetDefaultValue = Units.Length.From.Inches(If(Cor Is Nothing, DefaultValueInches, Cor.Corrosion))
            Return CorStack
        End Function

#End Region

#Region " List_Elev of all necessary elevations "

        ''' <summary>
        ''' Combines the diameter elevations (filtered by SequenceType inside DiameterCol), the
        ''' thickness and corrosion elevations, and the bottom elevation. Duplicates are dropped by
        ''' the unique adds, and the result is not sorted here.
        ''' </summary>
        Public Function List_Elevs(ByVal SequenceType As String) As List(Of Double)
            Dim Col As New List(Of Double)
            Call ValretroFunctions.List_Add_Unique_AL(Col, DiameterCol.List_Elev(SequenceType))
            Call ValretroFunctions.List_Add_Unique_AL(Col, ValretroFileIO.ListElevations(Of ClsThickness)(ThicknessCol))
            Call ValretroFunctions.List_Add_Unique_AL(Col, ValretroFileIO.ListElevations(Of ClsCorrosion)(CorrosionCol))
            Call ValretroFunctions.List_Add_Unique_Object(Col, BottomElevation)
            Return Col
        End Function

#End Region

#Region " Input Echo "

        ''' <summary>
        ''' Lays the three tables side by side as elevation/value column pairs, separated by "|"
        ''' columns, with every column padded to the longest table.
        ''' </summary>
        Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho

            'Sets up columns for printed output
            Dim MaxNumEntries As Integer = {DiameterCol.Count, ThicknessCol.Count, CorrosionCol.Count}.Max

            'Diameter Arrays
            Dim ArrODElevs As New List(Of Object)
            Dim ArrODs As New List(Of Object)
            Dim Units_OD As ClsUnit
            ' The heading reads the basis kept by DiameterCol rather than this class's field, and
            ' any value other than "OD" is labelled Inner Diameter.
            Dim strODstring As String = If(DiameterCol.GlobalDiaType = "OD", "Outer Diameter", "Inner Diameter")
            For i = 0 To DiameterCol.Count - 1
                Dim ODElev As String = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(DiameterCol(i).Elevation, False, True)
                ' Diameters are stored in feet. When the small unit is chosen they are multiplied
                ' by 12 before formatting, so 1.0625 ft prints as 12.75 in.
                Dim OD As String = If(DiameterCol.DiaUnitsSmall, PublicUnits.Unit.Length.In_mm.SendStrToForm(DiameterCol(i).Diameter * 12, False, False), PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(DiameterCol(i).Diameter, False, False))
                ArrODElevs.Add(ODElev)
                ArrODs.Add(OD)
            Next
            'Just in case the diameter column has fewer entries than the maximum number, then add blanks
            For i = DiameterCol.Count To (MaxNumEntries - 1)
                ArrODElevs.Add("") : ArrODs.Add("")
            Next

            'Now thickness arrays
            Dim ArrThkElev As New List(Of Object)
            Dim ArrThks As New List(Of Object)
            For i = 0 To ThicknessCol.Count - 1
                Dim ThkElev As String = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(ThicknessCol(i).Elevation, False, True)
                ' Thickness values are formatted directly with the inch/millimetre unit, which
                ' means they are held in inches.
                Dim Thk As String = PublicUnits.Unit.Length.In_mm.SendStrToForm(ThicknessCol(i).Thickness, False, False)
                ArrThkElev.Add(ThkElev)
                ArrThks.Add(Thk)
            Next
            'Just in case the Thickness column has fewer entries than the maximum number, then add blanks
            For i = ThicknessCol.Count To (MaxNumEntries - 1)
                ArrThkElev.Add("")
                ArrThks.Add("")
            Next

            'Now corrosion arrays
            Dim ArrCorElev As New List(Of Object)
            Dim ArrCors As New List(Of Object)
            For i = 0 To CorrosionCol.Count - 1
                Dim CorElev As String = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(CorrosionCol(i).Elevation, False, True)
                Dim Cor As String = PublicUnits.Unit.Length.In_mm.SendStrToForm(CorrosionCol(i).Corrosion, False, False)
                ArrCorElev.Add(CorElev)
                ArrCors.Add(Cor)
            Next
            'Just in case the Corrosion column has fewer entries than the maximum number, then add blanks
            For i = CorrosionCol.Count To (MaxNumEntries - 1)
                ArrCorElev.Add("")
                ArrCors.Add("")
            Next

            ' One divider cell per row keeps the separator columns as long as the padded data
            ' columns.
            Dim ArrDivider As New List(Of Object)
            For i = 0 To (MaxNumEntries - 1)
                ArrDivider.Add("|")
            Next

            ' Picks the same unit as the formatting at 571, so the column's declared unit matches
            ' the printed text.
            Units_OD = If(DiameterCol.DiaUnitsSmall, PublicUnits.Unit.Length.In_mm, PublicUnits.Unit.Length.Ft_m_3places)

            ' The table title joins the riser type with "Geometry".
            Dim T As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Geometry", Nothing, "", False, True, True)
            Call T.Cols.AddCol("Elevation", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ArrODElevs)
            Call T.Cols.AddCol(strODstring, "", Units_OD, 2, 1, ArrODs)
            Call T.Cols.AddCol("|", "", PublicUnits.Unit.String, 2, 2, ArrDivider)
            Call T.Cols.AddCol("Elevation", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ArrThkElev)

            Call T.Cols.AddCol("Thickness", "", PublicUnits.Unit.Length.In_mm, 2, 1, ArrThks)
            Call T.Cols.AddCol("|", "", PublicUnits.Unit.String, 2, 2, ArrDivider)
            Call T.Cols.AddCol("Elevation", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ArrCorElev)
            Call T.Cols.AddCol("Corrosion Allow", "", PublicUnits.Unit.Length.In_mm, 2, 1, ArrCors)
            ' Returns the rendered table as the output collection for the report.
            Return T.Output(Nothing, True)
        End Function

#End Region

    End Class

End Module
