''' <summary>
''' Runs vortex-shedding checks to ASME STS-1-2021 by reusing the STS16 analysis with new inputs and
''' an ASCE 7-16 wind source. The constructor sets the title and defaults, and binds V and Vr to the
''' ASCE 7-16 wind object. Analysis converts the selected wind code into that object, points Wind at
''' it, and then runs VortexAnalysis.
''' </summary>
<Serializable()> Public Class ClsVortex_STS21
    Inherits ClsVortex_STS16

    Sub New()
        Title = "Standard: ASME STS-1-2021"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "ASME STS-1-2021 'Steel Stack Design'", NameOf(TitleUI))
        TitleUI.Description = Title
        ' V is the ASCE 7-16 speed in mph times 22/15, which gives ft/s. For example, 115 mph
        ' gives about 168.7 ft/s. It falls back to 0 while Codes.Wind is Nothing.
        V = New Units.Velocity(Me, NameOf(V), "Design Wind Speed", Nothing, PublicConst.Sign.Signed, "V") With {.SetDefaultMPH_MeterPerSec = True, .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Codes.Wind IsNot Nothing, x.Codes.Wind_ASCE716.V * 22 / 15, 0)}
        ' Divides V in ft/s by the square root of 1.6, so 168.7 gives about 133.3 ft/s.
        Vr = New Units.Velocity(Me, Html.Subscript("V", "r"), $"Ref Velocity: {V}/{Extensions.SquareRoot("1.6")}", Nothing, PublicConst.Sign.Signed, "Vr") With {.BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind IsNot Nothing, x.V.fps / 1.2649110640673518, 0), .SetDefaultMPH_MeterPerSec = True}

        Arrangement = "Single"
        [Spacing] = 10

        Const_Dia.Value = False
        UseAvgPhi.Value = True
        Custom_S = 0.2

        Cycles_Override = 0.0

        NumOfModes_Vortex = 2

        Disable_Vortex.Value = False

        Code_Vortex = "Code_Vortex_STS21"

        Header = "Vortex STS"
        FileIOHeader = "STS21"

        CodeDesc = "ASME STS-1-2021"
    End Sub

    Function Clone() As ClsVortex_STS21

        Dim NewClone As ClsVortex_STS21 = New ClsVortex_STS21()

        With NewClone

            .Const_Dia.Value = Const_Dia.Value
            .UseAvgPhi.Value = UseAvgPhi.Value
            .Cycles_Override = Cycles_Override

            .FileIOHeader = FileIOHeader

            ' If a source member is Nothing, the null-conditional copy leaves that member of the
            ' clone as Nothing.
            .DynModeCol = DynModeCol?.Clone()

            .ElevationTop.Value = ElevationTop.Value
            .ElevationBottom.Value = ElevationBottom.Value

            .Wind = Wind?.Clone
            .StaticLoads = StaticLoads?.Clone
            .FatigueLoads = FatigueLoads?.Clone

            MyBase.CloneBase(NewClone)

        End With

        Return NewClone

    End Function

    Public Overrides Property Title As String
    Public Overrides Property TitleUI As UIEntry

    Public Overrides Function Analysis(_TOCLevel As Integer) As ClsOutput_Collection

        TOCLevel = _TOCLevel

        Dim Output As New ClsOutput_Collection()

        ' This is True for any selected wind code other than ASCE 7-16. It decides both whether
        ' the conversion runs and whether its output is appended.
        Dim AddedWindConversion As Boolean = Codes.Code_Wind <> "Code_Wind_ASCE716"

        'Convert Wind to ASCE 7-16
        If AddedWindConversion Then
            With Codes.Wind_ASCE716
                ' The object is reset to exposure C and category II. Its category is then taken
                ' from ASCE 7-05, 7-10 or 7-22 when one of those is selected, and stays II
                ' otherwise.
                .Exposure = "C"
                .Category = "II"
                .EnteredUltimateWindSpeed.Value = True

                If Codes.Code_Wind = "Code_Wind_ASCE705" Then Codes.Wind_ASCE716.Category = Codes.Wind_ASCE705.Category
                If Codes.Code_Wind = "Code_Wind_ASCE710" Then Codes.Wind_ASCE716.Category = Codes.Wind_ASCE710.Category
                If Codes.Code_Wind = "Code_Wind_ASCE722" Then Codes.Wind_ASCE716.Category = Codes.Wind_ASCE722.Category

                Dim V As Double = Codes.WindConversion().Vortex_Convert_Wind_Speed(Codes.WindConversion(), Codes.Wind_ASCE716.Basis, "ENGLISH", GlobalVars.UnitsGlobal, Output, 2, "Vortex Shedding Wind Conversion")
                .V = V
            End With

        End If

        ' Wind is set on every call, so VortexAnalysis reads ASCE 7-16 data whether or not a
        ' conversion ran.
        Wind = Codes.Wind_ASCE716

        Dim tOutput = VortexAnalysis()

        Output.Add(tOutput)

        If AddedWindConversion Then Output.Add(Codes.WindConversion.Output)

        Return Output

    End Function

    Public Overrides Property V As Units.Velocity
    Public Overrides Property Vr As Units.Velocity

    Protected Overrides ReadOnly Property Vzm As Parameter
        Get
            ' The first non-Nothing value is kept, so later reads do not go back to Codes.
            _Vzm = If(_Vzm, Codes.Wind_ASCE716.Vzm)
            Return _Vzm
        End Get
    End Property

    Protected Overrides ReadOnly Property Vzm_asd As Parameter
        Get
            ' Divides by the square root of 1.6, so 100 mph gives about 79.1 mph. The value is
            ' cached after its first read.
            _Vzm_asd = If(_Vzm_asd, New Parameter(Html.Subscript("V", "zm_asd"), $"Mean Hourly Wind Speed for Service Loads: {Vzm}/{Html.Superscript("1.6", "0.5")}", Vzm.Value / 1.2649110640673518, PublicUnits.Unit.Velocity.Mph_mPers, "ENGLISH"))

            Return _Vzm_asd
        End Get
    End Property

End Class
