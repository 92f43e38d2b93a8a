' Declares a named-item contract and the wind-standard contract. IWindStandard gathers the inputs
' and results of a wind-load standard: speed, heights, exposure and risk data, exposure constants,
' and velocity pressures with their K factors. It also covers G and GCpi values, load factors,
' input echoes and minimum pressures. It gives forces for other structures, rooftop equipment and
' solar panels, along with tornado variants. It also holds the structures, buildings, CC analysis
' and settings, MWFRS case collections and the 3D model, so the rest of the analysis is reachable
' from one instance.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports devDept.Geometry
Imports System.Collections.Generic

''' <summary>
''' Only requires a settable Name.
''' </summary>
Public Interface IValretroCollectionItem
    Property Name As String
End Interface

Public Interface IWindStandard
    Inherits IGridImageSelectionItem

    Property V As Double
    ''' <summary>
    ''' Output is Optional ByRef, so when a variable is passed the implementation may replace it;
    ''' when omitted it defaults to Nothing.
    ''' </summary>
    Function Ht(Optional ByRef Output As ClsOutput_Collection = Nothing) As Double
    Function H() As Parameter
    Function HtAboveGrade() As Length
    Sub FileIO(prefix As String)
    Property MWFRSType As String
    Property MWFRSBasis As MWFRSBases
    Property MethodsMWFRS As ClsMethodCollection
    Property SimpleDiaphragm As Boolean
    Function Show_Torsional_Cases() As Boolean
    Function Generate_Output() As ClsOutput_Collection
    ''' <summary>
    ''' HtOverride defaults to 0 when omitted.
    ''' </summary>
    Function Calc_a(Optional HtOverride As Double = 0) As Entries
    Function MinimumPressure(Optional IsRoof As Boolean = False) As Double
    Function Calc_Const() As Parameter
    Function Calc_I(Optional Output As ClsOutput_Collection = Nothing) As Double
    Function TopographicCalculations() As ClsOutput_Collection
    Property Category As String
    Property Categories As RiskTypes
    Property Exposure As String
    Property Exposures As ExposureTypes
    Property AllBuildingTypes As IEnumerable(Of String)
    Function Alpha() As Parameter
    Function Zg() As Parameter
    Function Atri() As Parameter
    Function Btri() As Parameter
    Function Amean() As Parameter
    Function Bmean() As Parameter
    Function C() As Parameter
    Function Zmin() As Parameter
    Function Eps() As Parameter
    Function L() As Parameter
    Function ExposureConstantOutput() As ClsOutput_Collection
    Property CodeNameDigits As String
    Property ASCE7StateDescription As String
    Property CodeNameShort As String
    Property CodeNameLong As String
    Property CodeDesc As String
    ''' <summary>
    ''' IsCC defaults to True here and in KdT, unlike most flags in this interface, which default to
    ''' False; InputEchoCh26, for one, defaults IsCC to False.
    ''' </summary>
    Function Kd(Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter
    Function Ke() As Parameter
    ''' <summary>
    ''' Qh and Qh1 share the same optional IsCh28 flag, which defaults to False, and both return a
    ''' Parameter.
    ''' </summary>
    Function Qh(Optional IsCh28 As Boolean = False) As Parameter
    Function Qh1(Optional IsCh28 As Boolean = False) As Parameter
    Function Qz(Optional useQh As Boolean = False, Optional elev As Double = 0, Optional specialExposureBCriteria As Boolean = False, Optional qzvar As String = "") As Parameter
    ''' <summary>
    ''' Unlike Qz, useQh, elev and specialExposureBCriteria are required here, and the result is a
    ''' bare WindPress rather than a Parameter.
    ''' </summary>
    Function Qz1(useQh As Boolean, elev As Double, specialExposureBCriteria As Boolean, Optional qzvar As String = "") As WindPress
    Function Qp(IsCh28 As Boolean) As Parameter
    Function Qi_neg() As Parameter
    Function Qi_pos() As Parameter
    ''' <summary>
    ''' Because this is the Default property, it can be read by indexing the instance itself:
    ''' std(True, False) reads the same as std.qi(True, False).
    ''' </summary>
    Default ReadOnly Property qi(IsWindwardWall As Boolean, UseNegativeGCpi As Boolean) As WindPress
    Function G(Optional Wind_Direction As String = "", Optional TOClevel As Integer = 1) As Parameter
    Function Q(B As Parameter) As Parameter
    ''' <summary>
    ''' RemoveSignPrefix defaults to False in both GCpi and GCpit.
    ''' </summary>
    Function GCpi(UseNegative As Boolean, Optional RemoveSignPrefix As Boolean = False) As Parameter
    Function GCpit(UseNegative As Boolean, Optional RemoveSignPrefix As Boolean = False) As Parameter
    Function LF_Output() As ClsOutput_Collection
    Function LF() As Double
    Function LoadFac_String() As String
    Function LFNote() As Parameter
    ''' <summary>
    ''' ParameterCol is Optional ByRef, so the implementation may replace a passed Entries variable.
    ''' </summary>
    Function InputEchoCh26(IsCh28 As Boolean,
                           Optional Z_elev As Double = 0,
                           Optional OverrideRefKzTable As String = "",
                           Optional IncludeCheckOut As Boolean = False,
                           Optional IsCC As Boolean = False,
                           Optional IsParapet As Boolean = False,
                           Optional ByRef ParameterCol As Entries = Nothing) As ClsOutput_Collection
    ''' <summary>
    ''' useKh and specialExposureBCriteria default to False. Z_AboveBldgBottom defaults to 0.
    ''' </summary>
    Function Kz(Optional useKh As Boolean = False, Optional specialExposureBCriteria As Boolean = False, Optional Z_AboveBldgBottom As Double = 0, Optional RefKzTable As String = "") As Parameter
    ''' <summary>
    ''' Takes the structure elevation directly, unlike Kz, which takes its options as optional
    ''' flags.
    ''' </summary>
    Function Kzt(z_struc As Double) As Parameter
    Function U() As Double
    Function K1Value() As Double
    Function Gama() As Double
    Function K1() As Double
    Function K2() As Double
    Function K3(z As Double) As Double
    Property CheckOut As ClsCheckOutput_Collection
    Function CalcTransverseFrame(Wind_Direction As String) As ClsOutput_Collection
    Function MinimumPressCC() As Parameter
    Function MinimumPressMWFRS(IsRoof As Boolean) As Parameter
    Function PressureSignConvention() As IEnumerable(Of Parameter)
    Function PressParapetMWFRS(qp As WindPress, IsLeeward As Boolean, Optional PpParameter As String = Nothing) As WindPress
    Property Model3D As ClsModel3D
    Sub RoofHGreaterThan60(Output As ClsOutput_Collection)
    Sub FvOutput(Output As ClsOutput_Collection, Fv As Double)
    ''' <summary>
    ''' Wind_Direction is typed Object here, unlike the String direction parameters elsewhere in
    ''' this interface.
    ''' </summary>
    Sub FvCheckOut(Wind_Direction As Object, GCr_v As Double, Fv As Double)
    Property MWFRSCh27Pt1Col() As IMWFRSCh27Pt1Col
    Property MWFRSCh28Pt1 As ClsMWFRSCh28Pt1
    Property MWFRSCh28Pt2 As ClsMWFRSCh28Pt2
    ''' <summary>
    ''' OverrideGCpi is typed Object while OverrideG is a Parameter; none of the five parameters is
    ''' optional.
    ''' </summary>
    Function Proof(PStr As String, Cp As Parameter, NegativeGCPi As Boolean, OverrideGCpi As Object, OverrideG As Parameter) As Parameter
    Property Structures As StructureList
    ''' <summary>
    ''' The brackets are required because Structure is a Visual Basic keyword.
    ''' </summary>
    ReadOnly Property [Structure] As IStructure
    Property Building As ClsBuilding
    ReadOnly Property ActiveBuilding As ClsBuilding
    Property CCAnalysis As ICCAnalysis
    Property CCSettings As ClsCCSettings
    ''' <summary>
    ''' Fstr defaults to F and IsSolidSign to False; the other label strings and ColumnQty default
    ''' to Nothing.
    ''' </summary>
    Function ForceOther(Elev As Double, Cf As Double, Af As Double, Optional IsSolidSign As Boolean = False,
                        Optional Fstr As String = "F",
                        Optional Cfstr As String = Nothing,
                        Optional Afstr As String = Nothing,
                        Optional ColumnQty As Parameter = Nothing) As Parameter
    Function ForceRoofTopEquip(GCr As Double, A As Double, IsUplift As Boolean,
                               Optional Fstr As String = Nothing,
                               Optional GCrstr As String = Nothing,
                               Optional Afstr As String = Nothing) As Parameter
    ''' <summary>
    ''' Ge and Ga default to 0, and the four label strings default to Nothing.
    ''' </summary>
    Function PressSolar(UsePosqh As Boolean, GC As Double, IsSlope0to7 As Boolean,
                        Optional Ge As Double = 0,
                        Optional Ga As Double = 0,
                        Optional Pstr As String = Nothing,
                        Optional GCstr As String = Nothing,
                        Optional Gestr As String = Nothing,
                        Optional Gastr As String = Nothing) As Parameter
    Property VT As Double
    Function Kztor(Useh As Boolean, Optional Zoverride As Double = 0) As Parameter
    Function KvT(IsRoof As Boolean, IsUplift As Boolean, IsCC As Boolean, Optional Zone As String = "", Optional IncludeUpDownDesignation As Boolean = False) As Parameter
    ''' <summary>
    ''' Takes a Kd value as OriginalKd, with the same IsCC and Zone defaults as Kd.
    ''' </summary>
    Function KdT(OriginalKd As Double, Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter
    Function QzT(useQhT As Boolean, elev As Double, Optional qzvar As String = "") As Parameter
    ''' <summary>
    ''' A function with an optional output target, separate from the settable UseTornadoLoads flag.
    ''' </summary>
    Function AreTornadoLoadsRequired(Optional Output As ClsOutput_Collection = Nothing) As Boolean
    Property UseTornadoLoads As Boolean
    Function WindLoadType() As String
    Function Tornado() As String
    Function UseSpecialExposureBCriteria() As Boolean
End Interface
