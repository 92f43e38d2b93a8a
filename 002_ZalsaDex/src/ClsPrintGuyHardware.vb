' Prints one bill-of-materials page for each guy wire set held by a ClsGuySys.
' PrintGuyWireHardware stores the system, lets the user pick a printer and starts the
' PrintDocument. Its PrintPage handler then draws the set indexed by the field j: a title, a blue
' border, pictures of the stack and deadman end fittings, stack-connection notes, adjustment notes
' with pass/fail fit checks, and a table of per-guy lengths and pretensions. The table is built in
' two steps: ClearTable empties the shared column arrays, GWTableData fills them column by column,
' and GWTable measures and prints them. The fields j and mRow carry the page position between
' PrintPage calls and are reset to zero on the last page, so the next print job starts again at
' the first set.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class ClsPrintGuyHardware
    ''' <summary>Declares PrintGW for Printing Guy Wire Reports</summary>
    Private WithEvents PrintGW As New PrintDocument

    ''' <summary>Creates GuySys Object</summary>
    Dim GuySys As New ClsGuySys

    ''' <summary>
    ''' Shared column store for the BOM table, filled by GWTableData and read by GWTable. TableVar
    ''' holds column names, TableUnit unit labels, and TableBef and TableAft the digits before and
    ''' after the decimal point. Slot 0 is never used; columns run from 1 to 15, and GWTable treats
    ''' the first empty name as the end of the columns.
    ''' </summary>
    Private ReadOnly TableVar(15) As String
    Private ReadOnly TableUnit(15) As String
    ''' <summary>
    ''' Formatted cell text indexed by (column, row). Rows start at 1, so row r holds the value for
    ''' guy r.
    ''' </summary>
    Private ReadOnly TableVal(15, 5000) As String
    Private ReadOnly TableBef(15) As Single
    Private ReadOnly TableAft(15) As Single

    ''' <summary>
    ''' Count of pages printed in the current job. PrintPage compares it with GuySys.NumGuys to
    ''' decide whether another page follows, and sets it back to 0 when none does.
    ''' </summary>
    Dim mRow As Integer = 0

    'Declare Variables
    Dim j As Integer = 0

    ''' <summary>Sets Guy Wire Object and then Initiates Printing of Guy Hardware BOM</summary>
    Public Sub PrintGuyWireHardware(_GuySys As ClsGuySys)
        'Set GuySys
        GuySys = _GuySys

        ' Nothing prints unless the user confirms the dialog; on OK the chosen printer settings
        ' are copied onto PrintGW before printing starts.
        Dim PrintDialog1 As New PrintDialog()
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintGW.PrinterSettings = PrintDialog1.PrinterSettings
            ' Print raises PrintGW.PrintPage once per page until the handler leaves HasMorePages
            ' False.
            PrintGW.Print()
        End If

    End Sub

    ''' <summary>Controls Print Outputs of Guy Wire Hardware List</summary>
    Public Sub PrintGW_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintGW.PrintPage

        'Declare Variables
        Dim n As Integer = 0

        'Declare LgnGdHdwGdHdw Variables
        Dim Note1 As String
        Dim Note2 As String
        Dim Note3 As String
        Dim Note4 As String
        Dim Note5 As String
        Dim Note6 As String
        Dim Note7 As String
        Dim Note8 As String
        Dim Note9 As String
        Dim Note10 As String
        Dim Note11 As String
        Dim Note12 As String
        Dim Note13 As String
        Dim Note14 As String
        Dim Note15 As String
        Dim Note16 As String
        Dim Note17 As String
        Dim Note18 As String
        Dim Note19 As String
        Dim Note20 As String
        Dim Note21 As String

        ' Note22 to Note27 exist only for the lower block, whose drawing routine takes 27 notes
        ' against 21 for the upper one.
        Dim Note22 As String
        Dim Note23 As String
        Dim Note24 As String
        Dim Note25 As String
        Dim Note26 As String
        Dim Note27 As String

        'Set Variables
        Dim GuySet As ClsGuySet = GuySys.GuySets.Item(j)
        ' The set above is picked by the field j, which keeps its value between pages, so each
        ' PrintPage call describes the next set. The hardware object supplies the termination and
        ' adjustment choices that select the images and notes below.
        Dim GuyHdwr As ClsGuyHardware = GuySet.GuyHardware

        'Set Title of Report
        Dim DataOut As String = "GUY WIRE HARDWARE FOR SET # " & j + 1 & " @ ELEV " & PublicUnits.Unit.Elevation.Places3.SendStrToForm(GuySet.Elevation, True, True)

        ' Make the font so we can measure the text height and set
        ' the number of lines displayed accordingly
        Dim LgnGdHdwGdHdwRptFdFc As Single = 0.95
        Dim lines_per_page As Single = 0
        Dim LgnGdHdwGdHdwRptFt As New Font("Courier New", 12, FontStyle.Regular)
        lines_per_page = e.MarginBounds.Height / LgnGdHdwGdHdwRptFt.GetHeight(e.Graphics)

        'Assign Strings to Lists
        Dim LgnGdHdwGdHdwRptTtlX = CSng(e.PageBounds.Left + e.PageBounds.Width * 0.25)
        ' The title sits a quarter of the page width in from the left. Vertically it starts at
        ' half of the 5% not covered by the 0.95 fraction, and the next line scales that by 1.4:
        ' on a page 1100 units high with Top 0 that gives 27.5, then 38.5.
        Dim LgnGdHdwGdHdwRptTtlY = CSng(e.PageBounds.Top + e.PageBounds.Height * (1 - LgnGdHdwGdHdwRptFdFc) / 2)
        LgnGdHdwGdHdwRptTtlY *= 1.4
        ' The title uses its own bold 12-point font, larger than the 6-point text of the notes and
        ' table.
        e.Graphics.DrawString(DataOut, New Font("Courier New", 12, FontStyle.Bold),
                        Brushes.Black,
                        LgnGdHdwGdHdwRptTtlX, LgnGdHdwGdHdwRptTtlY)

        'Draw Text Box(es) on Page
        GWDrawBorder(e)

        'Set Fraction of Page for Specified Note Locations to Print
        Dim StakTrmFc As Single = 0.05
        Dim StakTrmFcFc As Single = 0.07
        ' The stack-end picture goes 5% across and 7% down the page, left of the upper notes,
        ' which start at the half-width line.
        Dim StakTrmX = CSng(e.PageBounds.Left + e.PageBounds.Width * StakTrmFc)
        Dim StakTrmY = CSng(e.PageBounds.Top + e.PageBounds.Height * StakTrmFcFc)

        ' Only the two named stack terminations draw a picture; any other value leaves this spot
        ' blank while the notes still print.
        If GuyHdwr.StackTermination = "Spelter" Then e.Graphics.DrawImage(My.Resources.STK_SPELT, StakTrmX, StakTrmY)
        If GuyHdwr.StackTermination = "Rope Clips" Then e.Graphics.DrawImage(My.Resources.STK_CLIPS, StakTrmX, StakTrmY)

        '=========================================================================================================================
        'Set Fraction of Page for Specified Notes
        Dim DMTrmFc As Single = 0.05
        Dim DMTrmFcFc As Single = 0.43

        'Assign Specified Notes to Printing Document
        Dim DMTrmX = CSng(e.PageBounds.Left + e.PageBounds.Width * DMTrmFc)
        Dim DMTrmY = CSng(e.PageBounds.Top + e.PageBounds.Height * DMTrmFcFc)

        ' The deadman-end picture goes 5% across and 43% down, level with the lower notes. A Take
        ' Up draws one picture, a Turnbuckle picks by DMTermination and, for spelter, by AdjType;
        ' every other combination draws none.
        If GuyHdwr.Adj = "Take Up" Then e.Graphics.DrawImage(My.Resources.DM_TakeUp, DMTrmX, DMTrmY)
        If GuyHdwr.Adj = "Turnbuckle" Then
            If GuyHdwr.DMTermination = "Rope Clips" Then e.Graphics.DrawImage(My.Resources.DM_JJ_Clips, DMTrmX, DMTrmY)
            If GuyHdwr.DMTermination = "Spelter" Then
                If GuyHdwr.AdjType = "Jaw-Jaw" Then e.Graphics.DrawImage(My.Resources.DM_JJ_SPELT, DMTrmX, DMTrmY)
                If GuyHdwr.AdjType = "Jaw-Eye" Then e.Graphics.DrawImage(My.Resources.DM_JE_SPELT, DMTrmX, DMTrmY)
            End If
        End If

        'Assign all Note Text
        'Guy Wire Information
        Note1 = "Cable Size                               = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(GuySet.Dia(0), True, False)
        ' Labels are padded to the same width so the equals signs line up in the fixed-width
        ' Courier New font used to draw them. Note4 is left empty, and empty notes are skipped
        ' rather than printed as blank lines.
        Note2 = "Cable Type                               = " & GuySet.Type_Guy(0)
        Note3 = "Cable Breaking Strength                  = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(GuySet.BS(0), True, False)
        Note4 = ""

        'Guy Wire to Stack Connection: Rope Clips
        Note5 = ""
        Note6 = ""
        Note7 = ""
        Note8 = ""
        Note9 = ""
        Note10 = ""
        Note11 = ""
        Note12 = ""
        Note13 = ""
        Note14 = ""
        Note15 = ""
        Note16 = ""
        Note17 = ""
        Note18 = ""
        Note19 = ""
        Note20 = ""
        Note21 = ""

        'Assign Rope Clips and Thimble
        If GuyHdwr.StackTermination = "Rope Clips" Then
            'Guy Wire to Stack Connection: Rope Clips
            Dim RopeClip As ClsRopeClip = GuyHdwr.RopeClips
            Dim Thimble As ClsThimble = GuyHdwr.Thimble
            Dim Shackle As ClsShackle = GuyHdwr.Shackle

            Note5 = "Rope Clips: Wire Rope Clip Type          =  U-Bolt" 'Stock Number U-Bolt
            Note6 = "Rope Clips: # of Wire Rope Clips per Guy = " & PublicUnits.Unit.Integer.SendStrToForm(RopeClip.Num_Clips, False, False)
            Note7 = "Rope Clips: Cable Turnback               = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(RopeClip.Rope_Turnback, True, False)
            ' Clip spacing is the turnback split over the gaps between clips, one fewer than the
            ' clip count: a turnback of 24 with 4 clips gives 24 / 3 = 8.
            Note8 = "Rope Clips: Clip Spacing                 = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(RopeClip.Rope_Turnback / (RopeClip.Num_Clips - 1), True, False)
            Note9 = "Rope Clips: Torque on U-bolts            = " & PublicUnits.Unit.Moment.Lbft_Nm.SendStrToForm(RopeClip.Torque, True, False)
            Note10 = "Rope Clips: Clip Weight(each)            = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(RopeClip.Weight, True, False)
            Note11 = "Rope Clips: Clip - Crosby or Equiv Model = G-450"

            Note12 = "Thimble: Width (D)                       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Thimble.D_Inside_Dia, True, False)
            Note13 = "Thimble: Length (B)                      = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Thimble.B_Inside_Length, True, False)
            Note14 = "Thimble: Weight(each)                    = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Thimble.Weight, True, False)
            Note15 = "Thimble: Model #                         = " & PublicUnits.Unit.String.SendStrToForm(Thimble.Model, False, False)

            'Rope Clip: Shackle Center Pin
            Note16 = "Shackle: Pin Diameter                    = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Shackle.Pin_size, True, False)
            Note17 = "Shackle: Inside Clearance                = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Shackle.Inside_Depth, True, False)
            Note18 = "Shackle: Jaw Width                       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Shackle.Jaw_Width, True, False)
            ' Shackle capacity is divided by 1000 before it goes to the force formatter, so a
            ' capacity of 17000 prints as 17 in the kip unit.
            Note19 = "Shackle: Working Load                    = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(Shackle.Capacity / 1000, True, False)
            Note20 = "Shackle: Weight                          = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Shackle.Weight, True, False)
            ' The shackle model is appended as it stands, without going through a formatter.
            Note21 = "Shackle: Model #                         = " & Shackle.Model

        ElseIf GuyHdwr.StackTermination = "Spelter" Then
            'Guy Wire to Stack Connection: Spelter
            Dim Spelter As ClsSpelter = GuyHdwr.Spelter

            ' A spelter termination fills only Note5 to Note10; Note11 to Note21 stay empty and
            ' print nothing.
            Note5 = "Open Spelter: Stock Number               = " & Spelter.PartNo_G416
            Note6 = "Open Spelter: Model Number               = G-416"
            Note7 = "Open Spelter: Pin Diameter               = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.D_Pin_Dia, True, False)
            Note8 = "Open Spelter: Jaw Width                  = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.C_Jaw_Width, True, False)
            Note9 = "Open Spelter: Inside Clearance           = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.L_Jaw_Depth, True, False)
            Note10 = "Open Spelter: Weight                     = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Spelter.Weight, True, False)
        End If

        'Assign Feedback to Guy Wire within Notation
        '===========================================
        GWNotesUpper(e, Note1, Note2, Note3, Note4, Note5, Note6, Note7, Note8, Note9, Note10, Note11, Note12, Note13, Note14, Note15, Note16,
                     Note17, Note18, Note19, Note20, Note21)
        '===========================================

        'Declare Adjustment Notes
        Note1 = ""
        ' The same Note variables are reused for the lower block, so they are emptied first;
        ' otherwise lines from the stack section would reappear under the adjustment heading.
        ' Note22 to Note27 are only ever cleared here, so those slots print nothing.
        Note2 = ""
        Note3 = ""
        Note4 = ""
        Note5 = ""
        Note6 = ""
        Note7 = ""
        Note8 = ""
        Note9 = ""
        Note10 = ""
        Note11 = ""
        Note12 = ""
        Note13 = ""
        Note14 = ""
        Note15 = ""
        Note16 = ""
        Note17 = ""
        Note18 = ""
        Note19 = ""
        Note20 = ""
        Note21 = ""

        Note22 = ""
        Note23 = ""
        Note24 = ""
        Note25 = ""
        Note26 = ""
        Note27 = ""

        'Notes for Adjustments
        If GuyHdwr.Adj = "Turnbuckle" Then
            'Assign Turnbuckle Analysis Objects
            Dim Turnbuckle As ClsTurnbuckle = GuyHdwr.Turnbuckle
            Dim Spelter As ClsSpelter = GuyHdwr.Spelter

            'Turnbuckle: Jaw-Eye
            '===================
            If GuyHdwr.AdjType = "Jaw-Eye" Then
                ' Jaw-Eye turnbuckle with an open spelter at the deadman. Note3 is left empty, so
                ' the weight line prints directly under the size line.
                Note1 = "Turnbuckle: Type                         = " & GuyHdwr.AdjType
                Note2 = "Turnbuckle: Size                         = " & GuyHdwr.AdjSize
                Note4 = "Turnbuckle: Weight #                     = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Turnbuckle.Weight, True, False)
                Note5 = "Turnbuckle: Capacity                     = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(Turnbuckle.Work_Load, True, False)
                ' The half length is read through GuySet.GuyHardware, the same object held in
                ' GuyHdwr.
                Note6 = "Turnbuckle: Half Length                  = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(GuySet.GuyHardware.Adj_HalfLen, True, False)

                'Turnbuckle-Jaw Side
                Note7 = "Turnbuckle-Jaw Side: Pin Diameter        = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.OO_Pin_Dia, True, False)
                Note8 = "Turnbuckle-Jaw Side: Jaw Width           = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.B_Jaw_Width, True, False)
                Note9 = "Turnbuckle-Jaw Side: Inside Clearance    = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.G_Jaw_Depth, True, False)

                'Turnbuckle-Eye Side
                Note10 = "Turnbuckle-Eye Side: Hole Diameter       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.SS_Eye_ID, True, False)
                Note11 = "Turnbuckle-Eye Side: Eye Thickness       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.U_Eye_Round_Dia, True, False)

                Note12 = "Open Spelter: Stock Number               = " & Spelter.PartNo_G416
                Note13 = "Open Spelter: Model Number               = G-416"
                Note14 = "Open Spelter: Pin Diameter               = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.D_Pin_Dia, True, False)
                Note15 = "Open Spelter: Jaw Width                  = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.C_Jaw_Width, True, False)
                Note16 = "Open Spelter: Inside Clearance           = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.L_Jaw_Depth, True, False)
                Note17 = "Open Spelter: Weight                     = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Spelter.Weight, True, False)

                'Calculations
                If Spelter.D_Pin_Dia + 0.0625 <= Turnbuckle.SS_Eye_ID Then
                    ' Passes when the turnbuckle eye hole is at least 0.0625 larger than the
                    ' spelter pin. For example, a 1.25 pin needs a hole of 1.3125 or more, so 1.38
                    ' passes and 1.30 fails.
                    Note18 = "-->PASS!! Turnbuckle Hole good for Spelter Pin."
                Else
                    Note18 = "-->FAIL!! Turnbuckle Hole too small for Spelter Pin."
                End If

                ' Second fit check with the same 0.0625 margin: the eye's round thickness plus the
                ' margin must not exceed the open spelter jaw width.
                If Turnbuckle.U_Eye_Round_Dia + 0.0625 <= Spelter.C_Jaw_Width Then
                    Note19 = "-->PASS!! Open Spelter Width > Turnbuckle Thickness."
                Else
                    Note19 = "-->FAIL!! Open Spelter Width too small for Turnbuckle Thickness."
                End If

                'Turnbuckle: Jaw-Jaw
                '===================
            ElseIf GuyHdwr.AdjType = "Jaw-Jaw" Then
                'Guy Wire Adjustment to Deadman Connection/Anchor: Jaw-Jaw Rope Clips
                If GuyHdwr.DMTermination = "Rope Clips" Then
                    ' Jaw-Jaw with rope clips at the deadman lists the same clip and thimble data
                    ' as the stack block, then the turnbuckle. It fills Note1 to Note20 and makes
                    ' no fit checks.
                    Dim RopeClip As ClsRopeClip = GuyHdwr.RopeClips
                    Dim Thimble As ClsThimble = GuyHdwr.Thimble

                    Note1 = "Rope Clips: Wire Rope Clip Type          =  U-Bolt" 'Stock Number U-Bolt
                    Note2 = "Rope Clips: # of Wire Rope Clips per Guy = " & PublicUnits.Unit.Integer.SendStrToForm(RopeClip.Num_Clips, False, False)
                    Note3 = "Rope Clips: Cable Turnback               = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(RopeClip.Rope_Turnback, True, False)
                    Note4 = "Rope Clips: Clip Spacing                 = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(RopeClip.Rope_Turnback / (RopeClip.Num_Clips - 1), True, False)
                    Note5 = "Rope Clips: Torque on U-bolts            = " & PublicUnits.Unit.Moment.Lbft_Nm.SendStrToForm(RopeClip.Torque, True, False)
                    Note6 = "Rope Clips: Clip Weight(each)            = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(RopeClip.Weight, True, False)
                    Note7 = "Rope Clips: Clip - Crosby or Equiv Model = G-450"

                    Note8 = "Thimble: Width (D)                       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Thimble.D_Inside_Dia, True, False)
                    Note9 = "Thimble: Length (B)                      = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Thimble.B_Inside_Length, True, False)
                    Note10 = "Thimble: Weight(each)                    = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Thimble.Weight, True, False)
                    Note11 = "Thimble: Model #                         = " & PublicUnits.Unit.String.SendStrToForm(Thimble.Model, False, False)

                    'Turnbuckle Adjustment
                    Note12 = "Turnbuckle Type                          = " & GuyHdwr.AdjType
                    Note13 = "Turnbuckle: Size                         = " & GuyHdwr.AdjSize
                    Note14 = "Turnbuckle: Weight #                     = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Turnbuckle.Weight, True, False)
                    Note15 = "Turnbuckle: Capacity                     = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(Turnbuckle.Work_Load, True, False)
                    Note16 = "Turnbuckle: Half Length                  = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(GuySet.GuyHardware.Adj_HalfLen, True, False)
                    Note17 = "Turnbuckle-Jaw Side: Pin Diameter        = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.OO_Pin_Dia, True, False)
                    Note18 = "Turnbuckle-Jaw Side: Jaw Width           = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.B_Jaw_Width, True, False)
                    Note19 = "Turnbuckle-Jaw Side: Inside Clearance    = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.G_Jaw_Depth, True, False)
                    Note20 = "Both ends of the Turnbuckle(Jaw-Jaw) are exactly the same."
                Else
                    ' Any other deadman termination with Jaw-Jaw is handled as a closed spelter,
                    ' listed after the turnbuckle. Note10 stays empty, so no blank line separates
                    ' the two parts.
                    Note1 = "Turnbuckle: Type                         = " & GuyHdwr.AdjType
                    Note2 = "Turnbuckle: Size                         = " & GuyHdwr.AdjSize
                    Note3 = "Turnbuckle: Weight #                     = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Turnbuckle.Weight, True, False)
                    Note4 = "Turnbuckle: Capacity                     = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(Turnbuckle.Work_Load, True, False)
                    Note5 = "Turnbuckle: Half Length                  = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(GuySet.GuyHardware.Adj_HalfLen, True, False)
                    Note6 = "Turnbuckle-Jaw Side: Pin Diameter        = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.OO_Pin_Dia, True, False)
                    Note7 = "Turnbuckle-Jaw Side: Jaw Width           = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.B_Jaw_Width, True, False)
                    Note8 = "Turnbuckle-Jaw Side: Inside Clearance    = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Turnbuckle.G_Jaw_Depth, True, False)
                    Note9 = "Both ends of the Turnbuckle(Jaw-Jaw) are exactly the same."

                    Note11 = "Closed Spelter: Stock Number             = " & Spelter.Closed_PartNo
                    Note12 = "Closed Spelter: Model Number             = G-417"
                    Note13 = "Closed Spelter: Hole Diameter            = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.Closed_D_Hole_ID, True, False)
                    Note14 = "Closed Spelter: Thickness                = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Spelter.Closed_K_Thk, True, False)
                    Note15 = "Closed Spelter: Weight                   = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(Spelter.Closed_Weight, True, False)

                    'Calculations
                    If Spelter.Closed_K_Thk + 0.0625 <= Turnbuckle.B_Jaw_Width Then
                        ' Passes when the closed spelter thickness plus 0.0625 fits within the
                        ' turnbuckle jaw width; a thickness of 1.5 needs a jaw width of at least
                        ' 1.5625.
                        Note16 = "-->PASS!! Turnbuckle Jaw Width is good for the Spelter."
                    Else
                        Note16 = "-->FAIL!! Turnbuckle Jaw Width too small for the Spelter."
                    End If

                    ' Passes when the jaw pin plus 0.0625 fits through the closed spelter hole,
                    ' the same margin used by every fit check here.
                    If Turnbuckle.OO_Pin_Dia + 0.0625 <= Spelter.Closed_D_Hole_ID Then
                        Note17 = "-->PASS!! Spelter Hole Diameter good for the Jaw Pin."
                    Else
                        Note17 = "-->FAIL!! Spelter Hole Diameter too Small for Jaw Pin."
                    End If

                End If
            End If
        ElseIf GuyHdwr.Adj = "Take Up" Then
            ' A Take Up fills Note1 to Note9. If Adj is neither Turnbuckle nor Take Up, every note
            ' stays empty and the lower block prints nothing, not even its heading.
            Dim TakeUp As ClsTakeUp = GuyHdwr.TakeUp

            Note1 = "Take Up: Type                            = " & GuyHdwr.AdjType
            Note2 = "Take Up: Size                            = " & GuyHdwr.AdjSize
            ' The model number is built from the part number and the adjustment size: part number
            ' 12 with size 1 gives L-12-1.
            Note3 = "Take Up: Model #                         = " & $"L-{TakeUp.PartNo}-{GuyHdwr.AdjSize}"
            Note4 = "Take Up: Pin Diameter                    = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(TakeUp.D_Pin_Dia, True, False)
            Note5 = "Take Up: Jaw Width                       = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(TakeUp.H_Jaw_Spacing, True, False)
            Note6 = "Take Up: Inside Clearance                = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(TakeUp.R_Jaw_Depth, True, False)
            Note7 = "Take Up: Capacity                        = " & PublicUnits.Unit.Force.Kip_KN.SendStrToForm(TakeUp.Capacity, True, False)
            Note8 = "Take Up: Half Length                     = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(GuySet.GuyHardware.Adj_HalfLen, True, False)
            Note9 = "Take Up: Weight                          = " & PublicUnits.Unit.Weight.Lb_Kg.Places0.SendStrToForm(TakeUp.Weight, True, False)
        End If

        '=============================================================
        GWNotesBottom(e, Note1, Note2, Note3, Note4, Note5, Note6, Note7, Note8, Note9, Note10, Note11, Note12, Note13, Note14, Note15, Note16,
                      Note17, Note18, Note19, Note20, Note21, Note22, Note23, Note24, Note25, Note26, Note27)
        '===============================================================

        'Declare and Define Varialbles
        'Create Array Variables to PrintOut from Program
        Dim Array(GuySys.GuysPerSet) As Single '<--This is just a label so there is a "1" in column #1
        ' Each array is sized GuysPerSet + 1 so that guys map to indexes 1 to GuysPerSet, matching
        ' the 1-based rows GWTableData reads. Index 0 stays 0 and is never printed.
        Dim Dim4(GuySys.GuysPerSet) As Single
        Dim LenPtTPt(GuySys.GuysPerSet) As Single
        Dim Prettnsn(GuySys.GuysPerSet) As Single
        Dim LenExtra(GuySys.GuysPerSet) As Single

        'Add Array Variables to List
        For m As Integer = 1 To GuySys.GuysPerSet
            'Use a Label to Identify Row Number
            Array(m) = m

            'Calculate Length of Guy Wire
            If CBool(GuySys.Symmetrical) Then
                ' In a symmetrical system every row repeats the first guy's lengths. The
                ' pin-to-pin length is divided by 12 before it is shown in ft, so 1200 becomes
                ' 100.
                LenPtTPt(m) = CSng(GuySet.Len_PinToPin(0) / 12)
                Dim4(m) = CSng(GuySet.Len_Purchased(0, GuySys.Settings))
            Else
                ' Otherwise row m reads the guy at 0-based index m - 1.
                LenPtTPt(m) = CSng(GuySet.Len_PinToPin(m - 1) / 12)
                Dim4(m) = CSng(GuySet.Len_Purchased(m - 1, GuySys.Settings))
            End If

            'Make sure Tensions exist at each Elevation
            If GuySet.PT.Count >= m Then
                ' A guy with no pretension entry in PT shows 0 instead of raising an out-of-range
                ' error; with 3 guys and 2 entries, row 3 gets 0.
                Prettnsn(m) = GuySet.PT.Item(m - 1)
            Else
                Prettnsn(m) = 0
            End If
        Next

        'Tops have no extra length
        For m As Integer = 0 To GuySys.GuysPerSet - 1
            ' Extra length depends only on the type of the first guy, so it is the same for every
            ' row: zero for the three strand types and the Clips_Extra setting for all others.
            Select Case GuySet.Type_Guy(0)
                Case "STRAND", "USER_STRAND", "SS_STRAND"
                    LenExtra(m + 1) = 0 'No Extra applied below top
                Case Else
                    LenExtra(m + 1) = CSng(GuySys.Settings.Clips_Extra)
            End Select
        Next

        'Clear Table before filling
        ClearTable()

        'Create BOM List
        '"External Use Force to Clear out last set"
        Dim NumRows As Integer = GuySys.GuysPerSet

        'Set Units
        Dim LenUnit As String
        Dim LenFactor As Double
        Dim TenUnit As String
        Dim TenFactor As Double

        ' These unit labels and multipliers are applied by GWTableData to every value in a column.
        ' ENGLISH leaves the values as computed; any other setting converts them.
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            LenUnit = "ft"
            LenFactor = 1.0
            TenUnit = "Kip"
            TenFactor = 1.0
        Else
            LenUnit = "m"
            ' Metric factors: feet times 0.3048 gives metres (100 ft becomes 30.480 with three
            ' decimals), and kips times 4.45 gives kN.
            LenFactor = 0.3048
            TenUnit = "KN"
            TenFactor = 4.45
        End If

        'Set Table Variables

        ' \____________row______________/
        GWTableData(1, NumRows, "DM #", "", 1, 0, Array, 1)
        ' After the name come the unit label, the digits before and after the decimal point, the
        ' values and the factor. The digits set the minimum column width in GWTable, and the
        ' after-digits also set the printed decimals.
        GWTableData(2, NumRows, "Length Pin to Pin", LenUnit, 3, 3, LenPtTPt, LenFactor)
        GWTableData(3, NumRows, "Pretension", TenUnit, 3, 2, Prettnsn, TenFactor)
        ' The Extra Length column is added only for a rope-clip deadman end, which moves Purchased
        ' Cable Length from column 4 to column 5. GWTable finds the column count from the first
        ' empty name, so either layout prints correctly.
        If GuySet.GuyHardware.DMTermination = "Rope Clips" Then
            GWTableData(4, NumRows, "Extra Length", LenUnit, 3, 3, LenExtra, LenFactor)
            GWTableData(5, NumRows, "Purchased Cable Length", LenUnit, 3, 3, Dim4, LenFactor)
        Else
            GWTableData(4, NumRows, "Purchased Cable Length", LenUnit, 3, 3, Dim4, LenFactor)
        End If
        ' GWTable prints rows 1 to NumRows of the columns just filled, under the notes and
        ' pictures drawn above.
        GWTable(e, NumRows) 'create data grid for selected variables

        'Create New Line
        mRow += 1

        'Generates Page View of List Information
        n = GuySys.NumGuys

        'Reset Set Count
        j += 1 'Increment when Row = n

        'Check Page
        If mRow < n Then
            ' Another page is requested while the page count is below GuySys.NumGuys. With NumGuys
            ' of 3, the first two calls set HasMorePages and the third falls through to the reset.
            e.HasMorePages = True

        Else 'New Page
            ' Resetting both counters on the last page lets the next call of PrintGuyWireHardware
            ' start again at set 0.
            mRow = 0
            j = 0
        End If

    End Sub

    ''' <summary>Generates Data for GW Table</summary>
    Private Sub GWTable(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef NumRows As Short)
        ' d(k) holds the character width of column k. NumCols is the number of filled columns,
        ' counted from 1 up to the first empty name.
        Dim d(15) As Short
        Dim NumCols As Short
        Dim k As Short
        For k = 1 To 15
            ' Len of an empty or Nothing name is 0, so the first unfilled slot ends the count.
            If Len(TableVar(k)) = 0 Then
                NumCols = k - 1
                Exit For
            End If
        Next k

        Dim TotWid As Short = 0
        Dim NameLen, UnitLen, NumLen As Short
        For k = 1 To NumCols
            NameLen = Len(TableVar(k))
            UnitLen = Len(TableUnit(k))
            NumLen = CShort(TableBef(k) + TableAft(k) + 1)
            ' Column width is the largest of the name length, the unit length and Bef + Aft + 1
            ' digits, where the 1 is the decimal point. For Length Pin to Pin the name is 17, the
            ' unit 2 and the digits 3 + 3 + 1 = 7, so the width is 17.
            If NameLen >= UnitLen And NameLen >= NumLen Then
                d(k) = NameLen
            ElseIf UnitLen >= NameLen And UnitLen >= NumLen Then
                d(k) = UnitLen
            Else
                d(k) = NumLen
            End If
            TotWid = CShort(TotWid + d(k))
        Next k

        Dim ExtSpce As Int16
        ' Spare room in a 72-character line is shared evenly among the NumCols + 1 gaps, counting
        ' both ends. Widths 4, 17, 10 and 22 total 53, so (72 - 53) / 5 = 3.8 rounds to 4; adding
        ' Extra Length (12) makes 65, and (72 - 65) / 6 rounds to 1. Columns wider than 72 in
        ' total get no gaps.
        ExtSpce = CShort((72 - TotWid) / (NumCols + 1))
        If ExtSpce < 0 Then ExtSpce = 0
        Dim StrName, StrUnit, StrDash, StrOut As String
        StrName = Space(ExtSpce)
        StrUnit = Space(ExtSpce)
        StrDash = Space(ExtSpce)
        For k = 1 To NumCols
            ' Names and units are centred in their columns: the padding before the text is half
            ' the unused width, rounded by CShort, and the rest follows the text together with the
            ' gap.
            Dim IBefore As Short = CShort((d(k) - Len(TableVar(k))) / 2)
            Dim StrPad As String = Space(IBefore) & TableVar(k)
            StrName = StrName & StrPad & Space(d(k) - Len(StrPad) + ExtSpce)
            Dim StrForUnit As String
            ' A unit beginning with Ratio leaves that column's unit line blank.
            If Left(TableUnit(k), 5) = "Ratio" Then
                StrForUnit = Nothing
            Else
                StrForUnit = TableUnit(k)
            End If
            IBefore = CShort((d(k) - Len(StrForUnit)) / 2)
            StrPad = Space(IBefore) & StrForUnit
            StrUnit = StrUnit & StrPad & Space(d(k) - Len(StrPad) + ExtSpce)
            ' The dash row uses Html.Dashes at the column width to underline each heading.
            StrDash = StrDash & Html.Dashes(d(k)) & Space(ExtSpce)
        Next
        'Section Dimensions for Printing GW Information
        Dim xLoc As Single
        Dim yLoc As Single

        Dim FieldSectionFc As Single = 0.18
        Dim FieldSectionFct As Single = 0.7
        ' The section heading goes 18% across and 70% down; the table itself starts lower, at 72%
        ' down and 5% across.
        xLoc = CSng(e.PageBounds.Left + e.PageBounds.Width * FieldSectionFc)
        yLoc = CSng(e.PageBounds.Top + e.PageBounds.Height * FieldSectionFct)
        ' Both fonts are 6-point Courier New and are disposed at End Using; the fixed character
        ' width is what keeps the space-padded columns aligned.
        Using HeaderFont As New Font("Courier New", 6, FontStyle.Bold), NoteFont As New Font("Courier New", 6, FontStyle.Regular)
        e.Graphics.DrawString("Guy Wire Information:", HeaderFont, Brushes.Black,
                               xLoc, yLoc)

        'Print Array Values
        Dim ValueSectionFc As Single = 0.05
        Dim ValueSectionFct As Single = 0.72
        xLoc = CSng(e.PageBounds.Left + e.PageBounds.Width * ValueSectionFc)
        yLoc = CSng(e.PageBounds.Top + e.PageBounds.Height * ValueSectionFct)

        Dim lines_per_page As Single = 0
        ' Line spacing is a fixed fraction of page height, doubled on the next line: for a page
        ' 1100 units tall that is 8, then 16. Both note blocks use the same formula, so all the
        ' small text shares one line pitch.
        lines_per_page = 0.007272727272727273 * Math.Abs(e.PageBounds.Height)
        lines_per_page += lines_per_page
        e.Graphics.DrawString(StrName, NoteFont, Brushes.Black,
                              xLoc, yLoc)
        xLoc = CSng(xLoc)
        yLoc += lines_per_page
        e.Graphics.DrawString(StrUnit, NoteFont, Brushes.Black,
                              xLoc, yLoc)
        xLoc = CSng(xLoc)
        yLoc += lines_per_page
        e.Graphics.DrawString(StrDash, NoteFont, Brushes.Black,
                              xLoc, yLoc)
        xLoc = CSng(xLoc)
        yLoc += lines_per_page

        Dim lc As Short
        ' One printed line per guy, rows 1 to NumRows, each starting with the same leading gap as
        ' the headings so the values sit under their columns.
        For lc = 1 To CShort(NumRows)
            StrOut = Space(ExtSpce)
            For k = 1 To NumCols
                Dim StrPad As String = TableVal(k, lc)
                ' Values are right-aligned by padding them to the column width. A value longer
                ' than its column prints without padding and pushes the later columns right.
                Dim IBefore As Short = CShort(d(k) - Len(StrPad))
                If IBefore < 0 Then IBefore = 0
                Dim StrAfter As String = Nothing
                StrOut = StrOut & Space(IBefore) & StrPad & StrAfter & Space(ExtSpce)
            Next
            e.Graphics.DrawString(StrOut, NoteFont, Brushes.Black,
                                  xLoc, yLoc)
            xLoc = CSng(xLoc)
            yLoc += lines_per_page
        Next

        ' Three fixed footnote lines follow the table after one skipped line, each starting at the
        ' table's left edge.
        xLoc = CSng(e.PageBounds.Left + e.PageBounds.Width * ValueSectionFc)
        yLoc += lines_per_page
        e.Graphics.DrawString("Notes: Assumes 1/2 open 'TakeUp' or 'Turnbuckle'", NoteFont, Brushes.Black,
                              xLoc, yLoc)
        xLoc = CSng(e.PageBounds.Left + e.PageBounds.Width * ValueSectionFc)
        yLoc += lines_per_page
        e.Graphics.DrawString("       Length Pin to Pin = Length from the pin at guy lug to pin at deadman w/ sag.", NoteFont, Brushes.Black,
                              xLoc, yLoc)
        xLoc = CSng(e.PageBounds.Left + e.PageBounds.Width * ValueSectionFc)
        yLoc += lines_per_page
        e.Graphics.DrawString("       Purchased Cable Length = Pin to Pen - Half Len + Turnback @ DM + Turnback @ Stack + Extra", NoteFont, Brushes.Black,
                              xLoc, yLoc)
        End Using
    End Sub

    ''' <summary>Fills column Col of the GW table: its name, unit, digit widths and, for rows 1 to
    ''' NumRows, the values times Factor shown with Aft decimals.</summary>
    Private Sub GWTableData(ByVal Col As Short, ByVal NumRows As Short, ByVal Name As String, ByVal Unit As String, ByVal Bef As Single, ByVal Aft As Single, ByVal Values() As Single, ByVal Factor As Double)
        TableVar(Col) = Name
        TableUnit(Col) = Unit
        TableBef(Col) = Bef
        TableAft(Col) = Aft
        ' Values must hold at least NumRows + 1 elements; the callers' arrays are sized GuysPerSet
        ' + 1 and pass NumRows equal to GuysPerSet.
        For Row As Short = 1 To NumRows
            ' FormatNumber rounds to Aft decimals, and TriState.False turns off digit grouping, so
            ' 1234.5678 with Aft 3 prints as 1234.568.
            TableVal(Col, Row) = FormatNumber(Values(Row) * Factor, CInt(Aft), , , TriState.False)
        Next
    End Sub

    ''' <summary>Initial Column Titles and Values</summary>
    Private Sub ClearTable()
        ' Emptying the names matters because GWTable ends the column count at the first empty
        ' name. Without it, a 5-column page followed by a 4-column page would keep the old fifth
        ' column.
        Array.Clear(TableVal, 0, TableVal.Length)
        Array.Clear(TableVar, 0, TableVar.Length)
        Array.Clear(TableUnit, 0, TableUnit.Length)
        Array.Clear(TableBef, 0, TableBef.Length)
        Array.Clear(TableAft, 0, TableAft.Length)

    End Sub

    ''' <summary>Assigns Text of GW Information Notes and Start Location</summary>
    Private Sub GWNotesUpper(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef Note1 As String, ByRef Note2 As String, ByRef Note3 As String,
                             ByRef Note4 As String, ByRef Note5 As String, ByRef Note6 As String, ByRef Note7 As String, ByRef Note8 As String,
                             ByRef Note9 As String, ByRef Note10 As String, ByRef Note11 As String, ByRef Note12 As String, ByRef Note13 As String,
                             ByRef Note14 As String, ByRef Note15 As String, ByRef Note16 As String, ByRef Note17 As String, ByRef Note18 As String,
                             ByRef Note19 As String, ByRef Note20 As String, ByRef Note21 As String)

        'Specify Print Location on Document
        Dim NoteSectionFc As Single = 0.5
        Dim NoteSectionFct As Single = 0.07

        ' Upper notes start at half the page width and 7% down, to the right of the stack picture.
        Dim NoteSectionX = CSng(e.PageBounds.Left + e.PageBounds.Width * NoteSectionFc)
        Dim NoteSectionY = CSng(e.PageBounds.Top + e.PageBounds.Height * NoteSectionFct)

        'Line Spacing
        Dim LineSpacing As Single

        LineSpacing = (0.007272727272727273) * Math.Abs(e.PageBounds.Height)
        LineSpacing += LineSpacing

        'Assign all Note Text to Printing Document
        Using HeaderFont As New Font("Courier New", 6, FontStyle.Bold), NoteFont As New Font("Courier New", 6, FontStyle.Regular)
        ' The stack-connection heading prints whatever Note1 holds, empty or not, because one side
        ' of the Or is always nonzero.
        If Len(Note1) Or Len(Note1) = 0 Then e.Graphics.DrawString("Guy Wire to Stack Connection:", HeaderFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        ' Each non-empty note is drawn at the current position and moves the position down one
        ' line. Empty notes are skipped without leaving a gap, so later notes close up.
        If Len(Note1) Then e.Graphics.DrawString(Note1, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note2) Then e.Graphics.DrawString(Note2, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note3) Then e.Graphics.DrawString(Note3, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note4) Then e.Graphics.DrawString(Note4, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note5) Then e.Graphics.DrawString(Note5, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note6) Then e.Graphics.DrawString(Note6, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note7) Then e.Graphics.DrawString(Note7, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note8) Then e.Graphics.DrawString(Note8, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note9) Then e.Graphics.DrawString(Note9, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note10) Then e.Graphics.DrawString(Note10, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note11) Then e.Graphics.DrawString(Note11, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note12) Then e.Graphics.DrawString(Note12, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note13) Then e.Graphics.DrawString(Note13, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note14) Then e.Graphics.DrawString(Note14, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note15) Then e.Graphics.DrawString(Note15, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note16) Then e.Graphics.DrawString(Note16, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note17) Then e.Graphics.DrawString(Note17, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note18) Then e.Graphics.DrawString(Note18, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note19) Then e.Graphics.DrawString(Note19, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note20) Then e.Graphics.DrawString(Note20, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        ' There is no advance after the last note because nothing else is drawn in this block.
        If Len(Note21) Then e.Graphics.DrawString(Note21, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY)
        End Using

    End Sub

    ''' <summary>Assigns Text of Adjustment Information Notes and Start Location</summary>
    Private Sub GWNotesBottom(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef Note1 As String, ByRef Note2 As String, ByRef Note3 As String,
                              ByRef Note4 As String, ByRef Note5 As String, ByRef Note6 As String, ByRef Note7 As String, ByRef Note8 As String,
                              ByRef Note9 As String, ByRef Note10 As String, ByRef Note11 As String, ByRef Note12 As String, ByRef Note13 As String,
                              ByRef Note14 As String, ByRef Note15 As String, ByRef Note16 As String, ByRef Note17 As String, ByRef Note18 As String,
                              ByRef Note19 As String, ByRef Note20 As String, ByRef Note21 As String, ByRef Note22 As String, ByRef Note23 As String,
                              ByRef Note24 As String, ByRef Note25 As String, ByRef Note26 As String, ByRef Note27 As String)


        'Specify Print Location on Document
        Dim NoteSectionFc As Single = 0.5
        Dim NoteSectionFct As Single = 0.43

        ' Lower notes start at half the page width and 43% down, level with the deadman picture.
        Dim NoteSectionX = CSng(e.PageBounds.Left + e.PageBounds.Width * NoteSectionFc)
        Dim NoteSectionY = CSng(e.PageBounds.Top + e.PageBounds.Height * NoteSectionFct)

        'Line Spacing
        Dim LineSpacing As Single

        LineSpacing = (0.007272727272727273) * Math.Abs(e.PageBounds.Height)
        LineSpacing += LineSpacing

        'Assign all Note Text to Printing Document
        Using HeaderFont As New Font("Courier New", 6, FontStyle.Bold), NoteFont As New Font("Courier New", 6, FontStyle.Regular)
        ' Unlike the upper block, this heading depends on Note1, so it appears only when an
        ' adjustment type was recognised; each branch in PrintGW_PrintPage that fills notes sets
        ' Note1.
        If Len(Note1) Then e.Graphics.DrawString("Guy Wire to Deadman Connection:", HeaderFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note1) Then e.Graphics.DrawString(Note1, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note2) Then e.Graphics.DrawString(Note2, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note3) Then e.Graphics.DrawString(Note3, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note4) Then e.Graphics.DrawString(Note4, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note5) Then e.Graphics.DrawString(Note5, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note6) Then e.Graphics.DrawString(Note6, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note7) Then e.Graphics.DrawString(Note7, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note8) Then e.Graphics.DrawString(Note8, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note9) Then e.Graphics.DrawString(Note9, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note10) Then e.Graphics.DrawString(Note10, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note11) Then e.Graphics.DrawString(Note11, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note12) Then e.Graphics.DrawString(Note12, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note13) Then e.Graphics.DrawString(Note13, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note14) Then e.Graphics.DrawString(Note14, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note15) Then e.Graphics.DrawString(Note15, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note16) Then e.Graphics.DrawString(Note16, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note17) Then e.Graphics.DrawString(Note17, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note18) Then e.Graphics.DrawString(Note18, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note19) Then e.Graphics.DrawString(Note19, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note20) Then e.Graphics.DrawString(Note20, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note21) Then e.Graphics.DrawString(Note21, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note22) Then e.Graphics.DrawString(Note22, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note23) Then e.Graphics.DrawString(Note23, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note24) Then e.Graphics.DrawString(Note24, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note25) Then e.Graphics.DrawString(Note25, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note26) Then e.Graphics.DrawString(Note26, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY) : NoteSectionY += LineSpacing
        If Len(Note27) Then e.Graphics.DrawString(Note27, NoteFont, Brushes.Black, NoteSectionX, NoteSectionY)
        End Using

    End Sub

    ''' <summary>Draws 0.5 Inch Borders on Border of Each Printing Page</summary>
    Private Sub GWDrawBorder(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Print Borders within Page
        'Border Info: (xAxisPosition, yAxisPositioin, Width of Borders, Height of Borders)
        Dim BdrInfClnCde As Single = 0.95

        ' The top-left corner is inset by half of the 5% left outside the 0.95 fraction, which is
        ' 2.5% of the page width and height. On a page 850 by 1100 units that gives 21.25 and
        ' 27.5.
        Dim GwHdwBdgGwGHdBdrRptX1 = CSng(e.PageBounds.Left + e.PageBounds.Width * (1 - BdrInfClnCde) / 2)
        Dim GwHdwBdgGwGHdBdrRptY1 = CSng(e.PageBounds.Top + e.PageBounds.Height * (1 - BdrInfClnCde) / 2)

        ' Width is the right edge of the margin area plus the left inset, and height is the bottom
        ' of the margin area. With 100-unit margins on that page these come to 771.25 and 1000.
        Dim GwHdwBdgGwGHdBdrRptX2 = CSng(e.MarginBounds.Left + e.MarginBounds.Width) + GwHdwBdgGwGHdBdrRptX1
        Dim GwHdwBdgGwGHdBdrRptY2 = CSng(e.MarginBounds.Top + e.MarginBounds.Height)

        ' Rectangle takes whole numbers, so the Single values are converted when it is built; the
        ' border is drawn in blue once per page.
        Dim GwHdwBdgGwGHdBdrRpt As New Rectangle(GwHdwBdgGwGHdBdrRptX1, GwHdwBdgGwGHdBdrRptY1,
                                                GwHdwBdgGwGHdBdrRptX2, GwHdwBdgGwGHdBdrRptY2)

        e.Graphics.DrawRectangle(Pens.Blue, GwHdwBdgGwGHdBdrRpt)

    End Sub

End Class
