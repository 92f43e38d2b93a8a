' Computes and reports MWFRS wind pressures on open buildings with free roofs, as an abstract base
' whose subclasses supply the net pressure coefficients, the roof panel sets and the image name.
' SetAll must run first: it copies geometry, slope, wind flow and the panel collection from the
' roof object into this instance. Generate_Output then handles columns and fascia, turns the four
' coefficients into pressures through P, writes a table and adds wind elements to the 3D model.
' The 90 degree direction goes to the separate along-ridge object instead of the coefficient path.
' Column and fascia loads are computed for every direction but printed only for 0 degrees.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.General
Imports ZalsaDex.GlobalVars
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Extensions

<Serializable()> Public MustInherit Class ClsMWFRSOpenBase
    Implements IMWFRSOpen

#Region " Required Variables (Set from Main) "
    ''' <summary>
    ''' SetAll overwrites these defaults from the roof object; UnitTest_Calc_Cn sets only Theta and
    ''' WindFlow, so any other value Calc_Cn reads keeps its default or the last SetAll value.
    ''' </summary>
    Protected Property H As Double 'Ridge Ht
    Protected Property L As Double = 20 'Ridge Length
    Protected Property D As Double = 20 'Ridge Length
    Protected Property WindFlow As String = "Clear"
    Protected Property Theta As Double = 2 'Degrees
#End Region

#Region " Calculated Variables (Set from procedures below) "
    ''' <summary>
    ''' Generate_Output and UnitTest_Calc_Cn read these four values right after calling Calc_Cn, so
    ''' each override has to assign all of them.
    ''' </summary>
    Protected Property Cnw_A As Double
    Protected Property Cnl_A As Double
    Protected Property Cnw_B As Double
    Protected Property Cnl_B As Double
    ''' <summary>
    ''' Compared as exact strings: "Wind Dir 0 Deg" and "Wind Dir 90 Deg" are handled specially, and
    ''' every other value takes the Case Else panel choices.
    ''' </summary>
    Protected Property Wind_Direction As String

    Protected Property Panels As ClsPanel_Collection
    Protected Property OpenRoof As IRoofTypeOpen
    ''' <summary>
    ''' SetAll does not assign this, so it must be set separately before Generate_Output runs for
    ''' "Wind Dir 90 Deg".
    ''' </summary>
    Public Property MWFRSOpenAlongRidge As IMWFRSOpenAlongRidge
#End Region

#Region " Methods that must be in the class "

    Protected MustOverride Function GetPanelsWW() As ClsPanel_Collection

    Protected MustOverride Function GetPanelsLW() As ClsPanel_Collection

    Protected MustOverride Function GetImageName() As String

    Protected MustOverride Sub Calc_Cn()

#End Region

#Region " Setter Methods (Call these first) "

    ''' <summary>
    ''' L is converted to feet through .L.Feet, while the other values are copied as the roof object
    ''' returns them.
    ''' </summary>
    Public Sub SetAll(ByVal _OpenRoof As IRoofTypeOpen, ByVal _Wind_Direction As String) Implements IMWFRSOpen.SetAll

        Me.Wind_Direction = _Wind_Direction
        '
        Me.OpenRoof = _OpenRoof
        With _OpenRoof
            Me.H = .Ht
            Me.L = .L.Feet
            Me.D = .D
            Me.WindFlow = .WindFlow
            Me.Theta = .Slope
            Me.Panels = .Panels
        End With

    End Sub

#End Region

