Option Explicit On
Option Strict On
Imports ZalsaDex

''' <summary>
''' Arched Roofs
''' </summary>
<Serializable> Public Class A716_CC_Arched
    Inherits A722_CC_Fig30_3_8

    ''' <summary>
    ''' Arched Roofs
    ''' </summary>
    Public Sub New()
        'Built off A722 figures since they're the same. 
        'Change overall reference then just call covered zones from 2 figures using new create function
        Reference = $"{Ref.Fig}27.3-3"
    End Sub
End Class

''' <summary>
''' Closed Arched w/theta ≤ 7°
''' </summary>
<Serializable> Public Class A716_CC_Arched_LessThan7Deg
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Closed Arched w/theta ≤ 7°
    ''' </summary>
    Public Sub New()

        ' This runs after the base constructors, so this value replaces the Reference they set.
        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A722_Fig30_3_8_LessThan7Deg"
        ' Slope bounds 0 and 7 pair with Fig. 30.3-2A. The classes below chain 7–20, 20–27, 27–45
        ' and 45–90, each lower bound equal to the previous upper bound, matching the summaries' <
        ' and ≤.
        ArchModifications(New A716_CC_Fig30_3_2a, 0, 7, {"2", "3"}, {""}, {"1", "1'"})

    End Sub
End Class

''' <summary>
''' Open Arched w/theta ≤ 7°
''' </summary>
<Serializable> Public Class A716_CC_Arched_LessThan7Deg_OH
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Open Arched w/theta ≤ 7°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A722_Fig30_3_8_LessThan7Deg"
        ' The open variant passes both _OH and _OHS copies of each closed zone name, in the same
        ' groups as the closed class; keep the two in step when zones change.
        ArchModifications(New A716_CC_Fig30_3_2a_OH, 0, 7, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})

    End Sub
End Class

''' <summary>
''' Closed Arched w/7° &lt; θ ≤ 20°
''' </summary>
<Serializable> Public Class A716_CC_Arched_7to20Deg
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Closed Arched w/7° &lt; θ ≤ 20°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ' The 7to45Deg image is reused for every range from 7° to 90°.
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ' The sloped ranges use the split zones 2e, 2n, 3e and 3r in place of the 2 and 3 used at
        ' 7° and below.
        ArchModifications(New A716_CC_Fig30_3_2b, 7, 20, {"2e", "2n", "3e", "3r"}, {""}, {"1", "1'"})

    End Sub
End Class

''' <summary>
''' Open Arched w/7° &lt; θ ≤ 20°
''' </summary>
<Serializable> Public Class A716_CC_Arched_7to20Deg_OH
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Open Arched w/7° &lt; θ ≤ 20°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ArchModifications(New A716_CC_Fig30_3_2b_OH, 7, 20, {"2e_OH", "2n_OH", "3e_OH", "3r_OH", "2e_OHS", "2n_OHS", "3e_OHS", "3r_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})

    End Sub
End Class

''' <summary>
''' Closed Arched w/20° &lt; θ ≤ 27°
''' </summary>
<Serializable> Public Class A716_CC_Arched_20to27Deg
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Closed Arched w/20° &lt; θ ≤ 27°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ArchModifications(New A716_CC_Fig30_3_2c, 20, 27, {"2e", "2n", "3e", "3r"}, {""}, {"1", "1'"})

    End Sub
End Class

''' <summary>
''' Open Arched w/20° &lt; θ ≤ 27°
''' </summary>
<Serializable> Public Class A716_CC_Arched_20to27Deg_OH
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Open Arched w/20° &lt; θ ≤ 27°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ArchModifications(New A716_CC_Fig30_3_2c_OH, 20, 27, {"2e_OH", "2n_OH", "3e_OH", "3r_OH", "2e_OHS", "2n_OHS", "3e_OHS", "3r_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})

    End Sub
End Class

''' <summary>
''' Closed Arched w/27° &lt; θ ≤ 45°
''' </summary>
<Serializable> Public Class A716_CC_Arched_27to45Deg
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Closed Arched w/27° &lt; θ ≤ 45°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ArchModifications(New A716_CC_Fig30_3_2d, 27, 45, {"2e", "2n", "3e", "3r"}, {""}, {"1", "1'"})

    End Sub
End Class

''' <summary>
''' Open Arched w/27° &lt; θ ≤ 45°
''' </summary>
<Serializable> Public Class A716_CC_Arched_27to45Deg_OH
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Open Arched w/27° &lt; θ ≤ 45°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ArchModifications(New A716_CC_Fig30_3_2d_OH, 27, 45, {"2e_OH", "2n_OH", "3e_OH", "3r_OH", "2e_OHS", "2n_OHS", "3e_OHS", "3r_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})

    End Sub
End Class

''' <summary>
''' Closed Arched w/45° &lt; θ ≤ 90°
''' </summary>
<Serializable> Public Class A716_CC_Arched_45to90Deg
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Closed Arched w/45° &lt; θ ≤ 90°
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ' Above 45° the figure passed is still 30.3-2D, the same as the 27–45 range, hence the
        ' warning below.
        ArchModifications(New A716_CC_Fig30_3_2d, 45, 90, {"2e", "2n", "3e", "3r"}, {""}, {"1", "1'"})
        ' Reference is interpolated into the message, so it must be assigned above before this
        ' line.
        Warnings.Add("Slope > 45°", $"Spring line slope > 45°, and code doesn't indicate how to handle, so use {Reference}", False)

    End Sub
End Class

''' <summary>
''' Open Arched w/45° &lt; θ ≤ 90°
''' </summary>
<Serializable> Public Class A716_CC_Arched_45to90Deg_OH
    Inherits A716_CC_Arched

    ''' <summary>
    ''' Open Arched w/45° &lt; θ ≤ 90°
    ''' </summary>
    Public Sub New()

        ' This must be set before the warning below reads it.
        Reference = $"{Ref.Fig}27.3-3" 'temp fix for solar dup Fig since Arch A722 is being used but that has ref list
        ImageName = "A716_Fig27_3_3_7to45Deg"
        ' As in the closed 45–90 class, Fig. 30.3-2D_OH from the 27–45 range is reused and the
        ' same warning follows.
        ArchModifications(New A716_CC_Fig30_3_2d_OH, 45, 90, {"2e_OH", "2n_OH", "3e_OH", "3r_OH", "2e_OHS", "2n_OHS", "3e_OHS", "3r_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})
        Warnings.Add("Slope > 45°", $"Spring line slope > 45°, and code doesn't indicate how to handle, so use {Reference}", False)

    End Sub
End Class
