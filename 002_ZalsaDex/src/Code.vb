' Holds code identifiers grouped by check type: Fatigue, Seismic, Std, Stress, Vortex and Wind.
' Every group except Stress builds its values as "Code_" plus the group name plus a suffix.
' Because of this, a standard that appears in several groups, such as EURO, has a different string
' in each group. Stress values carry no prefix. Each group pairs its standards with a choice for
' no code.
Partial Module PublicConst
    Structure Code
        ''' <summary>
        ''' Seven fatigue choices, including NONE. EURO's stored text uses the mixed-case suffix
        ''' "Euro", not the upper case of its name.
        ''' </summary>
        Structure Fatigue
            Public Const AISC9th As String = "Code_Fatigue_AISC9th"
            Public Const AISC36010 As String = "Code_Fatigue_AISC36010"
            Public Const CICIND99 As String = "Code_Fatigue_CICIND99"
            Public Const CICIND10 As String = "Code_Fatigue_CICIND10"
            Public Const DIN4133 As String = "Code_Fatigue_DIN4133"
            Public Const EURO As String = "Code_Fatigue_Euro"
            Public Const NONE As String = "Code_Fatigue_None"
        End Structure

        ''' <summary>
        ''' Seismic choices from several national and building standards, plus MANUAL, RESPONSE and
        ''' NONE, each written as "Code_Seismic_" plus a suffix.
        ''' </summary>
        Structure Seismic
            Public Const INDIAN As String = "Code_Seismic_Indian"
            ''' <summary>
            ''' The text ends "Indian2015", a four-digit year, while the member name uses 15.
            ''' </summary>
            Public Const INDIAN15 As String = "Code_Seismic_Indian2015"
            Public Const UBC As String = "Code_Seismic_UBC"
            Public Const MANUAL As String = "Code_Seismic_Manual"
            Public Const IBC12 As String = "Code_Seismic_IBC12"
            Public Const IBC15 As String = "Code_Seismic_IBC15"
            Public Const IBC21 As String = "Code_Seismic_IBC21"
            Public Const IBC24 As String = "Code_Seismic_IBC24"
            Public Const RESPONSE As String = "Code_Seismic_Response" 'Not used for automated Code
            Public Const NBCC10 As String = "Code_Seismic_NBCC10"
            Public Const NBCC15 As String = "Code_Seismic_NBCC15"
            Public Const NBCC20 As String = "Code_Seismic_NBCC20"
            Public Const EURO As String = "Code_Seismic_Euro"
            Public Const CFE2008 As String = "Code_Seismic_CFE2008"

            Public Const NONE As String = "Code_Seismic_None"
        End Structure

        ''' <summary>
        ''' Choices for the overall standard, ending with CUSTOM. EURO is stored as
        ''' "Code_Std_EuroCode", which is longer than its name.
        ''' </summary>
        Structure Std
            Public Const STS16 As String = "Code_Std_STS16"
            Public Const STS21 As String = "Code_Std_STS21"
            Public Const CICIND10 As String = "Code_Std_CICIND10"
            Public Const CICIND99 As String = "Code_Std_CICIND99"

            Public Const INDIAN As String = "Code_Std_Indian"
            Public Const BSCP3 As String = "Code_Std_BSCP3"
            Public Const BS6399 As String = "Code_Std_BS6399"

            Public Const NBCC10 As String = "Code_Std_NBCC10"
            Public Const NBCC15 As String = "Code_Std_NBCC15"
            Public Const NBCC20 As String = "Code_Std_NBCC20"

            Public Const EURO As String = "Code_Std_EuroCode"
            Public Const ISO13705 As String = "Code_Std_ISO13705"
            Public Const CFE2008 As String = "Code_Std_CFE2008"
            Public Const BRAZILIAN As String = "Code_Std_Brazilian"
            Public Const CUSTOM As String = "Code_Std_Custom"

        End Structure

        ''' <summary>
        ''' Unlike the other groups, each Stress value has no prefix and equals its member name; for
        ''' example, EURO is just "EURO".
        ''' </summary>
        Structure Stress
            Public Const AISC36016 As String = "AISC36016"
            Public Const ISO13705 As String = "ISO13705"
            Public Const STS16 As String = "STS16"
            Public Const STS21 As String = "STS21"
            Public Const BS4076 As String = "BS4076"
            Public Const CICIND99 As String = "CICIND99"
            Public Const EURO As String = "EURO"
            Public Const CICIND10 As String = "CICIND10"
            Public Const INDIAN As String = "INDIAN"

            Public Const NBCC10 As String = "NBCC10"
            Public Const NBCC15 As String = "NBCC15"
            Public Const NBCC20 As String = "NBCC20"
        End Structure

        ''' <summary>
        ''' Holds both DISABLE and NONE as two distinct strings.
        ''' </summary>
        Structure Vortex
            Public Const ISO13705 As String = "Code_Vortex_ISO13705"
            Public Const STS16 As String = "Code_Vortex_STS16"
            Public Const STS21 As String = "Code_Vortex_STS21"
            Public Const BS4076 As String = "Code_Vortex_BS4076"
            Public Const CICIND10 As String = "Code_Vortex_CICIND10"
            Public Const CICIND99 As String = "Code_Vortex_CICIND99"
            Public Const DISABLE As String = "Code_Vortex_Disable"
            Public Const EURO As String = "Code_Vortex_Euro"
            Public Const INDIAN As String = "Code_Vortex_Indian"
            Public Const NBCC10 As String = "Code_Vortex_NBCC10"
            Public Const NBCC15 As String = "Code_Vortex_NBCC15"
            Public Const CFE2008 As String = "Code_Vortex_CFE2008"
            Public Const NONE As String = "Code_Vortex_None"
        End Structure

        ''' <summary>
        ''' The ASCE entries differ only in their two-digit suffix. MANUAL and NONE sit alongside
        ''' the standards.
        ''' </summary>
        Structure Wind
            Public Const ASCE705 As String = "Code_Wind_ASCE705"
            Public Const ASCE710 As String = "Code_Wind_ASCE710"
            Public Const ASCE716 As String = "Code_Wind_ASCE716"
            Public Const ASCE722 As String = "Code_Wind_ASCE722"
            Public Const BS6399 As String = "Code_Wind_BS6399"
            Public Const BSCP3 As String = "Code_Wind_BSCP3"
            Public Const CICIND99 As String = "Code_Wind_CICIND99"
            Public Const CICIND10 As String = "Code_Wind_CICIND10"
            ''' <summary>
            ''' The text here is upper-case "EURO", while the Fatigue and Vortex groups use "Euro".
            ''' </summary>
            Public Const EURO As String = "Code_Wind_EURO"
            Public Const INDIAN As String = "Code_Wind_Indian"
            Public Const INDIAN16 As String = "Code_Wind_Indian16"
            Public Const NBCC10 As String = "Code_Wind_NBCC10"
            Public Const NBCC15 As String = "Code_Wind_NBCC15"
            Public Const NBCC20 As String = "Code_Wind_NBCC20"
            Public Const UBC97 As String = "Code_Wind_UBC97"
            Public Const MANUAL As String = "Code_Wind_Manual"
            Public Const NBR6123 As String = "Code_Wind_NBR6123"


            Public Const CFE2008 As String = "Code_Wind_CFE2008"

            Public Const NONE As String = "Code_Wind_None"

        End Structure
    End Structure

End Module
