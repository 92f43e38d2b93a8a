' Sets up the wind-load standard object for this code edition, largely by reusing parts of a
' ClsASCE7_16 instance: its MWFRS method list and its Ch 28 Pt 1 table. Structure output is sent
' through the same delegate pair as the other editions, and the defaults set here (V = 150,
' Ch29UseKH on) feed the overridden calculations. Qz combines the exposure, topographic and
' directionality factors, V squared and the load factor into a velocity pressure with a printable
' description. The other overrides write the height warning and the rooftop uplift output, or
' supply fixed values.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex


''' ----------------------------------------------------------------------------
''' <summary>
''' Class holding methods from ASCE 7 for Main Wind Force Resisting Systems
''' for ASCE 7-10.
''' </summary>
'''---------------------------------------------------------------------
<Serializable>
Public Class ClsASCE7_10 : Inherits ASCE7StandardsBase
    ''' <summary>
    ''' Initializes a new instance of the <see cref="ClsASCE7_10"/> class.
    ''' </summary>
    Public Sub New()
        CodeNameDigits = "10"
        CodeNameShort = "ASCE 7-10"
        CodeNameLong = "ASCE 7-10"
        CodeDesc = "Minimum Design Loads for Buildings and Other Structures published in 2010"
        TTip = ValretroFunctions.MultiLine({"The ASCE 7 'Minimum Design Loads for Buildings and Other Structures' published in 2010."})
        GridSelectItem = New GridSelectImageSettings() With {.Text = CodeNameShort, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Standards/ASCE710.png"}

        ' "Building" gets its own output routine; every other structure type falls back to the Ch
        ' 29 default.
        Structures = New ClsStructureTypesA710 With {.GenerateLoadOutputDefault = New StructureList.GenerateLoadOutputFunction(AddressOf Generate_Output_MWFRS_Ch29)}
        Structures.GenerateLoadOutputList("Building") = New StructureList.GenerateLoadOutputFunction(AddressOf Generate_Output_Building)

#Region "Default Values"
        ' V = 150 is the value squared in Qz, so V² = 22500 before the other factors are applied.
        V = 150
        Exposure = "C"
        Category = "III"
        Ch29UseKH = True
        Ch29specialExposureBCriteria = False
#End Region

#Region "MWFRS"
        ' Only the MWFRS methods and the Ch 28 Pt 1 table are taken from this object; all other
        ' tables are built for this edition.
        Dim A710 = New ClsASCE7_16()

        'Methods
        MethodsMWFRS = A710.MethodsMWFRS
        ' The "Ch 27 Pt 1" key must exist in the borrowed method list, and the names used in
        ' MWFRSBasis must match its entries.
        MethodMWFRSDefault = MethodsMWFRS.Item("Ch 27 Pt 1")

        'Tables and Figures         
        MWFRSCh27Pt1Col = New ClsMWFRSCh27Pt1Col()
        MWFRSCh28Pt1 = A710.MWFRSCh28Pt1
        ' The figure resource is paired with this numeric list, which is shorter than the earlier
        ' edition's.
        MWFRSCh28Pt2 = New ClsMWFRSCh28Pt2(My.Resources.A710_Fig28_6_11, New Double() {110, 115, 120, 130, 140, 150, 160, 180, 200}.ToList)
        MWFRSSolidSign = New A710_MWFRS_SolidSign()
        CCAnalysis = New ClsA710_CC_Anal()


#End Region

    End Sub
    ''' <summary>
    ''' Returns the velocity pressure as a Parameter whose description lists each factor, so reports
    ''' can show the full product.
    ''' </summary>
    Public Overrides Function Qz(Optional useQh As Boolean = False, Optional elev As Double = 0, Optional specialExposureBCriteria As Boolean = False, Optional qzvar As String = "") As Parameter
        ' The subscript becomes "h" when the mean roof height is requested or elev matches zero,
        ' and "z" otherwise.
        Dim hz = If(useQh Or elev.IsMatch(0, 0.01), "h", "z")
        Dim var = If(qzvar.IsBlank(), Html.Subscript("q", hz), qzvar)
        ' A zero or negative elevation falls back to the building height Ht(), so the default elev
        ' of 0 gives the roof-height pressure.
        Dim e = If(useQh OrElse elev <= 0, Ht(), elev) '[ft]
        Dim KzP = Kz(useQh, specialExposureBCriteria, e, "")
        Dim KztP = Kzt(e)
        ' Kz and Kzt are evaluated at the elevation chosen above, so they match the subscript used
        ' in the label.
        Dim q As Double = Calc_Const() * KzP * KztP * Kd(True, "") * V ^ 2 * LF()
        Dim desc As String = $"{PublicUnits.Unit.None.Places5.SendStrToForm(Calc_Const().Value, False, False)}•{KzP}•{KztP}•{Kd(True, "")}•V{Html.Superscript("2")}•LF{Ref.Ch26.Qz.Subscript}"
        Return New Parameter(q, var, desc, PublicUnits.Unit.WindPress.Psf_KPa)
    End Function
    Public Overrides Function CalcTransverseFrame(Wind_Direction As String) As ClsOutput_Collection
        Dim out As New ClsOutput_Collection
        Return out
    End Function
    Public Overrides Function Generate_Output_CC_Other() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection


        Return Output
    End Function
    Public Overrides Function Generate_Output_CC() As ClsOutput_Collection
        ' No tables are built when C&C output is set to "None", or when there are no active
        ' locations and no summary was requested; the caller then gets an empty collection.
        If MainMenuGlobal.ASCE.CCSettings.CCType = "None" OrElse Not (CC.CCLocations.ActiveLocations.HasItems Or MainMenuGlobal.ASCE.CCSettings.CCSummary) Then Return New ClsOutput_Collection

        Dim Output As ClsOutput_Collection = CCAnalysis.BuildTables
        Return Output

    End Function
    ''' <summary>
    ''' Writes a red, bold FAIL header and warning lines, telling the user the calculations still
    ''' run.
    ''' </summary>
    Public Overrides Sub RoofHGreaterThan60(Output As ClsOutput_Collection)
        Output.AddHdr(0, "ERROR h > 60 ft [18.3 m]", "ERROR h > 60 ft [18.3 m]", "", "FAIL", HorizontalAlignment.Left, Colors.Red, 12, General.HTMLFontStyle.Bold)
        Output.AddLine("The roof type equipment calculations are based upon ASCE 7, which is", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Output.AddLine("restricted to buildings with mean roof height < 60 ft [18.3 m].  Since this building has h", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Output.AddLine("which exceeds those limits, the criteria does not apply.  The calculations will still be", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Output.AddLine("performed, but the designer is advised to apply good Engineering Judgment.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Output.AddLine("ASCE 7 recommends following Section 29.5 when h > 60 ft [18.3 m].  To do this", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Output.AddLine("Change Other Structure type to either 'Chimney' or 'Tank' on the Main Menu.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
    End Sub
    Public Overrides Sub FvOutput(Output As ClsOutput_Collection, Fv As Double)
        ' The chapter 32 reference is used only when tornado loads are on; if ASCE is Nothing, the
        ' value falls back to False and the chapter 29 reference is used.
        Dim refEntry = If(If(MainMenuGlobal.ASCE?.Standard.UseTornadoLoads, False), Ref.Ch32.RoofTopEquip.LateralEqn, Ref.Ch29.RoofTopEquip.LateralEqn)
        Output.Add("Fv", $"Vertical Uplift Force:  qh * GCr_v * Ar {refEntry.Brackets}", Fv, "ENGLISH", PublicUnits.Unit.Force.Lb_N)

    End Sub
    Public Overrides Sub FvCheckOut(Wind_Direction As Object, GCr_v As Double, Fv As Double)
        ' Keys combine the wind direction with the quantity name, so each direction stores its own
        ' GCr_v and Fv.
        CheckOut.Add(Wind_Direction + "|GCr_v", GCr_v)
        CheckOut.Add(Wind_Direction + "|Fv", Fv)
    End Sub


    Protected Overrides Function Ke() As Parameter
        Return New Parameter(1, Html.Subscript("K", "e"), $"{Html.Subscript("K")} not used for this Standard, so take value of 1", PublicUnits.Unit.None.Places4)
    End Function

    ''' <summary>
    ''' Each MWFRSBases value maps to one chapter-part name, and unknown values fall back to "Ch 27
    ''' Pt 1" in both directions.
    ''' </summary>
    Public Overrides Property MWFRSBasis As MWFRSBases
        Get
            Select Case MWFRSType
                Case "Ch 27 Pt 1" : Return MWFRSBases.Directional
                Case "Ch 27 Pt 2" : Return MWFRSBases.DirectionalSimpleDiaphragm
                Case "Ch 28 Pt 1" : Return MWFRSBases.EnvelopeLowRise
                Case "Ch 28 Pt 2" : Return MWFRSBases.EnvelopeLowRiseSimpleDiaphragm
                Case "Other" : Return MWFRSBases.Other
                Case Else : Return MWFRSBases.Directional
            End Select
        End Get
        Set
            Select Case Value
                Case MWFRSBases.Directional : MWFRSType = "Ch 27 Pt 1"
                Case MWFRSBases.DirectionalSimpleDiaphragm : MWFRSType = "Ch 27 Pt 2"
                Case MWFRSBases.EnvelopeLowRise : MWFRSType = "Ch 28 Pt 1"
                Case MWFRSBases.EnvelopeLowRiseSimpleDiaphragm : MWFRSType = "Ch 28 Pt 2"
                Case MWFRSBases.Other : MWFRSType = "Other"
                Case Else : MWFRSType = "Ch 27 Pt 1"

            End Select
        End Set
    End Property


End Class
