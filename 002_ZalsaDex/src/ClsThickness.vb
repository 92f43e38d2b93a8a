' Holds one elevation and thickness pair from a stack's cascading thickness schedule, where each
' thickness runs down from its elevation to the next entry. Both values are offered as unit-aware
' UI entries with help text. Setting either value calls Validate. Validate does nothing while
' DisableValidation is set, and it sets that flag itself around the ValidateMicro and
' ValidateParent calls so they cannot re-enter it. ValidateMicro checks fixed bounds, then checks
' against the owner-supplied diameter and corrosion lookups when those delegates are set.
Imports ZalsaDex.LevelDistrib
Imports ZalsaDex.Stack

<Serializable> Public Class ClsThickness
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput, IElevation

#Region "Properties"
        Public Overloads Property Elevation As Double Implements IElevation.Elevation
            Get
                ' The first item in the schedule always reports RiserHt and overwrites the stored
                ' value, so the top range starts at the riser top whatever was entered; its
                ' ElevationUI is disabled through SetEnable for the same reason.
                If IsFirstItem Then _Elevation = RiserHt
                Return _Elevation
            End Get
            Set
                _Elevation = Value
                Validate()
            End Set
        End Property
        Private _Elevation As Double
        Public Overloads Property ElevationUI As UIEntry
        Public Property Thickness As Double
            Get
                Return _Thickness
            End Get
            Set
                _Thickness = Value
                Validate()
            End Set
        End Property
        Private _Thickness As Double
        Public Property ThicknessUI As UIEntry

#End Region

#Region "User Input"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ElevationUI, ThicknessUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                  Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Thickness", "Thickness", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region "Check thickness against pipe and corrosion"
    Public Property FindDiameter As RiserDims.ClsRiserDims.FindDiameterDelegate
    Public Property FindCorrosion As RiserDims.ClsRiserDims.FindCorrosionDelegate

    Public Overloads Sub ValidateMicro()
        ' Errors are cleared first, so only the checks below decide what is shown.
        ClearErrorsAll()

        Header = $"{Riser?.RiserType} Thickness"

        ValidateElevation("Elevation", Elevation, Header)
        ValueMeets("Elevation", Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)
        ValueMeets("Thickness", Thickness, ">", 0, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)
        ' Thickness must lie between 0.125 and 2 inclusive in the inch/mm length unit, so 0.1
        ' raises an error and 0.125 passes.
        ValueMeets("Thickness", Thickness, ">=", 0.125, PublicUnits.Unit.Length.In_mm, Header, "", False, True, 0.001)
        ValueMeets("Thickness", Thickness, "<=", 2, PublicUnits.Unit.Length.In_mm, Header, "", False, True, 0.001)

        If FindDiameter IsNot Nothing Then
            ' The inside diameter at this elevation comes from the owner's lookup, and the wall
            ' must be less than half of it: with a 24 in bore, a thickness of 12 or more is
            ' flagged as too large.
            Dim IDinches = FindDiameter.Invoke(Elevation, 0).Inches.Value
            ValueMeets("Thickness", Thickness, "<", IDinches / 2, PublicUnits.Unit.Length.In_mm, Header, "Too large for Diameter", False, False, 0.001)
        End If
        If FindCorrosion IsNot Nothing Then
            ' Thickness must be strictly greater than the corrosion allowance at this elevation,
            ' so a 0.0625 in allowance with a 0.0625 in wall is flagged.
            Dim CorrosInches = FindCorrosion.Invoke(Elevation, 0).Inches.Value
            ValueMeets("Thickness", Thickness, ">", CorrosInches, PublicUnits.Unit.Length.In_mm, Header, "Below Corrosion Allowance", False, False, 0.001)
        End If
        ' Raises the change notice for Elevation so the UI reads the getter again, which may have
        ' substituted RiserHt for the first item.
        RaisePropertyChanged("Elevation")
    End Sub

    Public Overrides Sub Validate()
        ClearErrorsAll()
        If DisableValidation OrElse Not Riser?.Include Then Exit Sub
        ' The flag is set before the checks so that property changes made during validation do not
        ' start a nested Validate.
        DisableValidation = True

        ValidateMicro()
        ValidateParent()

        DisableValidation = False
    End Sub
#End Region

#Region "Constructors"
    Public Sub New()
        ElevationUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation",
                    "Enter the elevation for the top of the thickness range.  The thickness is " &
                    "specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the " &
                    "thickness will be as specified on this level, until you go down to the next thickness specified.  For example, entering " &
                    "the thickness values:" & Environment.NewLine & Environment.NewLine &
                    "100 ft    0.25 in" & Environment.NewLine &
                    " 50 ft     0.375 in" & Environment.NewLine & Environment.NewLine &
                    "in will indicate that the 0.25 inch thickness extends from 100 to 50, " &
                    "and then 0.375 inch from 50 to the bottom of the stack.", "ElevationUI") With {.SetEnable = Function(x As ClsThickness) x.IsNotFirstItem}

        ThicknessUI = New UIEntry(Me, NameOf(Thickness), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Thickness",
                    "Enter the uncorroded thickness of the stack.  ", "ThicknessUI")

        DisableValidation = False
    End Sub

    Public Sub New(_Elevation As Double, _Thickness As Double, _Parent As Object)
        ElevationUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation",
                    "Enter the elevation for the top of the thickness range.  The thickness is " &
                    "specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the " &
                    "thickness will be as specified on this level, until you go down to the next thickness specified.  For example, entering " &
                    "the thickness values:" & Environment.NewLine & Environment.NewLine &
                    "100 ft    0.25 in" & Environment.NewLine &
                    " 50 ft     0.375 in" & Environment.NewLine & Environment.NewLine &
                    "in will indicate that the 0.25 inch thickness extends from 100 to 50, " &
                    "and then 0.375 inch from 50 to the bottom of the stack.", "ElevationUI") With {.SetEnable = Function(x As ClsThickness) x.IsNotFirstItem}

        ThicknessUI = New UIEntry(Me, NameOf(Thickness), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Thickness",
                    "Enter the uncorroded thickness of the stack.  ", "ThicknessUI")

        ' Parent is assigned before the values, so the validation triggered by the setters below
        ' can reach the riser.
        Parent = _Parent
        Elevation = _Elevation
        Thickness = _Thickness
        DisableValidation = False
    End Sub
#End Region

#Region "File IO"
    Public Overrides Sub FileIO(prefix As String)
        ' Keys are the caller's prefix plus Elev and Thk. The backing fields are used instead of
        ' the properties, so the first-item RiserHt substitution and the setter validation are not
        ' involved here.
        ValretroFileIO.LineIO(prefix & "Elev", _Elevation, 0)
        ValretroFileIO.LineIO(prefix & "Thk", _Thickness, 0)
    End Sub
#End Region


End Class
