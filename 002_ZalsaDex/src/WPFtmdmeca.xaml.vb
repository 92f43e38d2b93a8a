' Provides a WPF dialog that edits a working copy of a tuned mass damper (ClsTMD) for one dynamic
' mode of a structure. It shows the design checks, searches a small grid of pendulum lengths and
' coil diameters for candidate designs, and can export the design and quote to an Excel workbook.
' Edit clones the caller's TMD, opens the window modally and, unless the user cancels, copies the
' edited fields back onto the caller's object. Grid rows are read into TMD by position,
' TMD_Analysis runs, and the results are written back to DgvParameters and DgvOutput, so the row
' order built in the Setup methods must match the order the Get and Send methods use. The
' IsLoading flag stops Update_Analysis and the Excel export from running while the grids are being
' filled.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports ClosedXML.Excel

Public Class WPFtmdmeca
    Implements INotifyPropertyChanged

    'Local variables
    Private IsLoading As Boolean = True

    'Properties
    Public Class Input
        Implements INotifyPropertyChanged
        'declare events
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged with the property name so a bound DgvInput cell refreshes when
        ''' code changes the row.
        ''' </summary>
        Private Sub NotifyPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Row label shown in DgvInput; it is set once, when Setup_dgvInput creates the row.
        ''' </summary>
        Public Property Parameter As String
            Get
                Return _Parameter
            End Get

            Set(ByVal value As String)
                _Parameter = value
                NotifyPropertyChanged("Parameter")
            End Set
        End Property
        ''' <summary>
        ''' Text held in the input cell; GetValsFromDgv_dgvInput parses it by row position, so this
        ''' is display text rather than a number.
        ''' </summary>
        Public Property Value As String
            Get
                Return _Value
            End Get

            Set(ByVal value As String)
                _Value = value
                NotifyPropertyChanged("Value")
            End Set
        End Property

        Private _Parameter As String
        Private _Value As String
    End Class
    ''' <summary>
    ''' One row of DgvParameters. The first 27 rows hold editable design values and the last 7 hold
    ''' computed results, which SendValstoDgv_dgvParameters flags with IsReadonly.
    ''' </summary>
    Public Class Parameters
        Implements INotifyPropertyChanged
        'declare events
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private Sub NotifyPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Auto-property with no change notification; it is set only when Setup_dgvParameters
        ''' creates the row.
        ''' </summary>
        Public Property Parameter As String
        ''' <summary>
        ''' Display text of the parameter; the notification lets the grid show the values that
        ''' SendValstoDgv_dgvParameters writes after each analysis.
        ''' </summary>
        Public Property Value As String
            Get
                Return _Value
            End Get

            Set(ByVal value As String)
                _Value = value
                NotifyPropertyChanged("Value")
            End Set
        End Property
        ''' <summary>
        ''' Set to True for the computed rows so that a binding on this flag can lock those cells;
        ''' it defaults to False.
        ''' </summary>
        Public Property IsReadonly As Boolean
            Get
                Return _IsReadonly
            End Get

            Set(ByVal value As Boolean)
                _IsReadonly = value
                NotifyPropertyChanged("IsReadonly")
            End Set
        End Property


        Private _Value As String
        Private _IsReadonly As Boolean = False
    End Class

    ''' <summary>
    ''' One row of DgvOutput built from a worst-case check; Ratio holds the check ratio already
    ''' formatted to two decimals.
    ''' </summary>
    Public Class Output
        Implements INotifyPropertyChanged
        'declare events
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private Sub NotifyPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        Public Property Description As String
            Get
                Return _Description
            End Get

            Set(ByVal value As String)
                _Description = value
                NotifyPropertyChanged("Description")
            End Set
        End Property
        Public Property Ratio As String
            Get
                Return _Ratio
            End Get

            Set(ByVal value As String)
                _Ratio = value
                NotifyPropertyChanged("Ratio")
            End Set
        End Property
        Public Property Result As String
            Get
                Return _Result
            End Get

            Set(ByVal value As String)
                _Result = value
                NotifyPropertyChanged("Result")
            End Set
        End Property

        Private _Description As String
        Private _Ratio As String
        Private _Result As String
    End Class

    ''' <summary>
    ''' One row of DgvSolutions, with no change notification. All values except Score are set when
    ''' SendValstoDgv_dgvSolutions creates the row, and BtnOptimize_Click fills Score once every row
    ''' exists. Soln is the 1-based candidate number, so the row with Soln n maps to TMD_Col(n - 1).
    ''' </summary>
    Public Class Solutions
        Public Property PendLen As String
        Public Property Dcoil As String
        Public Property Ncoil As String
        Public Property MassHt As String
        Public Property Ma As String
        Public Property Be As String
        Public Property CostValretro As String
        Public Property CostStruc As String
        Public Property TotPrice As String
        Public Property Score As String
        Public Property Soln As Integer

    End Class


    'Dimension local variables
    Private Property TMD As ClsTMD
    Private Property Elev_Max As Double
    Private Property Elev_Min As Double
    ''' <summary>
    ''' Structure data whose DynModeCol supplies the dynamic mode; it is also passed to TMD_Analysis
    ''' and Solve_TMD_Be.
    ''' </summary>
    Private Property STS As New ClsVortex_STS16
    ''' <summary>
    ''' Mode number that Get_DynMode uses to pick the mode out of STS.
    ''' </summary>
    Private Property ModeNum As Integer

    ''' <summary>
    ''' Candidate designs kept by the optimizer, in the same order as the DgvSolutions rows, so the
    ''' row with Soln n is TMD_Col(n - 1).
    ''' </summary>
    Private Property TMD_Col As New ClsTMD_Collection
    ''' <summary>
    ''' Worst-case results passed to TMD_Analysis and listed in DgvOutput; SendValstoDgv_dgvOutput
    ''' shows no rows while this is Nothing.
    ''' </summary>
    Private Property Worst As ClsWorstCase_Collection

    ''' <summary>
    ''' Quote details passed in and out through the ByRef argument of Edit, and edited by the user
    ''' during Excel export.
    ''' </summary>
    Private Property Quote As ClsQuote
    ''' <summary>
    ''' Starts as True, so every way of closing the window except Cancel makes Edit copy the changes
    ''' back to the caller.
    ''' </summary>
    Private Property Edited() As Boolean = True

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Backing list for DgvParameters; raising PropertyChanged lets a binding on this property see
    ''' the new list created in Setup_dgvParameters.
    ''' </summary>
    Public Property ListParameters As List(Of Parameters)
        Get
            Return _ListParameters
        End Get

        Set(ByVal value As List(Of Parameters))
            _ListParameters = value
            NotifyPropertyChanged("ListParameters")
        End Set
    End Property

    'Read-Write local variables
    Private ListDgvInput As List(Of Input)
    Private _ListParameters As List(Of Parameters)
    ''' <summary>
    ''' Rows for DgvOutput, rebuilt on each call to SendValstoDgv_dgvOutput.
    ''' </summary>
    Private ListOutput As List(Of Output)
    ''' <summary>
    ''' Rows for DgvSolutions, rebuilt on each optimizer run; its order matches TMD_Col and the
    ''' score lists in BtnOptimize_Click.
    ''' </summary>
    Private ListSolution As List(Of Solutions)

    ''' <summary>
    ''' Builds the grids on first display and runs the first analyses. The order matters: the Setup
    ''' methods create the row lists that SendValstoDgv_dgvParameters fills, and that method ends by
    ''' setting IsLoading back to False, so the Update_Analysis calls that follow do run.
    ''' </summary>
    Private Sub FrmTMDValretro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Loaded

        Try

            IsLoading = True

            Setup_dgvInput()
            Setup_dgvParameters()
            Setup_dgvSolutions()
            SendValstoDgv_dgvParameters()

            ' Each pass reads the grids into TMD, analyses the design and rewrites the grids, so a
            ' later pass starts from the derived values (mass height, damping, weights) written by
            ' the pass before it.
            Update_Analysis()

            Update_Analysis()
            Update_Analysis()

            ' This reset also covers the case where SendValstoDgv_dgvParameters caught an error
            ' before its own reset. That would leave IsLoading True and make the calls above
            ' return at once.
            IsLoading = False

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Marks the edit as abandoned, so Edit leaves the caller's TMD and quote untouched.
    ''' </summary>
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click

        Edited = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tries 15 combinations: pendulum lengths of 36, 48 and 60 in, each with coil diameters from 8
    ''' to 12 in. It keeps those with a positive coil count, lists them in DgvSolutions and scores
    ''' each one. Each candidate starts from a clone of the current TMD, so the search does not
    ''' change the design on screen.
    ''' </summary>
    Private Sub BtnOptimize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOptimize.Click
        Try

        ' The grids are read first so every candidate inherits the user's current inputs. The
        ' Send/Get pair on the parameters applies the defaults in SendValstoDgv_dgvParameters
        ' before the values are read back.
        GetValsFromDgv_dgvInput()

        SendValstoDgv_dgvParameters()
        GetValsFromDgv_dgvParameters()

        ' Snapshot of the current design; each candidate below clones it, so changes made to one
        ' candidate do not carry into the next.
        Dim TMD_temp As ClsTMD = TMD.Clone
        Dim dynMode As ClsDynMode = Get_DynMode()

        'List to store the Sub-Criteria scores
        Dim ListPendLen As New List(Of Double)
        Dim ListDcoil As New List(Of Double)
        Dim ListMa As New List(Of Double)
        Dim ListNcoil As New List(Of Double)
        Dim ListMassHt As New List(Of Double)
        Dim ListBe As New List(Of Double)
        Dim ListCostValretro As New List(Of Double)
        Dim ListCostStruc As New List(Of Double)

        ' Clearing both lists together keeps TMD_Col and ListSolution aligned, so Soln numbers map
        ' to TMD_Col positions.
        TMD_Col.Clear()
        ListSolution = New List(Of Solutions)
        Dim Soln As Integer = 0
        ' Step 12 gives three lengths: 36, 48 and 60 in.
        For PendLen As Double = 36 To 60 Step 12
            ' The default step of 1 gives five diameters: 8, 9, 10, 11 and 12 in.
            For Dcoil As Double = 8 To 12
                Dim TMDTemp As ClsTMD = TMD_temp.Clone
                With TMDTemp
                    .Pend_Length.Inches.Value = PendLen
                    .Dcoil.Inches.Value = Dcoil
                    ' The coil count is set from the optimizer before the weights are updated,
                    ' because Update_Weights and the calculations after it use the TMD as set up
                    ' here.
                    .Ncoils.Places1.Value = .Optimize_Ncoils(dynMode)
                    .Update_Weights(dynMode)

                    ' ListBe stores this ratio, while the Be column of the grid gets Btmd.
                    Dim fa_fao_ratio As Double = .Calc_fa_fao_ratio(dynMode)
                    Dim ma As Double = .Calc_ma(dynMode)
                    'Get the Be given the Ncoils
                    .Solve_TMD_Be(.List_f(dynMode), STS, dynMode, Nothing)
                    Dim Btmd As Double = .Btmd

                    'Get all Costs
                    Dim Cost_Valretro As Double = .Cost_Valretro()
                    ' Customer structure cost and total price depend on the mode; the
                    ' Cost_Valretro cost does not take it.
                    Dim Cost_Struc As Double = .Cost_Struc(dynMode)
                    Dim Price_Tot As Double = .Price_Tot(dynMode)
                    Dim Mass_Ht As Units.Length = .Mass_Ht

                    ' Candidates whose optimized coil count is zero or less are dropped, so Soln
                    ' counts only the kept rows. For example, if 3 of the 15 fail, Soln runs from
                    ' 1 to 12.
                    If .Ncoils.Places1 > 0 Then
                        ListPendLen.Add(PendLen)
                        ListNcoil.Add(.Ncoils.Places1)
                        ListDcoil.Add(Dcoil)
                        ListBe.Add(fa_fao_ratio)
                        ListMa.Add(ma)
                        ListMassHt.Add(Btmd)
                        ListCostValretro.Add(Cost_Valretro)
                        ListCostStruc.Add(Cost_Struc)
                        Soln += 1
                        ' The row gets Soln as its ID, and the matching TMDTemp is added to
                        ' TMD_Col right after, which keeps ID n at TMD_Col(n - 1).
                        SendValstoDgv_dgvSolutions(Soln, PendLen, Dcoil, .Ncoils.Value, Mass_Ht, ma, Btmd, Cost_Valretro, Cost_Struc, Price_Tot)
                        TMD_Col.Add(TMDTemp)
                    End If
                End With
            Next
        Next
        ' Binds the grid to the list built in the loop; the user cannot add rows.
        DgvSolutions.ItemsSource = ListSolution
        DgvSolutions.CanUserAddRows = False
        'Replicate the Automatic Function of the spreadsheet
        Dim ListScore As New List(Of Double)
        Dim List_fa_fao_weight As New List(Of Double)
        Dim List_fa_fao_scrs As New List(Of Double)
        Dim ListCostValretro_scrs As New List(Of Double)
        Dim ListCostStruc_scrs As New List(Of Double)

        ' Damping score is each Btmd (held in ListMassHt) divided by the largest, so the
        ' best-damped candidate scores 1. If no candidate survived the filter, Max and Min on
        ' the empty lists throw, and the Catch below shows the error.
        Dim fa_fao_Max As Double = ListMassHt.Max
        List_fa_fao_scrs.AddRange(ListMassHt.Select(Function(item) item / fa_fao_Max))

        ' The coil-diameter weight favours 10 in through 10 / (10 + |Dcoil - 10|). A diameter of
        ' 10 gives 1, 9 or 11 give 0.909, and 8 or 12 give 0.833.
        List_fa_fao_weight.AddRange(ListDcoil.Select(Function(item) Math.Abs(item - 10)).Select(Function(Diff) 10 / (10 + Diff)))

        ' Each cost score is the cheapest cost divided by that candidate's cost, so the cheapest
        ' scores 1 and one costing twice as much scores 0.5.
        Dim CostValretroMin As Double = ListCostValretro.Min
        ListCostValretro_scrs.AddRange(ListCostValretro.Select(Function(item) CostValretroMin / item))

        Dim CostStrucMin As Double = ListCostStruc.Min
        ListCostStruc_scrs.AddRange(ListCostStruc.Select(Function(item) CostStrucMin / item))

        ' The total score is the sum of four sub-scores, each at most 1, so the best possible
        ' total is 4. Example: best damping (1), Dcoil 12 (0.833) and cost scores of 0.8 and 0.9
        ' give 3.533.
        For i As Integer = 0 To List_fa_fao_scrs.Count - 1
            ListScore.Add(List_fa_fao_scrs(i) + List_fa_fao_weight(i) + ListCostValretro_scrs(i) + ListCostStruc_scrs(i))

        Next
        ' Relies on ListSolution holding one row per score in the same order; both were filled
        ' inside the same If block of the loop.
        For i As Integer = 0 To ListScore.Count - 1
            ListSolution(i).Score = Format(ListScore(i), "0.000")
        Next

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the window modally on a clone of _TMD. If the user did not cancel, it copies the
    ''' edited design fields back onto the caller's _TMD and returns the quote through _Quote. The
    ''' return value is the Edited flag.
    ''' </summary>
    Public Shared Function Edit(ByVal _TMD As ClsTMD, ByVal _STS As ClsVortex_STS16, ByRef _Quote As ClsQuote, ByVal _ModeNum As Integer,
                                _ElevMax As Double, _ElevMin As Double) As Boolean

        Dim Frm As New WPFtmdmeca()

        With Frm
            ' Editing a clone keeps the caller's object unchanged until the copy-back below.
            .TMD = _TMD.Clone
            .STS = _STS
            .ModeNum = _ModeNum
            .Elev_Max = _ElevMax
            .Elev_Min = _ElevMin
            .Quote = _Quote

            ' Blocks until the window closes; Edited is False only after Cancel.
            .ShowDialog()

            If .Edited Then
                _Quote = .Quote

                'Update the TMD
                .TMD.Included.Value = True
                ' Marks the design as included, then copies it field by field onto the caller's
                ' _TMD rather than replacing that object.
                With .TMD
                    _TMD.Included = .Included
                    _TMD.Elevation = .Elevation
                    _TMD.MassRatio = .MassRatio
                    _TMD.Nsprings = .Nsprings
                    _TMD.Nsup = .Nsup
                    _TMD.Fn_Lwr = .Fn_Lwr
                    _TMD.Fn_Upr = .Fn_Upr
                    _TMD.Bstruc = .Bstruc
                    ' For unit-typed lengths only .Value is assigned, onto the caller's existing
                    ' unit objects.
                    _TMD.Pend_Length.Value = .Pend_Length.Value

                    _TMD.Dcoil.Value = .Dcoil.Value
                    _TMD.Ncoils = .Ncoils
                    _TMD.Nsprings = .Nsprings
                    _TMD.Drod.Value = .Drod.Value
                    _TMD.Tmass.Value = .Tmass.Value
                    _TMD.Cutout_Width.Value = .Cutout_Width.Value
                    _TMD.Nstiff = .Nstiff
                    _TMD.Dstiff.Value = .Dstiff.Value
                    _TMD.Tstiff.Value = .Tstiff.Value
                    _TMD.Langle.Value = .Langle.Value
                    _TMD.Tangle.Value = .Tangle.Value
                    _TMD.Spfac = .Spfac
                    _TMD.Tblock = .Tblock
                    _TMD.Lblock = .Lblock
                    _TMD.Dtube.Value = .Dtube.Value
                    _TMD.Wtube.Value = .Wtube.Value
                    _TMD.Ttube.Value = .Ttube.Value
                    _TMD.Repad_Wid.Value = .Repad_Wid.Value
                    _TMD.Repad_Thk.Value = .Repad_Thk.Value
                    _TMD.Fy_Mass = .Fy_Mass
                    _TMD.Fy_Angle = .Fy_Angle
                    _TMD.Fy_Tube = .Fy_Tube
                    _TMD.Fy_Rods = .Fy_Rods
                    _TMD.ZCost_Mass = .ZCost_Mass
                    _TMD.ZCost_Sup = .ZCost_Sup
                    _TMD.Profit_margin = .Profit_margin

                    ' Derived results from the last analysis are copied as well, so the caller
                    ' gets the mass height, damping and weights without rerunning the analysis.
                    _TMD.Mass_Ht.Value = .Mass_Ht.Value
                    _TMD.Btmd = .Btmd

                    _TMD.Mass_OD.Value = .Mass_OD.Value
                    _TMD.Wt_Mass = .Wt_Mass
                    _TMD.Wt_Tot = .Wt_Tot
                    _TMD.IsChainAbove = .IsChainAbove
                    _TMD.IsChainBelow = .IsChainBelow

                End With
            End If

            ' True unless Cancel was pressed.
            Edit = .Edited

        End With
    End Function

    ''' <summary>
    ''' Finds the mode in STS whose ModeNum matches. If none matches, it returns a new empty
    ''' ClsDynMode instead of Nothing, so callers can read from it without a null check.
    ''' </summary>
    Private Function Get_DynMode() As ClsDynMode
        Return STS.DynModeCol.FirstOrDefault(Function(dynMode) dynMode.ModeNum = ModeNum, New ClsDynMode)
    End Function

    ''' <summary>
    ''' Parses the eight DgvInput rows back into TMD by position; the order must match the rows
    ''' added in Setup_dgvInput.
    ''' </summary>
    Private Sub GetValsFromDgv_dgvInput()
        '----------------------------------------
        'Now get the TMD data from dgvInput
        '----------------------------------------
        Dim InputIndex As Integer = -1

        InputIndex += 1
        ' Passes True here, matching the True used when Setup_dgvInput sent the elevation to the
        ' grid.
        TMD.Elevation = Unit.Elevation.Flex3.GetValFromForm(ListDgvInput(InputIndex).Value, GlobalVars.UnitsGlobal, True)

        InputIndex += 1
        TMD.MassRatio = Unit.None.Places3.GetValFromForm(ListDgvInput(InputIndex).Value)

        InputIndex += 1
        TMD.Nsprings = Unit.Integer.GetValFromForm(ListDgvInput(InputIndex).Value)

        InputIndex += 1
        TMD.Fn_Lwr.DisplayValue = ListDgvInput(InputIndex).Value

        InputIndex += 1
        TMD.Fn_Upr.DisplayValue = ListDgvInput(InputIndex).Value

        InputIndex += 1
        TMD.Bstruc = Unit.None.Places3.GetValFromForm(ListDgvInput(InputIndex).Value)

        InputIndex += 1
        ' Any text other than "true", in any letter case, sets the chain flag to False.
        Dim S = ListDgvInput(InputIndex).Value
        Select Case S.ToUpper
            Case "TRUE"
                TMD.IsChainAbove.Value = True
            Case Else
                TMD.IsChainAbove.Value = False
        End Select

        InputIndex += 1
        S = ListDgvInput(InputIndex).Value
        Select Case S.ToUpper
            Case "TRUE"
                TMD.IsChainBelow.Value = True
            Case Else
                TMD.IsChainBelow.Value = False
        End Select


    End Sub
    ''' <summary>
    ''' Reads the 27 editable DgvParameters rows (indices 0 to 26) into TMD by position; the 7
    ''' computed rows after them are never read back. The order must match Setup_dgvParameters and
    ''' SendValstoDgv_dgvParameters.
    ''' </summary>
    Private Sub GetValsFromDgv_dgvParameters()
        Dim ParametersInd As Integer = -1

        '-----------------------------------------
        'Now get the data from dgvParameters
        '-----------------------------------------
        ParametersInd += 1
        TMD.Pend_Length.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Dcoil.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Ncoils.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Nsup = Unit.Integer.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Drod.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Tmass.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Cutout_Width.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Nstiff = Unit.Integer.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Dstiff.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Tstiff.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Langle.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Tangle.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Spfac = Unit.None.Places3.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Tblock = Unit.Length.In_mm.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Lblock = Unit.Length.In_mm.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Dtube.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Wtube.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Ttube.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Repad_Wid.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Repad_Thk.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        ' Yield strengths are parsed with the same Psi_KPa unit that SendValstoDgv_dgvParameters
        ' uses to format them, so values keep the same unit both ways.
        TMD.Fy_Mass = Unit.Stress.Psi_KPa.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Fy_Angle = Unit.Stress.Psi_KPa.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Fy_Tube = Unit.Stress.Psi_KPa.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.Fy_Rods = Unit.Stress.Psi_KPa.GetValFromForm(ListParameters(ParametersInd).Value)

        ParametersInd += 1
        TMD.ZCost_Mass.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.ZCost_Sup.DisplayValue = ListParameters(ParametersInd).Value

        ParametersInd += 1
        TMD.Profit_margin = Unit.None.Places3.GetValFromForm(ListParameters(ParametersInd).Value)

    End Sub

    ''' <summary>
    ''' Writes TMD into DgvParameters, first the 27 editable rows and then the 7 computed rows,
    ''' which are marked read-only. IsLoading is held True while most rows are written and is set to
    ''' False before the last row.
    ''' </summary>
    Private Sub SendValstoDgv_dgvParameters()

        Try
            Dim ParametersInd As Integer = -1
            IsLoading = True

            ' Defaults applied before display: fewer than 3 supports becomes 4, a stiffener depth
            ' of zero or less becomes 4 in, and a stiffener thickness of zero or less takes the
            ' mass plate thickness.
            If TMD.Nsup < 3 Then TMD.Nsup = 4
            If TMD.Dstiff.Inches <= 0 Then TMD.Dstiff.Inches.Value = 4
            If TMD.Tstiff.Inches <= 0 Then TMD.Tstiff.Inches.Value = TMD.Tmass.Inches


            '-----------------------------------------
            'Send the data to dgvParameters
            '-----------------------------------------

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Pend_Length.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Dcoil.DisplayValueFormatted

            ParametersInd += 1
            ' Ncoils is written as its raw Value rather than as a formatted display value.
            ListParameters(ParametersInd).Value = TMD.Ncoils.Value

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Integer.SendStrToForm(TMD.Nsup, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Drod.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Tmass.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Cutout_Width.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Integer.SendStrToForm(TMD.Nstiff, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Dstiff.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Tstiff.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Langle.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Tangle.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.None.Places3.SendStrToForm(TMD.Spfac, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Length.In_mm.SendStrToForm(TMD.Tblock, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Length.In_mm.SendStrToForm(TMD.Lblock, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Dtube.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Wtube.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Ttube.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Repad_Wid.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Repad_Thk.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Stress.Psi_KPa.SendStrToForm(TMD.Fy_Mass, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Stress.Psi_KPa.SendStrToForm(TMD.Fy_Angle, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Stress.Psi_KPa.SendStrToForm(TMD.Fy_Tube, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Stress.Psi_KPa.SendStrToForm(TMD.Fy_Rods, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.ZCost_Mass.DisplayValue

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.ZCost_Sup.DisplayValue

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.None.Places3.SendStrToForm(TMD.Profit_margin, False, False)

            '----------------------------
            'Readonly Paremeters
            '----------------------------

            Dim Index As Integer = ParametersInd
            ' Frequency and reduced mass come from the selected mode, not from TMD, so edits to
            ' the design do not change them.
            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Dynamic.Hz.SendStrToForm(Get_DynMode.Frequency, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.Weight.Lb_Kg.Places0.SendStrToForm(Get_DynMode.ReducedMass, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Mass_Ht.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = Unit.None.Places4.SendStrToForm(TMD.Btmd, False, False)

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Mass_OD.DisplayValueFormatted

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Wt_Tot.DisplayValueFormatted

            ' Index started at the last editable row (26), so these seven steps flag rows 27 to 33
            ' as read-only, which covers every computed row, including Wt Mass below.
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True
            Index += 1
            ListParameters(Index).IsReadonly = True

            ' The reset comes before the last row, so IsLoading is already False when Wt Mass is
            ' written.
            IsLoading = False

            ParametersInd += 1
            ListParameters(ParametersInd).Value = TMD.Wt_Mass.DisplayValueFormatted


            ' Binds the grid to the row list created in Setup_dgvParameters.
            DgvParameters.ItemsSource = ListParameters


        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds DgvOutput from Worst, one row per worst case with its ratio formatted to two
    ''' decimals. When Worst is Nothing, the grid is bound to an empty list.
    ''' </summary>
    Private Sub SendValstoDgv_dgvOutput()
        Try
            ListOutput = New List(Of Output)

            If Worst IsNot Nothing Then
                For Each wc As ClsWorstCase In Worst
                    ListOutput.Add(New Output With {
                                   .Description = wc.Description,
                                   .Ratio = Format(wc.Ratio, "0.00"),
                                   .Result = wc.Result})
                Next
            End If

            DgvOutput.ItemsSource = ListOutput


        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one formatted row to ListSolution. Lengths and counts are shown as whole numbers,
    ''' weights with no decimals, the damping value to three places, and costs as dollars with
    ''' thousands separators, so 12345.6 shows as $12,346.
    ''' </summary>
    Private Sub SendValstoDgv_dgvSolutions(ByVal RowIndex As Integer, ByVal Pend_Len As Double, ByVal Dcoil As Double, ByVal Ncoil As Double, ByVal Mass_Ht As Double,
                                           ByVal ma As Double, ByVal Be As Double,
                                           ByVal Cost_Valretro As Double, ByVal Cost_Struc As Double, ByVal Cost_Total As Double)

        Try
            With ListSolution
                .Add(New Solutions With {
                     .PendLen = Unit.Integer.SendStrToForm(Pend_Len, False, False),
                     .Dcoil = Unit.Integer.SendStrToForm(Dcoil, False, False),
                     .Ncoil = Unit.Integer.SendStrToForm(Ncoil, False, False),
                     .MassHt = Unit.Length.In_mm.SendStrToForm(Mass_Ht, False, False),
                     .Ma = Unit.Weight.Lb_Kg.Places0.SendStrToForm(ma, False, False),
                     .Be = Unit.None.Places3.SendStrToForm(Be, False, False),
                     .CostValretro = Format(Cost_Valretro, "$###,##0"),
                     .CostStruc = Format(Cost_Struc, "$###,##0"),
                     .TotPrice = Format(Cost_Total, "$###,##0"),
                     .Soln = RowIndex
                     })
            End With
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the eight DgvInput rows from TMD; GetValsFromDgv_dgvInput reads them back in this
    ''' same order.
    ''' </summary>
    Private Sub Setup_dgvInput()
        ' A structural damping of zero or less defaults to 0.002 before it is shown.
        If TMD.Bstruc <= 0 Then TMD.Bstruc = 2.0 / 1000
        With Me
            'List of Input desscriptions
            .ListDgvInput = New List(Of Input)

            With .ListDgvInput
                .Add(New Input With {
                     .Parameter = "Elev Of Support " & Unit.Elevation.Flex3.UnitParenthesis,
                     .Value = Unit.Elevation.Flex3.SendStrToForm(TMD.Elevation, False, True)
                     })
                .Add(New Input With {
                     .Parameter = "Mass Ratio (Fraction)",
                     .Value = Unit.None.Places3.SendStrToForm(TMD.MassRatio, False, False)
                     })
                .Add(New Input With {
                     .Parameter = "Nsprings",
                     .Value = Unit.Integer.SendStrToForm(TMD.Nsprings, False, False)
                     })
                .Add(New Input With {
                     .Parameter = "fn_lwr (Fraction)",
                     .Value = TMD.Fn_Lwr.DisplayValue
                     })
                .Add(New Input With {
                     .Parameter = "fn_upr (Fraction)",
                     .Value = TMD.Fn_Upr.DisplayValue
                     })
                .Add(New Input With {
                     .Parameter = "Structural Damping",
                     .Value = Unit.None.Places3.SendStrToForm(TMD.Bstruc, False, False)
                     })
                .Add(New Input With {
                     .Parameter = "Chain Above?",
                     .Value = Unit.String.SendStrToForm(TMD.IsChainAbove.Value.ToString, False, False)
                     })
                .Add(New Input With {
                     .Parameter = "Chain Below?",
                     .Value = Unit.String.SendStrToForm(TMD.IsChainBelow.Value.ToString, False, False)
                     })

            End With

            'Assign List to DataGrid ItemSource
            With .DgvInput
                .ItemsSource = ListDgvInput
                .CanUserAddRows = False

            End With
        End With
    End Sub
    ''' <summary>
    ''' Adds the solution columns in code, each bound by name to a Solutions property. Pendulum
    ''' length and coil diameter use English-unit headers because the optimizer sets those values in
    ''' inches.
    ''' </summary>
    Private Sub Setup_dgvSolutions()
        DgvSolutions.Columns.Add(GetDGTextColumn("Pendulum Length " + Unit.Length.In_mm.UnitParenthesis("ENGLISH"), "PendLen", 110))
        DgvSolutions.Columns.Add(GetDGTextColumn("Dia of Coil " + Unit.Length.In_mm.UnitParenthesis("ENGLISH"), "Dcoil", 110))
        DgvSolutions.Columns.Add(GetDGTextColumn("# of Coils", "Ncoil", 110))
        DgvSolutions.Columns.Add(GetDGTextColumn("Mass Ht " + Unit.Length.In_mm.UnitParenthesis, "MassHt", 100))
        DgvSolutions.Columns.Add(GetDGTextColumn("Ma " + Unit.Weight.Lb_Kg.Places0.UnitParenthesis, "Ma", 60))
        DgvSolutions.Columns.Add(GetDGTextColumn("Eff Damping", "Be", 100))
        DgvSolutions.Columns.Add(GetDGTextColumn("Cost Valretro ($)", "CostValretro", 100))
        DgvSolutions.Columns.Add(GetDGTextColumn("Cost Customer ($)", "CostStruc", 140))
        DgvSolutions.Columns.Add(GetDGTextColumn("Total Price ($)", "TotPrice", 100))
        DgvSolutions.Columns.Add(GetDGTextColumn("Score", "Score", 80))
        DgvSolutions.Columns.Add(GetDGTextColumn("ID", "Soln", 50))
        DgvSolutions.ItemsSource = ListSolution
    End Sub
    ''' <summary>
    ''' Builds a text column with a two-way binding that updates its source on every change to the
    ''' cell text.
    ''' </summary>
    Private Function GetDGTextColumn(ByVal header As String, ByVal bindName As String, ByVal width As Integer) As DataGridTextColumn
        Dim c As New DataGridTextColumn
        c.Header = header
        c.Binding = New Windows.Data.Binding(bindName) With {.UpdateSourceTrigger = Windows.Data.UpdateSourceTrigger.PropertyChanged, .Mode = Windows.Data.BindingMode.TwoWay}
        c.Width = width
        Return c

    End Function
    ''' <summary>
    ''' Creates the 34 parameter rows with labels only; SendValstoDgv_dgvParameters fills in the
    ''' values. The first 27 rows are editable inputs and the last 7 are computed results, and this
    ''' order is the index map that the Get and Send methods use.
    ''' </summary>
    Private Sub Setup_dgvParameters()
        ListParameters = New List(Of Parameters)
        ListParameters.Add(New Parameters With {.Parameter = "Pendulum Length " + Unit.Length.In_mm.UnitParenthesis("ENGLISH")})
        ListParameters.Add(New Parameters With {.Parameter = "Dia of Coil " + Unit.Length.In_mm.UnitParenthesis("ENGLISH")})
        ListParameters.Add(New Parameters With {.Parameter = "Number of Coils"})
        ListParameters.Add(New Parameters With {.Parameter = "Num Supports"})
        ListParameters.Add(New Parameters With {.Parameter = "Drod (0.5 Or 0.75)" + Unit.Length.In_mm.UnitParenthesis("ENGLISH")})
        ListParameters.Add(New Parameters With {.Parameter = "Tmass " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Mass CutOut Width " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Nstiff"})
        ListParameters.Add(New Parameters With {.Parameter = "Dstiff " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Tstiff " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Langle " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Tangle " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Spfac"})
        ListParameters.Add(New Parameters With {.Parameter = "Tblock " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Lblock " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Tube Depth " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Tube Width " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Tube Thk " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Repad Width " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Repad Thk " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Fy Mass & Stiff " + Unit.Stress.Psi_KPa.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Fy Angle " + Unit.Stress.Psi_KPa.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Fy Tube " + Unit.Stress.Psi_KPa.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Fy Rods " + Unit.Stress.Psi_KPa.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Cost Mass ($/lb)"})
        ListParameters.Add(New Parameters With {.Parameter = "Cost Struc ($/lb)"})
        ListParameters.Add(New Parameters With {.Parameter = "Profit Margin (Fraction)"})

        '---------------------------------
        'Readonly Parameters
        '---------------------------------

        ListParameters.Add(New Parameters With {.Parameter = "Nat Freq " + Unit.Dynamic.Hz.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Mred " + Unit.Weight.Lb_Kg.Places0.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Mass Ht " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Eff Damping"})
        ListParameters.Add(New Parameters With {.Parameter = "Mass OD " + Unit.Length.In_mm.UnitParenthesis})
        ListParameters.Add(New Parameters With {.Parameter = "Wt Tot " + Unit.Weight.Lb_Kg.Places0.UnitParenthesis})

        ListParameters.Add(New Parameters With {.Parameter = "Wt Mass " + Unit.Weight.Lb_Kg.Places0.UnitParenthesis})

        DgvParameters.CanUserAddRows = False
    End Sub

    ''' <summary>
    ''' Runs a full analysis cycle after an edit: it reads both grids into TMD, analyses the design,
    ''' then refreshes the output and parameter grids. It does nothing while IsLoading is True, so
    ''' calls made during grid setup are skipped.
    ''' </summary>
    Private Sub Update_Analysis()
        If IsLoading Then Exit Sub

        ' Parameters are read before inputs; the two methods set different TMD fields, so either
        ' order gives the same TMD.
        GetValsFromDgv_dgvParameters()
        GetValsFromDgv_dgvInput()

        TMD.TMD_Analysis(Get_DynMode, STS, Worst)

        SendValstoDgv_dgvOutput()
        ' Writing the parameters back shows the recomputed read-only results and any defaults
        ' applied to TMD.
        SendValstoDgv_dgvParameters()
    End Sub

    ''' <summary>
    ''' Runs the analysis on TMD as last read from the grids and opens the detailed calculation
    ''' report; cell edits keep TMD current through Update_Analysis.
    ''' </summary>
    Private Sub BtnAnalysis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnAnalysis.Click
        Try

            Dim AnalysisCol As ClsOutput_Collection = TMD.TMD_Analysis(Get_DynMode, STS, Worst)

            WPFOutput.ViewAnalysis("Valretro TMD Calculations", AnalysisCol, False, "", Nothing)

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads both grids into TMD so the latest edits are included, then closes with Edited still
    ''' True, so Edit copies the changes back.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        Try

            GetValsFromDgv_dgvInput()
            GetValsFromDgv_dgvParameters()
            Me.Close()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the current design and quote into named ranges of a macro-enabled workbook. The
    ''' workbook is either a fresh copy of the template, placed in a Calculations folder beside the
    ''' open file, or one the user picks.
    ''' </summary>
    Private Sub BtnExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnExcel.Click


        Dim xlWorksheet As IXLWorksheet
        Dim xlWorkBook As XLWorkbook = Nothing

        Try

            ' No export takes place while the window is still being filled.
            If IsLoading Then Exit Sub

            '------------------------------------------
            'Give user option to copy the spreadsheet,
            'or use the Default Spreadsheet
            '------------------------------------------
            Dim CalcPath As String = String.Format("{0}\{1}", Path.GetDirectoryName(FileMgmt.CurrentFileName), "Calculations")

            ' Yes copies the template; any other answer falls through to picking an existing
            ' workbook.
            Dim Result As MessageBoxResult = ValretroBox.Show(String.Format("Do you want to copy a New 'TMD_Design' spreadsheet to the {0} folder under the same folder where this file is saved: {1}, and use that for export?", "Calculations", CalcPath),
    "Copy new Spreadsheet?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Dim xlFile As String
            Select Case Result
                Case MessageBoxResult.Yes
                    ' CreateDirectory returns without error when the folder already exists.
                    Directory.CreateDirectory(CalcPath)
                    xlFile = Path.Combine(CalcPath, "TMD_Design.xlsm")
                    FileCopy("\\fileserver.example\Valretro_Tools\Damper\TMD\TMD_Design.xlsm", xlFile)
                Case Else
                    Dim ofd = New Microsoft.Win32.OpenFileDialog() With {
                        .DefaultExt = "xlsm",
                        .FileName = "",
                        .Filter = "Excel Workbook|*.xlsm",
                        .FilterIndex = 1
                        }
                    ofd.ShowDialog()
                    xlFile = ofd.FileName
                    ' Cancelling the dialog leaves FileName empty, which ends the export before
                    ' any workbook is opened.
                    If xlFile = "" Or xlFile = "*" Then Exit Sub
            End Select


            ' Looking up a worksheet name the workbook lacks throws, and the Catch reports the
            ' error.
            xlWorkBook = New XLWorkbook(xlFile)
            xlWorksheet = xlWorkBook.Worksheet("TMD Quote")
            Dim DynMode As ClsDynMode = Get_DynMode()
            Dim Water_Elev_Max As Double = DynMode.RisElems.RiserHt

            ' The support distance is the riser height of the mode minus the damper elevation; for
            ' example, 120 minus 95 gives 25.
            xlWorksheet.Range("Sup_Dist").Value = Water_Elev_Max - TMD.Elevation
            xlWorksheet.Range("Wt").Value = TMD.Wt_Tot.Lb.Value
            xlWorksheet.Range("MassHt").Value = TMD.Mass_Ht.Inches.Value
            xlWorksheet.Range("Nsup").Value = TMD.Nsup
            xlWorksheet.Range("Pend_Len").Value = TMD.Pend_Length.Inches.Value
            xlWorksheet.Range("nf").Value = DynMode.Frequency
            xlWorksheet.Range("Mode").Value = DynMode.ModeNum
            xlWorksheet.Range("ScopeEngr").Value = "Y"
            xlWorksheet.Range("ScopeFab").Value = "N"
            xlWorksheet.Range("ScopeInst").Value = "N"

            xlWorksheet = xlWorkBook.Worksheet("TMD_Estimate")
            xlWorksheet.Range("Dc").Value = TMD.Dcoil.Inches.Value
            xlWorksheet.Range("Nc").Value = TMD.Ncoils.Places1.Value
            xlWorksheet.Range("Nsprings").Value = TMD.Nsprings
            xlWorksheet.Range("Drod").Value = TMD.Drod.Inches.Value

            xlWorksheet = xlWorkBook.Worksheet("TMD")
            xlWorksheet.Range("Stack_OD").Value = TMD.Calc_Stack_OD(DynMode)
            xlWorksheet.Range("Stack_Thk").Value = TMD.Calc_Stack_Thk(DynMode, False)
            xlWorksheet.Range("Angle_Leg").Value = TMD.Langle.Inches.Value
            xlWorksheet.Range("Angle_Thk").Value = TMD.Tangle.Inches.Value
            xlWorksheet.Range("Mass_OD").Value = TMD.Calc_Mass_OD(DynMode)
            xlWorksheet.Range("Mass_Ht").Value = TMD.Mass_Ht.Inches.Value
            xlWorksheet.Range("Mass_Thk").Value = TMD.Tmass.Inches.Value
            xlWorksheet.Range("Mass_Ring_Depth").Value = TMD.Dstiff.Inches.Value
            xlWorksheet.Range("Mass_Ring_Thk").Value = TMD.Tstiff.Inches.Value
            xlWorksheet.Range("Mass_Num_Stiff").Value = TMD.Nstiff
            ' Chain flags are written as 1 or 0 rather than as True or False.
            xlWorksheet.Range("ChainAbove").Value = If(TMD.IsChainAbove, 1, 0)
            xlWorksheet.Range("ChainBelow").Value = If(TMD.IsChainBelow, 1, 0)

            xlWorksheet = xlWorkBook.Worksheet("TMD Quote")
            ' Lets the user edit the quote details first, so the workbook receives the values as
            ' edited.
            WPFUserInput.Edit(Quote, "Quote Information", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, True, Nothing)
            xlWorksheet.Range("QuoteNo").Value = Quote.QuoteNo
            xlWorksheet.Range("QuoteBy").Value = Quote.QuoteBy
            xlWorksheet.Range("Client").Value = Quote.Client
            xlWorksheet.Range("Project").Value = Quote.Project
            xlWorkBook.Save()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        Finally
            ' Runs on success and on error, so the workbook is released either way.
            If xlWorkBook IsNot Nothing Then xlWorkBook.Dispose()
            GC.Collect()
            GC.WaitForPendingFinalizers()

        End Try


    End Sub

    ''' <summary>
    ''' Shows the help text of a fresh ClsTMD, independent of the design being edited.
    ''' </summary>
    Private Sub BtnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHelp.Click

        WPFOutput.ViewHelp("Tuned Mass Damper", New ClsTMD().Help(0, HorizontalAlignment.Center))
    End Sub

    ''' <summary>
    ''' Ending a cell edit in either editable grid triggers a full reanalysis.
    ''' </summary>
    Private Sub Dgv_CellEditEnding(ByVal sender As Object, ByVal e As DataGridCellEditEndingEventArgs) Handles DgvParameters.CellEditEnding, DgvInput.CellEditEnding

        Update_Analysis()

    End Sub

    ''' <summary>
    ''' Loads the double-clicked candidate into the parameter grid, optionally sizing rods and
    ''' shackles first, and then reruns the analysis.
    ''' </summary>
    Private Sub DgvSolutions_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles DgvSolutions.MouseDoubleClick

        Dim DgvSolutions As DataGrid = CType(sender, DataGrid)
        Dim Selected As Solutions = TryCast(DgvSolutions.SelectedItem, Solutions)
        ' A double-click that leaves no row selected does nothing.
        If Selected Is Nothing Then Exit Sub

        Dim Result As MessageBoxResult = ValretroBox.Show("This solution will be sent to the parameters box at the bottom of the screen.  Would you Like me to automatically size the rods And shackles?",
    "Size Rods And Shackles?", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        Select Case Result
            Case MessageBoxResult.Cancel
                Exit Sub
            Case MessageBoxResult.Yes
                'Replace the Parameters in the dgvParameters
                GetValsFromDgv_dgvParameters()
                ' Both branches map the 1-based Soln of the chosen row to its TMD_Col
                ' position, so the candidate is the same whatever the row order.
                Dim Soln As Integer = Selected.Soln
                ' The optimizer's IDs start at 1, and this guard skips loading when Soln is 0.
                If Soln <> 0 Then
                    ' The stored candidate becomes the working design, and the parameter grid is
                    ' then refilled from it.
                    TMD = TMD_Col(Soln - 1)
                    TMD.Size_Rods(Get_DynMode)
                    SendValstoDgv_dgvParameters()
                End If
            Case MessageBoxResult.No
                'Replace the Parameters in the dgvParameters
                GetValsFromDgv_dgvParameters()
                ' Same mapping from Soln to TMD_Col, without rod sizing.
                TMD = TMD_Col(Selected.Soln - 1)
                SendValstoDgv_dgvParameters()
        End Select

        'Now update the output DgvOutput
        TMD.TMD_Analysis(Get_DynMode, STS, Worst)

        ' Shows the worst-case results of the analysis just run on the chosen candidate.
        SendValstoDgv_dgvOutput()

    End Sub

End Class
