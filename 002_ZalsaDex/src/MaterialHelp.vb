''' <summary>
''' Holds fixed, user-facing help text for the material input fields, plus one helper that joins a
''' field label, its help text and a suffix into a tooltip string. Each text is a read-only
''' auto-property set once by its initializer, so every caller reads the same string and none can
''' change it at run time. Nothing here computes material values; figures inside the text, such as
''' the 3.5 divisor for allowable stress, are description for the user only.
''' </summary>
Public Module MaterialHelp

    Public ReadOnly Property MaterialHelpMaterial As String = "Select the Material Specification from the dropdown list, which contains all materials in the software database.  If you need to add a material, then click the 'Material Database' button to add to the custom database.  The simpler approach is to cancel from the screen and then just manually enter the material properties."

    ''' <summary>
    ''' This text separates ambient temperature from installation temperature and points users to
    ''' the Settings screen for the latter, which drives the Hot minus Install expansion.
    ''' </summary>
    Public ReadOnly Property MaterialHelpTempCold As String = "Material has certain properties at ambient temperature, and then as the temperature increases those properties decrease.  The ambient temperature represents the temperature that would be expected in 'normal' ambient conditions.   This is not necessarily the same as the 'Installation Temperature' which is the temperature that the user specifies on the Settings screen when performing an analysis.  The installation temperature is the temperature that is used to calculate thermal expansion of the stack at the hot temperature (Hot - Install), which is very important for guy wire supported stacks."

    Public ReadOnly Property MaterialHelpTempHot As String = "Material loses strength as the material reaches higher temperatures, and this hot temperature is the maximum temperature expected in the material that will exist during the maximum lateral loading event.  Since wind controls most (but not all) stacks, then it would be the temperature that would be expected when the design wind were to occur.  Since this is not always clearly known, then a conservative approach is to calculate the maximum steel temperature that is expected in normal conditions and to use that temperature."

    Public ReadOnly Property MaterialHelpYieldStress As String = "The minimum yield stress of the material, which is usually taken from published data for the material spec; however if Material Test Reports are available, then the actual yield stress for the material could be used."

    Public ReadOnly Property MaterialHelpUltimateTensile As String = "The ultimate tensile stress of the material, which is usually taken from published data for the material spec; however if Material Test Reports are available, then the ultimate tensile stress for the material could be used."

    ''' <summary>
    ''' Per this text, allowable stress applies only when internal pressure is specified. For
    ''' example, an ultimate of 70 with no ASME value would give 70 / 3.5 = 20, a rule stated here
    ''' but not computed by this module.
    ''' </summary>
    Public ReadOnly Property MaterialHelpAllowableStress As String = "The allowable tensile stress of the material, which is usually taken from published data for the material spec; however if Material Test Reports are available, then the actual yield stress for the material could be used.  The allowable tensile stress is only used for cases where there is internal pressure specified on the stack.  The allowable pressure is taken from ASME Sec. II, which is the allowable stress used in pressure vessel design.  In instances where the material is not in ASME Sec II, then the allowable tensile is taken to be the Ultimate Tensile Stress divided by a safety factor of 3.5."

    Public ReadOnly Property MaterialHelpModOfE As String = "The modulus of elasticity of the material, which is usually taken from published data for the material spec; however if Material Test Reports (MTR) are available, then the actual modulus of elasticity for the material could be used (if it is provided on MTR)."

    Public ReadOnly Property MaterialHelpCoeffOfExp As String = "The coefficient of thermal expansion is an indication of the materials expansion that will occur when exposed to temperatures, and it increases as the temperature increases.  This is usually looked up based upon available material data for the material.  This parameter plays a significant role in the design of a guy wire supported stack."

    Public ReadOnly Property MaterialHelpDensity As String = "The density of the material which is used to calculate the weight of the material."

    ''' <summary>
    ''' The override text recommends starting from a similar database material before editing the
    ''' values.
    ''' </summary>
    Public ReadOnly Property MaterialHelpOverride As String = "Check box to override material properties looked up in the database, and specify properties manually.  This is used when the material is not in the database and the user needs to manually specify the material.  Recommend finding a similar material in database, and then check the box and modify the values as desired."

    ''' <summary>
    ''' No return type is declared, so the result is typed Object and holds Description, ". ",
    ''' ToolTip, a space and Suffix. For example, ("Density", "Used for weight.", "[lb]") gives
    ''' "Density. Used for weight. [lb]"; an empty Suffix leaves a trailing space.
    ''' </summary>
    Public Function MaterialTooltip(Description As String, ToolTip As String, Suffix As String)
        Return $"{Description}. {ToolTip} {Suffix}"
    End Function

End Module
