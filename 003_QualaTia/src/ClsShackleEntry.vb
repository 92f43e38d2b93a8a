' Checks whether a catalogue shackle fits a lug by comparing jaw, pin-hole and inside-radius
' clearances against limits, and reports the outcome. SetAll records one shackle's catalogue
' dimensions. ShackleDimensionalCheck looks up a shackle by capacity and model through
' ClsShackleData, then measures it against the lug thickness, hole diameter and radius passed in,
' plus optional cheek plates. Each clearance becomes a utilisation ratio against the ClsShackle
' limits, and an overall PASS or FAIL is set. The results are laid out in a new output collection,
' and signed margins are appended to the caller's CheckOut collection.
Option Explicit On
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.Html
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.ClsOutput_Collection
<Serializable()>
Public Class ClsShackleEntry
#Region "Properties"
    Public Property Cap As String
    Public Property JawWidth As Double
    Public Property ShackleDia As Double
    Public Property InsideDia As Double
    Public Property InsideDepth As Double
    Public Property NomSize As String
    Public Property Model As String
    Private Property Desc As String
    Public Property BossSize As Double
    Public Property FilletRad As Double
    Private Property PinShoulderDia As Double
    Private Property PinShoulder As Double
    Private Property PinLength As Double
    Private Property PinHoleSize As Double
    Private Property PinheadFillet As Double
    Private Property ClevisPinLength As Double
    Public Property PinSize As Double
    Public Property CapacityTons As Double