#Region " Common Code: Do not overwrite in class "

    ''' <summary>
    ''' Multiplies qh by G and Cn and keeps the factors in the description text, e.g. assumed qh =
    ''' 20 psf, G = 0.85, Cn = -1.2 give 20•0.85•(-1.2) = -20.4 psf, where the negative sign means
    ''' suction away from the surface.
    ''' </summary>
    Public Overridable Function P(ByVal Cn As Parameter) As Parameter

        Dim qh As Parameter = ASCE.Standard.Qh
        Dim G As Parameter = ASCE.Standard.G()
        Return New Parameter(qh * G * Cn,
                             Html.Subscript("p", "p"),
                             $"{qh}•{G}•({Cn}) {Ref.Ch27.Pt1.OpenBldgEqn.Brackets}",
                             Unit.WindPress.Psf_KPa)

    End Function

    ''' <summary>
    ''' Works like P but also multiplies by the value from ASCE.Standard.Kd, which is held in Ka and
    ''' shown in the text.
    ''' </summary>
    Public Function P_A722(ByVal Cn As Parameter) As Parameter

        Dim qh As Parameter = ASCE.Standard.Qh
        Dim G As Parameter = ASCE.Standard.G()
        Dim Ka As Parameter = ASCE.Standard.Kd
        Return New Parameter(qh * G * Cn * Ka,
                             Html.Subscript("p", "p"),
                             $"{qh}•{Ka}•({G}•{Cn}) {Ref.Ch27.Pt1.OpenBldgEqn.Brackets}",
                             Unit.WindPress.Psf_KPa)

    End Function

    ''' <summary>
    ''' Returns the report sections in order; the column and fascia helpers also append wind
    ''' elements to Model3D.WindElems as a side effect.
    ''' </summary>
    Public Overridable Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection Implements IMWFRSOpen.Generate_Output

        Dim Out As New ClsOutput_Collection

        Dim RoofType As String = ASCE.Standard.Building.CurrentRoofType.RoofTypeName
        Dim RoofRef As RefEntry = ASCE.Standard.Building.CurrentRoofType.CurrentMWFRSRef

        Dim TOCLevel As Integer = 1

        ' The column and fascia helpers run for every direction so their wind elements reach the
        ' model, but their report output is kept only once, under 0 degrees.
        If Wind_Direction = "Wind Dir 0 Deg" Then
            Out.Add(OutputColumns(TOCLevel, Model3D))
            Out.Add(OutputFascia(TOCLevel, Model3D))
            Out.AddHdr(TOCLevel, "Wind on Roof", "Wind on Roof")
            Out.AddBlank()
        Else
            OutputColumns(TOCLevel, Model3D)
            OutputFascia(TOCLevel, Model3D)
        End If

        'Show Images only in graphic mode
        If AnalysisMethods.ShowGraphics Then
            ' The 90 degree header cites the along-ridge reference; other directions cite the
            ' current roof type's MWFRS reference.
            If Wind_Direction = "Wind Dir 90 Deg" Then
                Out.AddHdr(TOCLevel + 1, $"MWFRS {ASCE.Standard.WindLoadType} {Wind_Direction}",
                        $"{ASCE.Standard.WindLoadType} Pressures on Open Building {RoofType} Free Roof per {Ref.Ch27.Open.AlongRidge} - {Wind_Direction}:",
                        , , System.Windows.HorizontalAlignment.Left,
                        DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
            Else
                Out.AddHdr(TOCLevel + 1, $"MWFRS {ASCE.Standard.WindLoadType} {Wind_Direction}",
                        $"{ASCE.Standard.WindLoadType} Pressures on Open Building {RoofType} Free Roof per {RoofRef} - {Wind_Direction}:",
                        , , System.Windows.HorizontalAlignment.Left,
                        DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
            End If


            Out.AddBlank()
            Out.AddImage(GetImageName)
        End If

        Dim qh As Parameter = ASCE.Standard.Qh
        Out.Add(qh.Output())
        Out.AddBlank()
        Dim P_min As Double = ASCE.Standard.MinimumPressure()

        ' Along-ridge wind returns early: it skips Calc_Cn, this class's table and its roof panel
        ' elements, passes H, D, Theta and WindFlow to the along-ridge object, and appends the
        ' transverse frame output.
        If Wind_Direction = "Wind Dir 90 Deg" Then

            MWFRSOpenAlongRidge.UpdateProperties(H, D, Theta, WindFlow)
            Out.Add(MWFRSOpenAlongRidge.Generate_Output(Model3D))

            'Setup 3D Model if in shaded with edges mode
            Model3D.Setup_3DModel(TOCLevel + 2, Wind_Direction, Out, ASCE.Standard.MWFRSType)

            Out.Add(ASCE.Standard.CalcTransverseFrame(Wind_Direction))

            Return Out
        End If

        'Calculate the pressures
        Calc_Cn()

        Dim Pnw_A As Parameter = P(New Parameter(Cnw_A, Html.Subscript("C", "nw_a"), "Net Pressure Coefficent", Unit.WindPress.Psf_KPa))
        Dim Pnl_A As Parameter = P(New Parameter(Cnl_A, Html.Subscript("C", "nl_a"), "Net Pressure Coefficent", Unit.WindPress.Psf_KPa))
        Dim Pnw_B As Parameter = P(New Parameter(Cnw_B, Html.Subscript("C", "nw_b"), "Net Pressure Coefficent", Unit.WindPress.Psf_KPa))
        Dim Pnl_B As Parameter = P(New Parameter(Cnl_B, Html.Subscript("C", "nl_b"), "Net Pressure Coefficent", Unit.WindPress.Psf_KPa))

        ' Index 0 holds load case A and index 1 holds load case B in every list, so each table row
        ' pairs matching values; the Parameter pressures are stored as their numeric values.
        Dim LoadCaseNum As New List(Of Object) From {"Load Case A", "Load Case B"}
        Dim Cnw As New List(Of Double) From {Cnw_A, Cnw_B}
        Dim Cnl As New List(Of Double) From {Cnl_A, Cnl_B}
        Dim Pnw As New List(Of Double) From {Pnw_A, Pnw_B}
        Dim Pnl As New List(Of Double) From {Pnl_A, Pnl_B}

        'Generate Output
        With New Reports.Add.ClsTableData(Me, TOCLevel + 2, $"MWFRS {ASCE.Standard.WindLoadType} Pressures {Wind_Direction}",
                $"MWFRS {ASCE.Standard.WindLoadType} Pressures per {RoofRef} on {RoofType} Free Roof - {Wind_Direction}",
                Table_Title2:=ASCE.Standard.LoadFac_String)

            .Cols.AddCol("Load Case", , Unit.String, 2, 1, LoadCaseNum)
            .Cols.AddDouble("Cnw", , Unit.None.Places3, Cnw)
            .Cols.AddDouble("Cnl", , Unit.None.Places3, Cnl)
            .Cols.AddDouble("Pnw", , Unit.WindPress.Psf_KPa, Pnw)
            .Cols.AddDouble("Pnl", , Unit.WindPress.Psf_KPa, Pnl)

            .Notes.AddLine("Notes:")
            ' P is called with a zero coefficient only to get its formula text for the notes; the
            ' numeric result is not used.
            Dim Pnw0 As Parameter = P(New Parameter(0, Html.Subscript("C", "nw"), "", Unit.WindPress.Psf_KPa))
            Dim Pnl0 As Parameter = P(New Parameter(0, Html.Subscript("C", "nl"), "", Unit.WindPress.Psf_KPa))
            .Notes.AddLine($"Pnw   = Pressure on windward portion of roof:  {Pnw0.Description}")
            .Notes.AddLine($"Pnl   = Pressure On Leeward portion Of roof:   {Pnl0.Description}")
            .Notes.AddLine(ASCE.Standard.LoadFac_String)
            .Notes.AddLine("• Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")

            Out.Add(.Output)

            ' The subclass picks which panels count as windward and leeward for the current
            ' direction.
            Dim PanelsWW As ClsPanel_Collection = GetPanelsWW()
            Dim PanelsLW As ClsPanel_Collection = GetPanelsLW()

            'Check orientation
            Panels.Check_Orientation()

            'Create elements, Add Elements and overwrite the Model3d.WindElems
            Dim WindElements As ClsWindElementCollection = New ClsWindElementCollection
            ' Each panel set receives both load case values, e.g. windward panels get Pnw_A and
            ' Pnw_B, together with the minimum pressure.
            PanelsWW.Create_Elements("Windward Roof", Pnw_A, Pnw_B, P_min, Wind_Direction, WindElements, False)
            PanelsLW.Create_Elements("Leeward Roof", Pnl_A, Pnl_B, P_min, Wind_Direction, WindElements, False)
            Model3D.WindElems.Add(WindElements)

            'Setup 3D Model if in shaded with edges mode
            Model3D.Setup_3DModel(TOCLevel + 2, Wind_Direction, Out, ASCE.Standard.MWFRSType)
        End With

        Return Out
    End Function

    ''' <summary>
    ''' Sets only the angle, flow and direction, runs Calc_Cn and returns the four coefficients by
    ''' name; the changed fields stay set on the instance afterwards.
    ''' </summary>
    Public Function UnitTest_Calc_Cn(ByVal _Theta As Double, _WindFlow As String, ByVal _Wind_Direction As String) As ZalsaDex.Entries

        Theta = _Theta
        WindFlow = _WindFlow
        Wind_Direction = _Wind_Direction
        Calc_Cn()

        Dim E As New ZalsaDex.Entries
        With E
            .Add("Cnl_A", Cnl_A)
            .Add("Cnw_A", Cnw_A)
            .Add("Cnl_B", Cnl_B)
            .Add("Cnw_B", Cnw_B)
        End With

        Return E

    End Function

#End Region

#Region " Columns "

    ''' <summary>
    ''' Computes the column force for each column from its top elevation, shows a table with a final
    ''' sum row, and adds a uniform pressure element for each column to the model.
    ''' </summary>
    Protected Function OutputColumns(ByVal TOCLevel As Integer, ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        Dim Out As New ClsOutput_Collection
        ' With no columns this returns an empty collection and adds no model elements.
        If HasItems(OpenRoof.Columns) = False Then Return Out

        'Define Column Parameters
        Dim X_Col As New Parameter(Html.Subscript("X", "c"), "X Coordinate for center of Column")
        Dim Y_Col As New Parameter(Html.Subscript("Y", "c"), "Y Coordinate for center of Column")
        Dim h As New Parameter(Html.Subscript("h", "c"), "Height of Column")
        Dim W As Units.Length = OpenRoof.ColumnWidth
        Dim AR_Param As Parameter = New Parameter($"{h}/{W}", $"Aspect Ratio: {h}/{W}")
        Dim Qz As Parameter = ASCE.Standard.Qz(True, h)
        'Calculate Shape Factor
        Dim ParamName As New Parameter($"{W}•{Qz}", $"Parameter for Shape Factor: {W}•{Html.Superscript($"{Qz}", "0.5")}")
        Dim ShapeName As New Units.String(Me, "Shape", "Shape of Column", , NameOf(OutputColumns)) With {.Value = OpenRoof.ColumnShape}

        ' The Cf and Fw built before the loop only set up labels and descriptions; the loop
        ' recomputes Cf for each column from its own height.
        Dim TestChimney As New ClsChimney(h.Value, 0, W.Feet, OpenRoof.ColumnShape)
        Dim Cf As New Parameter(TestChimney.Cf, Html.Subscript("C", "f"), $"Shape Factor of Column {Ref.Ch29.Chimney.Ref}", Unit.None.Places3)

        'Area of the Column
        Dim Ac As New Parameter(W * h, Html.Subscript("A", "c"), $"Wind Area of a Column: {h}•{W}", Unit.Area.Ft_m_2place)

        ' Fw is replaced in every pass of the loop, so the table header and the notes use the Fw
        ' parameter from the last column.
        Dim Fw As Parameter = ASCE.Standard.ForceOther(h + RefElevs.Base_Dist, Cf.Value, Ac, True,
                                                       Html.Subscript("F", "c"), Cf.Parameter, Ac.Parameter, Nothing)
        Fw.Description = "Force on Column: " & Fw.Description

        Out.AddHdr(0, "Wind Load on Columns", "Wind Loads on Columns (All Wind Directions)", "No shielding of columns is considered")
        Out.AddBlank()
        Out.Add(OpenRoof.ColumnWidth)
        Out.Add(ShapeName)
        Out.Add(Qz)
        Out.AddBlank()


        'Fill in the column collection
        Dim X As New List(Of Object)
        Dim Y As New List(Of Object)
        Dim Ht As New List(Of Object)
        Dim AR As New List(Of Object)
        Dim CfList As New List(Of Object)
        Dim AcList As New List(Of Object)
        Dim FwList As New List(Of Object)

        ' Example: top elevation 12 and width 1 ft give an aspect ratio of 12 and an area of 12
        ' ft²; a force of 300 lb then gives Max_Pn = 300 / 12 = 25 psf.
        For Each Col As ClsOpenRoofColumn In OpenRoof.Columns

            X.Add(Col.BasePoint.X)
            Y.Add(Col.BasePoint.Y)
            h.Value = Col.Column(0).ElevTop
            Ht.Add(h.Value)
            'Aspect Ratio
            AR_Param.Value = h.Value / W.Value
            AR.Add(AR_Param.Value)
            Cf.Value = (New ClsChimney(h.Value, 0, W.Feet, OpenRoof.ColumnShape)).Cf
            CfList.Add(Cf.Value)
            'Area of the Column
            Ac.Value = h.Value * W.Feet
            AcList.Add(Ac.Value)

            ' The height passed for the pressure lookup is the column top plus RefElevs.Base_Dist,
            ' while the area uses the column height alone.
            Fw = ASCE.Standard.ForceOther(h.Value + RefElevs.Base_Dist, Cf.Value, Ac.Value, False,
                                             Html.Subscript("F", "c"), Cf.Parameter, Ac.Parameter, Nothing)
            Fw.Description = "Force on Column: " & Fw.Description
            FwList.Add(Fw.Value)

            'Calculate Max Wind Pressure
            Dim Max_Pn As Double = Fw.Value / (h.Value * OpenRoof.ColumnWidth.Feet)

            'Create elements, Add Elements and overwrite the Model3d.WindElems
            Dim WindElems As ClsWindElementCollection = New ClsWindElementCollection
            Col.Column.PanelsMWFRS(Wind_Direction, Col.BasePoint).Create_Elements("Windward Column", Max_Pn, Max_Pn, ASCE.Standard.MinimumPressure(), Wind_Direction, WindElems, False)
            Model3D.WindElems.Add(WindElems)

        Next

        'Add Sum Row
        X.Add("")
        Y.Add("")
        Ht.Add("")
        AR.Add("")
        CfList.Add("")
        AcList.Add(ToListOfDouble(AcList).Sum())
        FwList.Add(ToListOfDouble(FwList).Sum())

        With New Reports.Add.ClsTableData(Me, TOCLevel, "", Nothing, "", True, False, True)
            .Cols.AddCol(X_Col.Parameter, , Unit.Length.Ft_m_3places, 2, 1, X)
            .Cols.AddCol(Y_Col.Parameter, , Unit.Length.Ft_m_3places, 2, 1, Y)
            .Cols.AddCol(h.Parameter, , Unit.Length.Ft_m_3places, 2, 1, Ht)
            .Cols.AddCol(AR_Param.Parameter, , Unit.None.Places3, 2, 1, AR)
            .Cols.AddCol(Cf.Parameter, , Unit.None.Places3, 2, 1, CfList)
            .Cols.AddCol(Ac.Parameter, , Unit.Area.Ft_m_2place, 2, 1, AcList)
            .Cols.AddCol(Fw.Parameter, , Unit.Force.Lb_N, 2, 1, FwList)

            .Notes.Add2Col(X_Col, Y_Col, h, AR_Param, Cf, Ac, Fw)
            Out.Add(.Output)
        End With

        Return Out

    End Function

#End Region

#Region " Fascia "

    Protected Function OutputFascia(ByVal TOCLevel As Integer, ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        ' Without fascia this returns empty output and adds no elements.
        If Not OpenRoof.IsFascia Then Return New ClsOutput_Collection

        Dim Qz As Parameter = ASCE.Standard.Qz(True, OpenRoof.Ht)
        ' Wraps the Qz value as a psf wind pressure, which the parapet pressure routine takes as
        ' input.
        Dim qz_psf As New Units.WindPress(Me, Qz.Parameter, Qz.Description, , , NameOf(OutputFascia)) With {.SetDefaultValue = Units.WindPress.From.Psf(Qz.Value)}

        'Calc Pressures for Parapets and for Rake
        Dim Pfascia_W As Units.WindPress = ASCE.Standard.PressParapetMWFRS(qz_psf, False, Html.Subscript("P", "fw"))
        Dim Pfascia_L As Units.WindPress = ASCE.Standard.PressParapetMWFRS(qz_psf, True, Html.Subscript("P", "fl"))

        'Create elements, Add Elements and overwrite the Model3d.WindElems
        Dim WindElems As ClsWindElementCollection = New ClsWindElementCollection
        Dim PanelsW As ClsPanel_Collection = GetPanelsFasciaWW()
        Dim PanelsL As ClsPanel_Collection = GetPanelsFasciaLW()
        Dim P_min As Double = ASCE.Standard.MinimumPressure()
        ' Fascia pressures do not depend on load case, so the same value is passed for both A and
        ' B.
        PanelsW.Create_Elements("Windward Fascia", Pfascia_W, Pfascia_W, P_min, Wind_Direction, WindElems, False)
        PanelsL.Create_Elements("Leeward Fascia", Pfascia_L, Pfascia_L, P_min, Wind_Direction, WindElems, False)
        Model3D.WindElems.Add(WindElems)

        Dim Out As New ClsOutput_Collection
        Dim Str As String = "Wind Loads on Fascia"
        Out.AddHdr(TOCLevel, Str, $"{Str} (All Wind Directions)")
        Out.AddBlank()
        Out.Add({Qz, Pfascia_W, Blank(), Pfascia_L, Blank()})
        Return Out.With

    End Function

    ''' <summary>
    ''' Windward fascia faces the incoming wind: -Y at 0 degrees, -X at 90 degrees, and +Y for any
    ''' other direction string.
    ''' </summary>
    Protected Overridable Function GetPanelsFasciaWW() As ClsPanel_Collection

        'Set Dim
        Dim Panels_Fascia_W As ClsPanel_Collection

        'Define variables for each wind direction based on windward and leeward
        Select Case Wind_Direction
            Case "Wind Dir 0 Deg"
                Panels_Fascia_W = Panels.Find_Panels("Fascia_-Y")
            Case "Wind Dir 90 Deg"
                Panels_Fascia_W = Panels.Find_Panels("Fascia_-X")
            Case Else
                Panels_Fascia_W = Panels.Find_Panels("Fascia_+Y")
        End Select

        Return Panels_Fascia_W
    End Function

    ''' <summary>
    ''' Leeward fascia is the opposite face of the one GetPanelsFasciaWW picks: +Y at 0 degrees, +X
    ''' at 90 degrees, and -Y otherwise.
    ''' </summary>
    Protected Overridable Function GetPanelsFasciaLW() As ClsPanel_Collection

        'Set Dim
        Dim Panels_Fascia_L As ClsPanel_Collection

        'Define variables for each wind direction based on windward and leeward
        Select Case Wind_Direction
            Case "Wind Dir 0 Deg"
                Panels_Fascia_L = Panels.Find_Panels("Fascia_+Y")
            Case "Wind Dir 90 Deg"
                Panels_Fascia_L = Panels.Find_Panels("Fascia_+X")
            Case Else
                Panels_Fascia_L = Panels.Find_Panels("Fascia_-Y")
        End Select

        Return Panels_Fascia_L
    End Function


#End Region

End Class
