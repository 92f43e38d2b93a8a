''' <summary>
''' Holds the tuned mass damper attachments of a riser stack and builds their wind area, weight and
''' input echo report tables, and also collects their member joint loads. Every table and load set
''' uses only items whose Included flag is set. The tables receive IsTMD, so they depend on whether
''' the stack's damping criteria name "Tuned Mass Damper" as the device. Weights returns Nothing
''' when that device is not selected and otherwise defers to the base collection.
''' </summary>
<Serializable>
Public Class ClsTMD_Collection
    Inherits StackAttachDiscreteCollection(Of ClsTMD)

    Implements IUserInputs, IStackWeight, IInputEcho

    Public Function IsTMD() As Boolean

        ' An exact string match, so any other device name, or a difference in letter case, gives
        ' False.
        Return StackSys.DampCriteria.Vortex_Device = "Tuned Mass Damper"

    End Function
    Public Sub New()

        Header = "Tuned Mass Damper"
        ValidationClass.SetAll(Me, False)
        StackAttachLoadType = "Point"

        Layer = "Dampers & Strakes"
        FileIOKey = "_TMD_"

    End Sub
    Public Overrides Function OutputWindArea(ByVal TOCLevel As Integer) As ClsOutput_Collection

        Dim filt = Filtered(Function(x As ClsTMD) x.Included)

        Dim table As New Reports.Add.ClsTableData(filt, TOCLevel, Riser.RiserType + "Wind Area: Tuned Mass Damper (TMD)", , , , True, IsTMD)

        ' Top is the attachment elevation less the pendulum length, and bottom also subtracts the
        ' mass height: elevation 200 ft, pendulum 10 ft and mass 5 ft give a top of 190 and a
        ' bottom of 185.
        table.Cols.AddDouble("Top", "Elevation", PublicUnits.Unit.Elevation.Places3, filt.Select(Function(x) x.Elevation - x.Pend_Length.Feet))
        table.Cols.AddDouble("Bottom", "Elevation", PublicUnits.Unit.Elevation.Places3, filt.Select(Function(x) x.Elevation - x.Pend_Length.Feet - x.Mass_Ht.Feet))

        table.Cols.AddDouble("Mass", "OD", PublicUnits.Unit.Length.Ft_m_3places, filt.Select(Function(x) x.Mass_OD.Feet.Value))

        ' Exposed width is the mass OD less the OD of the riser element found at the attachment
        ' elevation, so an 8 ft mass on a 6 ft riser gives 2 ft.
        table.Cols.AddDouble("Wind", "Area", PublicUnits.Unit.WindArea, filt.Select(Function(x) x.Mass_OD.Feet - Riser.RisElems.FindElem(x.Elevation).OD))
        table.Cols.AddDouble("Shape", "Factor", PublicUnits.Unit.None.Places3, filt.Select(Function(x) Riser.RisElems.FindElem(x.Elevation).WindAreas.Cf_Riser))

        Dim _WA As List(Of Double) = filt.Select(Function(x) x.FactoredWindArea()).ToList
        table.Cols.AddDouble("Wind Area", "Factored", PublicUnits.Unit.WindArea, _WA)
        ' Zip pairs each factored area with the same item's length in order, so the total is area
        ' × length per damper.
        table.Cols.AddDouble("Wind Area", "Total", PublicUnits.Unit.Area.Ft_m_2place, _WA.Zip(filt.Select(Function(x) x.Length.Feet), Function(x, y) x * y))

        table.AddShieldedNote()
        table.Notes.AddLine($"The {Header} Wind Area accounted for in the 'Attachment' Category.")

        Return table.Output

    End Function
    Protected Overrides Function MemberJointLoadsDynamic() As ClsRisMembJointLoad_Collection

        Dim ctl_x As New ClsRisMembJointLoad_Collection
        ' Flattens each included damper's dynamic loads into one new collection.
        Return ctl_x.AddItems(Me.Where(Function(x) x.Included).SelectMany(Function(y) y.MemberJointLoadsDynamic))

    End Function
    Protected Overrides Function MemberJointLoads() As ClsRisMembJointLoad_Collection

        Dim ctl_x As New ClsRisMembJointLoad_Collection
        Return ctl_x.AddItems(Me.Where(Function(x) x.Included).SelectMany(Function(y) y.MemberJointLoads))

    End Function
    Public Overrides Function Weights(ByVal TOCLevel As Integer) As Dictionary(Of String, WeightDetails)

        If Not IsTMD() Then Return Nothing

        Return MyBase.Weights(TOCLevel)

    End Function
    Protected Overrides Function OutputWeightTable(ByVal TOCLevel As Integer) As ClsOutput_Collection

        Dim filt = Me.Where(Function(x) x.Included)

        Dim wt_tot As Double = filt.Sum(Function(x) x.Weight.Lb)

        Dim wt_centroid As Double
        ' The zero check leaves the centroid at 0 when there is no weight. Weights of 100 and 300
        ' lb with WtCOG values of 1000 and 6000 give 7000 / 400 = 17.5.
        If (wt_tot.IsNotZero) Then
            wt_centroid = filt.Sum(Function(x) x.WtCOG) / wt_tot
        End If

        Dim table As New Reports.Add.ClsTableData(filt, TOCLevel, Riser.RiserType + $"{StackComponent} [{LoadType}]", , , True, , IsTMD())

        table.Cols.Add(Props.DescriptionUI, "Total")

        table.Cols.Add(Props.COGUI, wt_centroid)
        table.Cols.Add(Props.Weight, wt_tot)

        Return table.Output

    End Function
    Public Overrides Function InputEcho(ByVal TOCLevel As Integer) As ClsOutput_Collection

        Dim table As New Reports.Add.ClsTableData(Me.Where(Function(x) x.Included), TOCLevel, Riser.RiserType + Header, , , , True, IsTMD)
        table.Cols.Add(New IEntry() {Props.Mode,
                       Props.ElevUI,
                       Props.Pend_Length,
                       Props.Mass_OD,
                       Props.Mass_Ht,
                       Props.Wt_Tot,
                       Props.Wt_Mass,
                       Props.BtmdUI})

        Return table.Output

    End Function

End Class