#End Region
    ''' <summary>
    ''' Copies each argument onto its matching property in one call; outside this class it is the
    ''' only way to set the private properties, and ClsShackleEntryCollection.Add builds every entry
    ''' through it.
    ''' </summary>
    Public Sub SetAll(Capacity As String, Model_Num As String, Nom_Size As String, Description As String,
                      Jaw_Width As Double, Inside_Dia As Double, Inside_Depth As Double, Shackle_Dia As Double, Boss_Size As Double, Fillet_Rad As Double,
                      Pin_Shoulder_Dia As Double, Pin_Shoulder As Double, Pin_Length As Double,
                      Pin_HoleSize As Double, Pin_Size As Double, Pinhead_Fillet As Double,
                      Clevis_Pin_Length As Double, Capacity_Tons As Double)
        Me.Cap = Capacity
        Me.Model = Model_Num
        Me.NomSize = Nom_Size
        Me.Desc = Description
        Me.JawWidth = Jaw_Width
        Me.InsideDia = Inside_Dia
        Me.InsideDepth = Inside_Depth
        Me.ShackleDia = Shackle_Dia
        Me.BossSize = Boss_Size
        Me.FilletRad = Fillet_Rad
        Me.PinShoulderDia = Pin_Shoulder_Dia
        Me.PinShoulder = Pin_Shoulder
        Me.PinLength = Pin_Length
        Me.PinHoleSize = Pin_HoleSize
        Me.PinSize = Pin_Size
        Me.PinheadFillet = Pinhead_Fillet
        Me.ClevisPinLength = Clevis_Pin_Length
        Me.CapacityTons = Capacity_Tons
    End Sub
    'Dimensional Checks
    Public Function ShackleDimensionalCheck(TOCLevel As Integer, Prefix As String,
                                            Shackle_Capacity As String, Shackle_Model As String,
                                            CheekPlates As ClsCheekPlates,
                                            _Tlug As Double, _Dhole As Double, _Rlug As Double,
                                            Shackle_Limits As ClsShackle,
                                            ByRef CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection
        Dim tmpShackle As New ClsShackleData
        ' The dimensions used below come from the entry FindShackle returns for the given capacity
        ' and model, not from this instance's own properties; Me serves only as the owner passed
        ' to each quantity.
        Dim tmpShackleEntry As ClsShackleEntry = tmpShackle.FindShackle(Shackle_Capacity, Shackle_Model)
        Dim Result As String = "PASS"
        'Jaw Clearance
        Dim JW As New Length(Me, SubScript("J", "wid"), "Shackle Jaw Width")
        JW.SetDefaultValue = Length.From.Inches(tmpShackleEntry.JawWidth)
        Dim t As New Length(Me, SubScript("T", "lug"), "Lug Thickness")
        t.SetDefaultValue = Length.From.Inches(_Tlug)
        Dim IsCheek As New Units.Boolean(Me, "IsCheek", "Is Cheek Plate")
        IsCheek.Value = CheekPlates.IsCheek
        Dim Tc As Length = CheekPlates.Tc
        Dim toteq As String = If(IsCheek, String.Format("{0}+2•{1}", t, Tc), "T")
        Dim tot As New Length(Me, SubScript("T", "tot"),
                               String.Format("Total Lug Thickness: {0}", toteq))
        ' With cheek plates on both faces, the total is the lug plus two plates, so t 1.00 in and
        ' Tc 0.25 in give 1.50 in; without plates it is t alone.
        tot.SetDefaultValue = Length.From.Inches(If(IsCheek, t.Inches + 2.0 * Tc.Inches, CDbl(t.Inches)))
        Dim Jaw_Clear As New Length(Me, SubScript("J", "clr"),
                                     String.Format("Jaw Clearance: {0}-{1}", JW, tot))
        ' Jaw clearance is the free width left in the jaw, e.g. 1.88 − 1.50 = 0.38 in.
        Jaw_Clear.SetDefaultValue = Length.From.Inches(JW.Inches - tot.Inches)
        'Pin Clearance
        Dim Pin_D As New Length(Me, SubScript("D", "pin"), "Pin Diameter")
        Pin_D.SetDefaultValue = Length.From.Inches(tmpShackleEntry.PinSize)
        Dim Hole_D As New Length(Me, SubScript("D", "h"), "Hole Diameter")
        Hole_D.SetDefaultValue = Length.From.Inches(_Dhole)
        Dim Hole_Clearance As New Length(Me, SubScript("D", "clr"),
                                         String.Format("Clearance: {0}-{1}", Hole_D, Pin_D))
        ' Pin clearance is the diametral play of the pin in the lug hole.
        Hole_Clearance.SetDefaultValue = Length.From.Inches(Hole_D.Inches - Pin_D.Inches)
        'clevis radius check
        Dim tmpInside_Depth As New Length(Me, SubScript("D", "i"), "Inside Depth")
        tmpInside_Depth.SetDefaultValue = Length.From.Inches(tmpShackleEntry.InsideDepth)
        Dim tmpLugRad As New Length(Me, SubScript("R", "lug"), "Lug Radius")
        tmpLugRad.SetDefaultValue = Length.From.Inches(_Rlug)
        Dim RClear As New Length(Me, SubScript("R", "clr"),
                                 String.Format("Radius Clearance: {0}-{1}", tmpInside_Depth, tmpLugRad))
        ' Radius clearance is how far the shackle's inside depth exceeds the lug radius.
        RClear.SetDefaultValue = Length.From.Inches(tmpInside_Depth.Inches - tmpLugRad.Inches)
        Dim dmax As New Length(Me, SubScript("D", "max"), "Max Hole Clearance")
        dmax.SetDefaultValue = Shackle_Limits.Dmax
        Dim dmin As New Length(Me, SubScript("D", "min"), "Min Hole Clearance")
        dmin.SetDefaultValue = Shackle_Limits.Dmin
        Dim jmax As New Length(Me, SubScript("J", "max"), "Max Jaw Clearance")
        jmax.SetDefaultValue = Shackle_Limits.Jmax
        Dim jmin As New Length(Me, SubScript("J", "min"), "Min Jaw Clearance")
        jmin.SetDefaultValue = Shackle_Limits.Jmin
        Dim rmin As New Length(Me, SubScript("R", "min"), "Min Radius Clearance")
        rmin.SetDefaultValue = Shackle_Limits.Rmin
        Dim Model_Num As New Units.String(Me, "Model", "Shackle Model Number")
        Model_Num.Value = tmpShackleEntry.Model
        Dim Shackle_Capacity_Tons As New Units.String(Me, "Cap", "Shackle Full Capacity (Tons)")
        Shackle_Capacity_Tons.Value = tmpShackleEntry.CapacityTons
        'Ratio Checks
        Dim Hole_Ratio As New Unity(Me, SubScript("UR", "D"))
        ' The limit the clearance is nearer to breaking picks the ratio. Within dmax (to the 0.01
        ' tolerance passed), it is dmin/clearance; otherwise it is clearance/dmax. Either form
        ' exceeds 1 only when its limit is broken: dmin 0.06 over clearance 0.12 gives 0.500,
        ' while clearance 0.30 over dmax 0.25 gives 1.200.
        If IsGreaterThanOrEqual(dmax.Inches.Value, Hole_Clearance.Inches.Value, 0.01) Then
            Hole_Ratio.Description = String.Format("Hole Clearance Check: {0}/{1}", dmin, Hole_Clearance)
            Hole_Ratio.Value = Unity.From.Places3(dmin.Inches / Hole_Clearance.Inches)
        Else
            Hole_Ratio.Description = String.Format("Hole Clearance Check: {0}/{1}", Hole_Clearance, dmax)
            Hole_Ratio.Value = Unity.From.Places3(Hole_Clearance.Inches / dmax.Inches)
        End If
        Dim Jaw_Ratio As New Unity(Me, SubScript("UR", "J"))
        ' Same choice for the jaw, using jmin while the clearance is within jmax and jmax once it
        ' exceeds it.
        If IsGreaterThanOrEqual(jmax.Inches.Value, Jaw_Clear.Inches.Value, 0.01) Then
            Jaw_Ratio.Description = String.Format("Jaw Clearance Check: {0}/{1}", jmin, Jaw_Clear)
            Jaw_Ratio.Value = Unity.From.Places3(jmin.Inches / Jaw_Clear.Inches)
        Else
            Jaw_Ratio.Description = String.Format("Jaw Clearance Check: {0}/{1}", Jaw_Clear, jmax)
            Jaw_Ratio.Value = Unity.From.Places3(Jaw_Clear.Inches / jmax.Inches)
        End If
        Dim Radius_Ratio As New Unity(Me, SubScript("UR", "R"),
                                     String.Format("Radius Check: {0}/{1}", rmin, RClear))
        ' The radius has only a minimum limit, so its ratio is always rmin over the clearance.
        Radius_Ratio.SetDefaultValue = Unity.From.Places3(rmin.Inches / RClear.Inches)
        ' A negative clearance gives a negative ratio, so that ratio is failed outright.
        If Hole_Clearance.Inches.Value < 0 Then Hole_Ratio.ResultOverride = "FAIL"
        If Jaw_Clear.Inches.Value < 0 Then Jaw_Ratio.ResultOverride = "FAIL"
        If RClear.Inches.Value < 0 Then Radius_Ratio.ResultOverride = "FAIL"
        ' Any clearance below its minimum (including a negative one) or beyond its maximum fails
        ' the section.
        If Jaw_Clear.Inches.Value < jmin.Inches.Value OrElse Not IsGreaterThanOrEqual(jmax.Inches.Value, Jaw_Clear.Inches.Value, 0.01) OrElse
            Hole_Clearance.Inches.Value < dmin.Inches.Value OrElse Not IsGreaterThanOrEqual(dmax.Inches.Value, Hole_Clearance.Inches.Value, 0.01) OrElse
            RClear.Inches.Value < rmin.Inches.Value Then
            ' The section result comes from the raw limit comparisons, not from the ratio values,
            ' and is shown in the section header.
            Result = "FAIL"
        End If

        Dim _Output_Collection As New ClsOutput_Collection
        With _Output_Collection
            ' Output order is fixed: header, key image, model and capacity, the input dimensions,
            ' the limits with their ratios, then the radius check.
            .AddHdr(TOCLevel, Prefix & "Dimensional Checks", String.Format("Shackle Dimensional Checks{0}", ColonFront(Prefix)), "", Result)
            .AddImage("Key_Shackle_Clearances", 200, Windows.HorizontalAlignment.Center)
            .AddBlank()
            .AddEntries2Col({Model_Num, Shackle_Capacity_Tons})
            Dim tmpEntries As New Entries
            tmpEntries.AddRange({JW, Pin_D, Hole_D, IsCheek, t})
            ' Tc is listed only when cheek plates are present, matching the total-thickness
            ' formula above.
            If IsCheek Then
                tmpEntries.Add(Tc)
            End If
            tmpEntries.AddRange({tot, tmpInside_Depth, tmpLugRad})
            .AddEntries2Col(tmpEntries)
            .AddBlank()
            .AddEntries2Col({dmin, jmin, Hole_Clearance, Jaw_Clear, dmax, jmax, Hole_Ratio, Jaw_Ratio})
            .AddBlank()
            .AddEntries2Col({RClear, rmin, Blank(), Radius_Ratio})
        End With
        ' A prefix of "Lug A " yields keys such as "CheckOut|Lug A|Is_Jaw_Big_Enough"; a blank
        ' prefix yields "CheckOut|Is_Jaw_Big_Enough".
        Dim CheckOutID As String = "CheckOut|" & If(IsBlank(Prefix), "", Prefix.Trim & "|")
        ' Each margin is positive when its limit is satisfied and negative when it is violated,
        ' e.g. jaw clearance 0.38 with jmin 0.06 gives 0.32.
        CheckOut.Add(CheckOutID & "Is_Jaw_Big_Enough", Jaw_Clear.Inches - jmin.Inches)
        CheckOut.Add(CheckOutID & "IS_Jaw_Too_Big", jmax.Inches - Jaw_Clear.Inches)

        CheckOut.Add(CheckOutID & "Is_Hole_Big_Enough", Hole_Clearance.Inches - dmin.Inches)
        CheckOut.Add(CheckOutID & "Is_Hole_Too_Big", dmax.Inches - Hole_Clearance.Inches)

        CheckOut.Add(CheckOutID & "Will_Shackle_Clear_Radius", RClear.Inches - rmin.Inches)
        Return _Output_Collection.With
    End Function
End Class
