' Models a tuned liquid damper as a uniform attachment over an elevation range. Its weight is the
' steel plus the fluid, spread over its height, and its wind area per unit length is twice its
' radial width times the riser shape factor. Elevations, wind area, validation, reports and
' drawing first check the global vortex-device setting and contribute nothing when a tuned liquid
' damper is not selected. When the damper is flagged as a platform, it also builds a platform at
' its top for wind area and reporting.
Imports System.Windows
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General

<Serializable> Public Class ClsTLD
    Inherits StackAttachRangeDouble
    Implements IUserInput,
               ValretroFileIO.IFileIO

    ''' <summary>
    ''' Most contributions below depend on this global setting, so switching the device turns the
    ''' damper on or off without touching its stored values.
    ''' </summary>
    Public Function IsTLD() As Boolean
        Return GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Tuned Liquid Damper"
    End Function

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    Public Overrides Property TopElevUI As UIEntry

    Public Overrides Property BotElevUI As UIEntry

    ''' <summary>
    ''' Supplies the damper's two elevations only while a TLD is selected; otherwise the empty array
    ''' keeps its elevations out of the elevation list.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Return If(IsTLD(), New Double() {TopElev, ElevBot}, New Double() {})
    End Function

    Public Property Width As Units.Length

    Public Property Weight_Steel As Units.Weight

    Public Property Weight_Fluid As Units.Weight

    ''' <summary>
    ''' Derived only, because the setter discards assignments. The value is total weight over
    ''' height: 2000 lb steel plus 8000 lb fluid from 100 to 110 gives 1000 lb per unit elevation.
    ''' Equal elevations make this a Double division by zero, which yields Infinity or NaN rather
    ''' than an error.
    ''' </summary>
    Public Overrides Property WtUniformValue As Double
        Get
            Return (Weight_Steel.Lb + Weight_Fluid.Lb) / (TopElev - ElevBot)
        End Get
        Set(value As Double)
        End Set
    End Property

    ''' <summary>
    ''' Also derived, with assignments ignored: the steel and fluid pounds added together.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get
            Return Weight_Steel.Lb + Weight_Fluid.Lb
        End Get
        Set(value As Double)
        End Set
    End Property

    Public Property IsPlat As Units.Boolean

    ''' <summary>
    ''' Help passes this same array to HelpBuilder.Standard, so adding an input here also adds it to
    ''' the help.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TopElevUI, BotElevUI, Width, Weight_Steel, Weight_Fluid, IsPlat}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpText As New ClsOutput_Collection
            HelpText.AddLine("A Tuned Liquid Damper (TLD) is a specialized device which can be used to increase the structural damping of the stack which can suppress wind induced vibration due to vortex shedding.  A TLD is to be designed by an expert in such specialized design, and once complete the parameters on this TLD form are entered based upon that design.  Valretro is a provider of dampers, please contact us if you would like for us to provide a quotation for a TLD.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            HelpText.AddBlank()
            HelpText.AddVideo("9lUy58YjOOs")
            Return HelpBuilder.Standard(UIEntries, "Tuned Liquid Damper", "Tuned Liquid Damper", "", "", HelpText.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' DisableValidation works as a re-entry guard. It is raised before RaisePropertyChanged, so
    ''' any validation triggered by that notification returns at once, and it is lowered again on
    ''' both branches. Errors are cleared first, so when no TLD is selected the damper ends with no
    ''' errors.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        If Not IsTLD() Then
            DisableValidation = False
        Else
            ValidationElevationRange("ElevTop", TopElev, "ElevBot", ElevBot, Header)
            ' The width is tested in inches against the greater-than-zero condition.
            Width.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            Width.RaisePropertyChanged()
            DisableValidation = False
        End If
    End Sub

    ''' <summary>
    ''' Each input is created with this damper as its owner and a NameOf key that ties it to its
    ''' property.
    ''' </summary>
    Public Sub New()

        TopElevUI = New UIEntry(Me, "ElevTop", PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Top Elevation", "Enter the top elevation of the damper.  This dimension would typically be provided by the Damper supplier.", NameOf(TopElevUI)) With {
            .Description = "Top of Damper Elevation"
        }

        BotElevUI = New UIEntry(Me, "ElevBot", PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Bottom Elevation", "Enter the bottom elevation of the damper.  This dimension would typically be provided by the Damper supplier.", NameOf(BotElevUI)) With {
            .Description = "Bottom of Damper Elevation"
        }

        Width = New Units.Length(Me, "Radial Width", "Radial Width of Damper", "Enter the radial width of the damper.  This would be the radial distance from the Outer Diameter of the Stack to the Outer Diameter of the Tuned Liquid Damper.  This would typically be provided by the Damper supplier.", PublicConst.Sign.UnSigned, NameOf(Width)) With {
            .SetDefaultFeetMeters = True
        }

        Weight_Steel = New Units.Weight(Me, "Steel Weight", "Steel Weight of the Damper", "Enter the weight of the steel only for the damper, this would NOT include the weight of any liquid.  This would typically be provided by the Damper supplier.", PublicConst.Sign.UnSigned, NameOf(Weight_Steel))
        Weight_Fluid = New Units.Weight(Me, "Fluid Weight", "Fluid weight of the Damper", "Weight of the Fluid only in the damper,  excluding any steel.  This would typically be provided by the Damper supplier.", PublicConst.Sign.UnSigned, NameOf(Weight_Fluid))
        IsPlat = New Units.Boolean(Me, "Is a Platform", "Damper also Used as Platform?", "Will a platform be supported on top of the Damper?  If yes,  then check this box.  The weight of the steel for the damper should include the weight of the platform.", NameOf(IsPlat))

        Header = "Tuned Liquid Damper"
        ValidationClass.SetAll(Me, False)
        _Description = "TLD"

    End Sub

    Public Overrides Sub FileIO(prefix As String)
        ' Elevations go through their backing fields with 0.0 as the default, width goes through
        ' its inch value and weights go through pounds. Each is stored under a key built from the
        ' caller's prefix.
        LineIO($"{prefix}Bot", _ElevBot, 0.0)
        LineIO($"{prefix}Top", _ElevTop, 0.0)
        Width.Inches.LineIO($"{prefix}Width")
        IsPlat.All.LineIO($"{prefix}Plat")
        Weight_Steel.Lb.LineIO($"{prefix}Steel_Weight")
        Weight_Fluid.Lb.LineIO($"{prefix}Fluid_Weight")
    End Sub


    ''' <summary>
    ''' Adds to each riser element's attachment wind area rather than setting it, so repeated calls
    ''' accumulate. For example, a 1.5 ft width with shape factor 0.7 adds 2.1 per element.
    ''' </summary>
    Public Overrides Sub UpdateWindArea()
        If IsTLD() Then
            RiserElems.ForEach(Sub(x As ClsRisElem)
                                   x.WindAreas.Attach += 2 * Width.Feet * x.WindAreas.Cf_Riser
                               End Sub)
            ' The platform is a temporary object built at the damper top with the damper width. It
            ' is given this damper's parent before its own UpdateWindArea adds the platform area.
            If IsPlat Then
                Dim Plat As New ClsPlatform(TopElev, 0, 360, 0, Width.Feet)
                Plat.Parent = Parent
                Plat.UpdateWindArea()
            End If
        End If
    End Sub

    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        If Not IsTLD() Then Return New ClsOutput_Collection()
        Dim TLD_Report As New ClsOutput_Collection
        ' Builds a single-row table whose shape factor is the last riser element's. Width 1.5 ft,
        ' factor 0.7 and length 10 ft give an area of 3, a factored area of 2.1 and a total of 21.
        ' RiserElems.Last needs at least one element.
        With New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: Tuned Liquid Damper (TLD)", Nothing, "", False, True, True)
            .Cols.AddDouble("Top", "Elevation", Unit.Elevation.Places3, (New Double() {TopElev}).ToList)
            .Cols.AddDouble("Bottom", "Elevation", Unit.Elevation.Places3, (New Double() {ElevBot}).ToList)
            .Cols.AddDouble("Damper", "Width", Unit.Length.Ft_m_3places, (New Double() {Width.Feet.Value}).ToList)
            .Cols.AddDouble("Wind", "Area", Unit.WindArea, (New Double() {2 * Width.Feet.Value}).ToList)
            .Cols.AddDouble("Shape", "Factor", Unit.None.Places3, (New Double() {RiserElems.Last.WindAreas.Cf_Riser}).ToList)
            .Cols.AddDouble("Wind Area", "Factored", Unit.WindArea, (New Double() {2 * Width.Feet * RiserElems.Last.WindAreas.Cf_Riser}).ToList)
            .Cols.AddDouble("Wind Area", "Total", Unit.Area.Ft_m_2place, (New Double() {2 * Width.Feet * RiserElems.Last.WindAreas.Cf_Riser * Length.Feet}).ToList)
            .Notes.AddLine($"The {Header} Wind Area accounted for in the 'Attachment' Category.")
            .AddShieldedNote()
            TLD_Report.Add(.Output())
        End With

        ' Builds the platform the same way as UpdateWindArea, at the damper top with its width, so
        ' the reported platform area matches the one added. Its table sits one level below this
        ' damper's.
        If IsPlat Then
            Dim Plats As New ClsPlatform_Collection From {New ClsPlatform(TopElev, 0, 360, 0, Width.Feet) With {.Parent = Parent}}
            Plats.Parent = Parent
            Plats.Header = $"{Header} - {Plats.Header}"
            TLD_Report.Add(Plats.OutputWindArea(TOCLevel + 1))
            TLD_Report.AddLine($"The TLD Platform Wind Area accounted for in the 'Platform' Category.")
            TLD_Report.AddBlank()
        End If

        Return TLD_Report
    End Function

    ''' <summary>
    ''' Returns an empty list when no TLD is selected. Otherwise it draws the damper as a cone with
    ''' equal end diameters: the stack's outside diameter at the top elevation plus twice the width.
    ''' The cone rises from the adjusted bottom elevation through the damper height.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Dim Ents As New devDept.Eyeshot.EntityList
        If Not IsTLD() Then Return Ents
        ' Any exception is swallowed. The list returned is whatever Ents held at that point: the
        ' empty list if drawing failed, or the untranslated shape if TranslateOrigin failed.
        Try
            If GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Tuned Liquid Damper" Then
                Dim OD As Double = FindOD(TopElev).Feet


                Ents = New devDept.Eyeshot.EntityList From {{Eyeshot_Methods.DrawCone(OD + 2 * Width.Feet, OD + 2 * Width.Feet, Width.Feet - 0.5, TopElev - ElevBot, 0, GlobalVars.RefElevs.Elev_Adj + ElevBot, 0), "Dampers & Strakes"}}
                ' Adjust is optional; with Nothing the shape stays where it was drawn.
                Adjust?.TranslateOrigin(Ents)


            Else
                Return New devDept.Eyeshot.EntityList
            End If
        Catch ex As Exception

        End Try
        Return Ents

    End Function


End Class
