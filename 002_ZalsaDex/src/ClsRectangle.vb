' Models a rectangular bar cross-section placed in a plane. It holds the side lengths Dx and Dy,
' the center Xc/Yc, the rotation Angle_Deg and the material values, all in English units, and
' turns them into section properties and allowable stresses for design output. The constructors
' convert metric input once, so later calculations read inch and ksi values from the same backing
' fields that FileIO saves and loads. Quantity properties such as Fy, Lb, d and Sect_Area build a
' fresh labelled quantity object from those fields on each access, and the allowable-stress
' properties combine them into formula text. Geometry methods move and rotate the rectangle, and
' Check_Adjacent_X uses the rotated corner extents to split two side-by-side rectangles into
' merged pieces.
Imports ZalsaDex.Ref
Imports devDept.Geometry
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Extensions
<Serializable> Public Class ClsRectangle
    Implements IFileIO
    'Description
    Public Property Desc As String
    'Dimensions
    Public Property Dx As Double
    Public Property Dy As Double
    'Center of Rectangle
    Public Property Xc As Double
    Public Property Yc As Double
    'Rotation 
    Public Property Angle_Deg As Double
    'Values
    Private Property LbValue As Double
    Private Property FyValue As Double
    Private Property FuValue As Double
    Private Property EValue As Double
    Private Property NdValue As Double
    'Moments at Ends for Calc of Cb
    Private ReadOnly Property Mom_End1 As Double
    Private ReadOnly Property Mom_End2 As Double
    Private ReadOnly Property HoleWid As Double
    'Constructor
    Sub New()
    End Sub
    ''' <summary>
    ''' Sets only the two sides. The center, the angle and every material value stay at 0, so the
    ''' allowable-stress properties divide by a zero Nd if they are read on such an object.
    ''' </summary>
    Sub New(Base As Double, Ht As Double)
        Dx = Base
        Dy = Ht
    End Sub
    Sub New(_Desc As String, Length_X As Double, Length_Y As Double, Dx_Ctr As Double,
            Dy_Ctr As Double, Braced_Length As Double, Yield_Stress As Double, Ult_Stress As Double, Modulus As Double, Design_Factor As Double, Units As String, Optional ByVal _Angle_Deg As Double = 0)
        ' Only the exact string "ENGLISH" keeps the inputs as given. Any other Units value is
        ' treated as metric, and lengths and stresses are multiplied by the English_Per_Metric
        ' factors, so the stored values are in English units either way. Design_Factor is unitless
        ' and is copied unchanged in both branches.
        If Units = "ENGLISH" Then
            Dx = Length_X
            Dy = Length_Y
            LbValue = Braced_Length
            FyValue = Yield_Stress
            FuValue = Ult_Stress
            EValue = Modulus
            NdValue = Design_Factor
            Xc = Dx_Ctr
            Yc = Dy_Ctr
        Else
            Dx = Length_X * Unit.Length.In_mm.English_Per_Metric
            Dy = Length_Y * Unit.Length.In_mm.English_Per_Metric
            LbValue = Braced_Length * Unit.Length.In_mm.English_Per_Metric
            FyValue = Yield_Stress * Unit.Stress.Ksi_Mpa.Places2.English_Per_Metric
            FuValue = Ult_Stress * Unit.Stress.Ksi_Mpa.Places2.English_Per_Metric
            EValue = Modulus * Unit.Stress.Ksi_Mpa.Places2.English_Per_Metric
            NdValue = Design_Factor
            Xc = Dx_Ctr * Unit.Length.In_mm.English_Per_Metric
            Yc = Dy_Ctr * Unit.Length.In_mm.English_Per_Metric
        End If
        Desc = _Desc
        ' The angle is stored in degrees without conversion for both unit systems.
        Angle_Deg = _Angle_Deg
    End Sub
    Sub New(_Desc As String, Length_X As Double, Length_Y As Double, Dx_Ctr As Double,
            Dy_Ctr As Double)
        ' Leaves every material value at 0, which suits geometry-only uses such as Corner_Pts,
        ' Check_Adjacent_X and the section properties. Allowable stresses read from such an object
        ' divide by a zero Nd, which in Double arithmetic gives NaN rather than an exception.
        Desc = _Desc
        Dx = Length_X
        Dy = Length_Y
        Xc = Dx_Ctr
        Yc = Dy_Ctr
        LbValue = 0
        FyValue = 0
        FuValue = 0
        EValue = 0
        NdValue = 0
        Angle_Deg = 0
    End Sub
#Region "Adding Parameters: Use Properties that are Children on this Object"
    ''' <summary>
    ''' Each of these properties builds a new quantity object owned by Me on every read, labelled
    ''' with a symbol and a description. Fy, Fu and E copy the current ksi field in as a default
    ''' value, while the others read the rectangle through a BaseOverrideGet lambda.
    ''' </summary>
    Private ReadOnly Property Fy As Stress
        Get
            Return New Stress(Me, Html.Subscript("F", "y"), "Minimum Yield Stress", , , NameOf(Fy)) With {.SetDefaultValue = Stress.From.KSI(FyValue)}
        End Get
    End Property
    Private ReadOnly Property Fu As Stress
        Get
            Return New Stress(Me, Html.Subscript("F", "u"), "Ultimate Tensile Stress", , , NameOf(Fu)) With {.SetDefaultValue = Stress.From.KSI(FuValue)}
        End Get
    End Property
    Private ReadOnly Property E As Stress
        Get
            Return New Stress(Me, "E", "Modulus of Elasticity", , , NameOf(E)) With {.SetDefaultValue = Stress.From.KSI(EValue)}
        End Get
    End Property
    Private ReadOnly Property Nd As Dimensionless
        Get
            Return New Dimensionless(Me, Html.Subscript("N", "d"), "Design Factor", , , NameOf(Nd)) With {
            .BaseOverrideGet = Function(x As ClsRectangle) x.NdValue}
        End Get
    End Property
    Public ReadOnly Property Lb As Length
        Get
            Return New Length(Me, Html.Subscript("L", "b"), "Unbraced Length", , , NameOf(Lb)) With {
            .BaseOverrideGet = Function(x As ClsRectangle) x.LbValue}
        End Get
    End Property
    ''' <summary>
    ''' d is the larger side and t the smaller, whatever the axis or angle. Dx = 2 and Dy = 4 give d
    ''' = 4 and t = 2.
    ''' </summary>
    Public ReadOnly Property d As Length 'Max Side
        Get
            Return New Length(Me, "d", "Depth of Rectangular Bar", , , NameOf(d)) With {
            .BaseOverrideGet = Function(x As ClsRectangle) Math.Max(x.Dx, x.Dy)}
        End Get
    End Property
    Public ReadOnly Property t As Length 'Min Side
        Get
            Return New Length(Me, "t", "Thickness of Rectangular Bar", , , NameOf(t)) With {
            .BaseOverrideGet = Function(x As ClsRectangle) Math.Min(x.Dx, x.Dy)}
        End Get
    End Property
    ''' <summary>
    ''' Hw is the height of one solid strip left above or below a central hole. Dy = 6 and HoleWid =
    ''' 2 give (6 - 2)/2 = 2. When HoleWid is within 0.0001 of zero, Hw is 0.
    ''' </summary>
    Private ReadOnly Property Hw As Length
        Get
            Return New Length(Me, Html.Subscript("H", "w"), "Width of Hole in Middle of Rectangular Bar", , , NameOf(Hw)) With {.BaseOverrideGet = Function(x As ClsRectangle) If(x.HoleWid.IsZero(0.0001), 0, (x.Dy - x.HoleWid) / 2)}
        End Get
    End Property
    ''' <summary>
    ''' Without a hole the gross area is Dx*Dy. With a hole it is two strips of height Hw, so Dx =
    ''' 1, Dy = 6 and HoleWid = 2 give 2*2*1 = 4, which matches 6 minus the 2 taken by the hole.
    ''' </summary>
    Private ReadOnly Property Area As Area
        Get
            Return New Area(Me, Html.Subscript("A", "g"), "Area of Rectangular Bar", , , NameOf(Area)) With {.BaseOverrideGet = Function(x As ClsRectangle) If(x.HoleWid.IsZero(0.0001), x.Dx * x.Dy, 2 * x.Hw.Inches * x.Dx)}
        End Get
    End Property
#End Region
    Public ReadOnly Property Sect_Area As Area
        Get
            ' d and t, plus Hw when a hole exists, are listed as the inputs shown ahead of the
            ' area. The result is copied under the name Sect_Area so it is reported as this public
            ' property rather than the private Area.
            Dim OP As New ClsOutput_Collection From {New IOutput() {d, t}}
            If HoleWid.IsNotZero Then OP.Add(Hw)
            Dim Ag = Area
            Ag.OutputPre = OP
            Return Ag.CopyTo(Me, NameOf(Sect_Area))
        End Get
    End Property
    Public Function Angle_Rad() As Double
        ' Converts degrees to radians; 90 gives about 1.5708. The rotated inertia and
        ' section-modulus formulas use this value.
        Return Angle_Deg * Math.PI / 180
    End Function
    Public Function Sect_Ix() As MomOfInertia
        Dim iX As Double
        If HoleWid.IsZero(0.0001) Then
            ' The solid case rotates the section's inertia as Dx*Dy/12*(Dy^2*cos^2 + Dx^2*sin^2).
            ' Dx = 2, Dy = 4 and angle 0 give 2*4/12*16 = 10.667, and at 90 degrees the result
            ' becomes 2.667.
            iX = Dx * Dy / 12 * (Dy ^ 2 * Math.Cos(Angle_Rad) ^ 2 + Dx ^ 2 * Math.Sin(Angle_Rad) ^ 2)
        Else
            ' With a hole, the section is two strips of height H_Half. Each adds its own
            ' centroidal inertia plus a parallel-axis term for its offset HoleWid/2 + H_Half/2. Dx
            ' = 1, Dy = 6 and HoleWid = 2 give 2*0.667 + 2*2*2^2 = 17.333, the solid 18 minus the
            ' hole's 0.667. Angle_Deg is not applied in this branch.
            Dim H_Half As Double = (Dy - HoleWid) / 2
            Dim Area_Half As Double = H_Half * Dx
            Dim Ix_Half As Double = Dx * H_Half ^ 3 / 12
            Dim Ctr_Of_Half As Double = HoleWid / 2 + H_Half / 2
            iX = 2 * Ix_Half + 2 * Area_Half * Ctr_Of_Half ^ 2
        End If
        Return New MomOfInertia(Me, Html.Subscript("I", "x"), "Moment of Inertia about local X axis", , , NameOf(Sect_Ix)) With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(iX)}
    End Function
    Public Function Sect_Iy() As MomOfInertia
        Dim iY As Double
        If HoleWid.IsZero(0.0001) Then
            ' Uses the same rotation formula as Sect_Ix shifted by 90 degrees. At angle 0 it gives
            ' Dy*Dx^3/12, and the two inertias trade places at 90 degrees.
            iY = Dx * Dy / 12 * (Dy ^ 2 * Math.Cos(Angle_Rad + Math.PI / 2) ^ 2 + Dx ^ 2 * Math.Sin(Angle_Rad + Math.PI / 2) ^ 2)
        Else
            ' Both strips straddle the local Y axis, so each contributes only its own
            ' H_Half*Dx^3/12, with no parallel-axis term.
            Dim H_Half As Double = (Dy - HoleWid) / 2
            Dim Ix_Half As Double = H_Half * Dx ^ 3 / 12
            iY = 2 * Ix_Half
        End If
        Return New MomOfInertia(Me, Html.Subscript("I", "y"), "Moment of Inertia about local Y axis", , , NameOf(Sect_Iy)) With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(iY)}
    End Function
    Public Function Sect_Sx() As Volume
        ' Divides Ix by half the projected height Dy*cos + Dx*sin. At angle 0 that is Dy/2, so Dx
        ' = 2 and Dy = 4 give 10.667/2 = 5.333, which equals Dx*Dy^2/6.
        Return New Volume(Me, Html.Subscript("S", "x"), "Section Modulus about local X Axis", , , NameOf(Sect_Sx)) With {.BaseOverrideGet = Function(x As ClsRectangle) x.Sect_Ix.InchesToFourth / (0.5 * (x.Dy * Math.Cos(x.Angle_Rad) + x.Dx * Math.Sin(x.Angle_Rad)))}
    End Function
    Public Function Sect_Sy() As Volume
        ' The divisor works out to half of Dy*sin + Dx*cos, the projected width. At angle 0 it is
        ' Dx/2, giving Dy*Dx^2/6.
        Return New Volume(Me, Html.Subscript("S", "y"), "Section Modulus about local Y axis", , , NameOf(Sect_Sy)) With {.BaseOverrideGet = Function(x As ClsRectangle) x.Sect_Iy.InchesToFourth / (0.5 * (-x.Dy * Math.Cos(x.Angle_Rad + Math.PI / 2) + x.Dx * Math.Sin(x.Angle_Rad + Math.PI / 2)))}
    End Function
    Public Function Sect_Zx() As Volume
        ' The plastic moduli use only Dx and Dy, so they give the same value for any Angle_Deg or
        ' hole. Dx = 2 and Dy = 4 give Zx = 8 and Zy = 4.
        Return New Volume(Me, Html.Subscript("Z", "x"), "Plastic Modulus about X axis", , , NameOf(Sect_Zx)) With {.BaseOverrideGet = Function(x As ClsRectangle) x.Dx * x.Dy ^ 2 / 4}
    End Function
    Public Function Sect_Zy() As Volume
        Return New Volume(Me, Html.Subscript("Z", "y"), "Plastic Modulus about Y axis", , , NameOf(Sect_Zy)) With {.BaseOverrideGet = Function(x As ClsRectangle) x.Dy * x.Dx ^ 2 / 4}
    End Function
    Public Function Sect_R() As Double 'MINIMUM Radius of Gyration of Rectangular Bar
        ' Takes the smaller of the two radii of gyration from Ix, Iy and the reported area. For Dx
        ' = 2 and Dy = 4 these are sqrt(10.667/8) = 1.155 and sqrt(2.667/8) = 0.577, so 0.577 is
        ' returned.
        Dim r1 = (Sect_Ix.InchesToFourth / Sect_Area.SquareInches) ^ 0.5
        Dim r2 = (Sect_Iy.InchesToFourth / Sect_Area.SquareInches) ^ 0.5
        Dim r = Math.Min(r1, r2) 'Find Minimum ROG
        Return r
    End Function
    'CB FROM AISC SPEC 2022 Commentary App 1-10
    Public ReadOnly Property Cb As Dimensionless
        Get
            Dim R = New Dimensionless(Me, Html.Subscript("C", "b"), "", , , NameOf(Cb)) With {.SetDefaultPlaces2 = True}
            ' When both end moments are within 0.0001 of zero, the formula is skipped and Cb is
            ' reported as 1.
            If Mom_End1.IsZero(0.0001) And Mom_End2.IsZero(0.0001) Then
                R.Places3.Value = 1
                R.Description = "A value of 1 was considered to be conservative"
            Else
                ' Mmin and Mmax are the signed smaller and larger end moments, so their ratio is
                ' negative when the ends have opposite signs.
                Dim Mmin As Moment = New Moment(Me, Html.Subscript("M", "min"), "Minimum Moment", , , NameOf(Cb)) With {.SetDefaultValue = Moment.From.PoundInch(Math.Min(Mom_End1, Mom_End2))}
                Dim Mmax As Moment = New Moment(Me, Html.Subscript("M", "max"), "Maximum Moment", , , NameOf(Cb)) With {.SetDefaultValue = Moment.From.PoundInch(Math.Max(Mom_End1, Mom_End2))}
                ' The formula is evaluated first and the 2.3 cap is applied afterwards. Ends of 50
                ' and 100 give 1.75 + 0.525 + 0.075 = 2.35, which is capped to 2.3. Ends of -50
                ' and 100 give 1.75 - 0.525 + 0.075 = 1.3.
                R.Places3.Value = Math.Min(1.75 + 1.05 * (Mmin.PoundInch / Mmax.PoundInch) + 0.3 * (Mmin.PoundInch / Mmax.PoundInch) ^ 2, 2.3) ' OK UP TO 2.3
                R.Description = $"1.75+1.05•({Mmin}/{Mmax})+0.3•({Mmin}/{Mmax}){Html.Superscript("", "2")} ≤ 2.3"
            End If
            Return R
        End Get
    End Property
    Public ReadOnly Property AllowWeakBendStress As Stress
        Get 'ALLOWABLE WEAK AXIS STRESSES OF RECTANGULAR BAR
            ' Computes 1.25*Fy/Nd; Fy = 36 ksi and Nd = 2 give 22.5 ksi. Fy and Nd are each built
            ' twice here, once for the text and once for the value.
            Dim R = New Stress(Me, Html.Subscript("F", "bw"), $"Allow Weak Axis Bend: 1.25•{Fy}/{Nd}  {Html.Subscript($"{Ref.Eqn}3-25")}", , , NameOf(AllowWeakBendStress)) With {.SetDefaultValue = Stress.From.KSI(1.25 * Fy.KSI / Nd.Value)}
            Return R
        End Get
    End Property
    Public ReadOnly Property Ftg_Allow As Stress
        Get 'ALLOWABLE GROSS TENSION STRESS
            ' Computes Fy/Nd on the gross area; Fy = 36 and Nd = 2 give 18 ksi.
            Dim R = New Stress(Me, Html.Subscript("F", "tg"), $"Allow Tens on Gross Area: {Fy}/{Nd} {Html.Subscript($"{Ref.Eqn}3-1")}", , , NameOf(Ftg_Allow)) With {.SetDefaultValue = Stress.From.KSI(Fy.KSI / Nd.Value)}
            Return R
        End Get
    End Property
    Public ReadOnly Property Ftn_Allow As Stress
        Get 'ALLOWABLE NET TENSION STRESS
            ' Computes Fu/(1.2*Nd) on the net area; Fu = 58 and Nd = 2 give 58/2.4 = 24.17 ksi.
            Dim R = New Stress(Me, Html.Subscript("F", "tn"), $"Allow Tens on Net Area: {Fu}/(1.2•{Nd}) {Html.Subscript($"{Ref.Eqn}3-2")}", , , NameOf(Ftn_Allow)) With {.SetDefaultValue = Stress.From.KSI(Fu.KSI / (1.2 * Nd.Value))}
            Return R
        End Get
    End Property

#Region "Rectangle Specific Methods"

    ''' <summary>
    ''' Moves only the center; the sides and Angle_Deg are unchanged.
    ''' </summary>
    Public Sub Shift(Shift_X As Double, Shift_Y As Double)
        Xc += Shift_X
        Yc += Shift_Y
    End Sub
    Public Sub Rotate(Pt_Center As Point2D, _Angle_Deg As Double)
        Dim Temp_Pt As New Point2D(Xc, Yc)
        ' Only the center point is turned about Pt_Center; Angle_Deg itself is left as it is.
        Rotate_Pt2D(Temp_Pt, Pt_Center, _Angle_Deg) 'Rotate Center Point about Point_Center
        Xc = Temp_Pt.X
        Yc = Temp_Pt.Y
        ' Old_Dx is kept because Dx is overwritten before Dy is computed. The sides become the
        ' projections Dx*cos + Dy*sin and Dx*sin + Dy*cos of the current sides.
        Dim Old_Dx As Double = Dx
        Dx = Dx * Cos(_Angle_Deg, True) + Dy * Sin(_Angle_Deg, True)
        Dy = Old_Dx * Sin(_Angle_Deg, True) + Dy * Cos(_Angle_Deg, True)
    End Sub
    Public Function Corner_Pts() As List(Of Point2D) 'MUST return all 4 points for Check_Adjacent_X to work
        ' Corners are listed top-left, top-right, bottom-left, bottom-right before rotation. They
        ' are then turned by Angle_Deg about the center, so the X/Y extent methods see the rotated
        ' outline.
        Dim Temp_List As New List(Of Point2D) From {
        New Point2D(Xc - Dx / 2, Yc + Dy / 2), New Point2D(Xc + Dx / 2, Yc + Dy / 2), New Point2D(Xc - Dx / 2, Yc - Dy / 2), New Point2D(Xc + Dx / 2, Yc - Dy / 2)
        }
        Rotate_Pt2D_List(Temp_List, New Point2D(Xc, Yc), Angle_Deg)
        Return Temp_List
    End Function
    Public Function X_Max() As Double
        ' Each extent method rebuilds all four rotated corners and takes the largest or smallest
        ' coordinate. Nothing is cached, so every call rotates the corners again.
        Dim Temp_Lst As New List(Of Double)
        Dim Pt_List = Corner_Pts()
        For i = 0 To Pt_List.Count - 1
            Temp_Lst.Add(Pt_List(i).X)
        Next
        Return Temp_Lst.Max
    End Function
    Public Function X_Min() As Double
        Dim Temp_Lst As New List(Of Double)
        Dim Pt_List = Corner_Pts()
        For i = 0 To Pt_List.Count - 1
            Temp_Lst.Add(Pt_List(i).X)
        Next
        Return Temp_Lst.Min
    End Function
    Public Function Y_Max() As Double
        Dim Temp_Lst As New List(Of Double)
        Dim Pt_List = Corner_Pts()
        For i = 0 To Pt_List.Count - 1
            Temp_Lst.Add(Pt_List(i).Y)
        Next
        Return Temp_Lst.Max
    End Function
    Public Function Y_Min() As Double
        Dim Temp_Lst As New List(Of Double)
        Dim Pt_List = Corner_Pts()
        For i = 0 To Pt_List.Count - 1
            Temp_Lst.Add(Pt_List(i).Y)
        Next
        Return Temp_Lst.Min
    End Function
    Public Function Check_Adjacent_X(NewRect As ClsRectangle) As ClsRectangle_Collection
        Dim ReturnList As New ClsRectangle_Collection
        ' NewRect counts as adjacent when its left edge meets this right edge, or its right edge
        ' meets this left edge, within 0.01. When neither holds, the empty collection is returned.
        Dim Adjacent_Right As Boolean = IsMatch(X_Max(), NewRect.X_Min, 0.01)
        Dim Adjacent_Left As Boolean = IsMatch(X_Min(), NewRect.X_Max, 0.01)
        If Adjacent_Right Or Adjacent_Left Then
            ' The branches are tested in order and only the first match builds pieces. If the
            ' rectangles only touch at a top or bottom edge, or do not overlap vertically, the
            ' list stays empty. Merged pieces are clones of Me widened by NewRect.Dx, with the
            ' center moved half that width toward NewRect.
            If NewRect.Y_Min >= Y_Max() Then 'Separate Rectangles
            ElseIf NewRect.Y_Max <= Y_Min Then 'Separate Rectangles
            ElseIf NewRect.Y_Min < Y_Max And NewRect.Y_Max > Y_Max And NewRect.Y_Min > Y_Min Then 'Split THIS into 2 new sections
                'Rect 1 of _THIS_ EXCEPT TRIM Length of Rect1 to Y_Min of Adjacent
                Dim NewRect1 As ClsRectangle = Me.Clone
                ' This branch handles NewRect overlapping this top edge. Example: this spans X
                ' 0..2, Y 0..10 and NewRect spans X 2..5, Y 4..14. The pieces are this below Y 4
                ' (Dy 4, Yc 2), a merged band X 0..5 from Y 4 to 10 (Dx 5, Xc 2.5, Dy 6, Yc 7),
                ' and NewRect above Y 10 (Dy 4, Yc 12).
                NewRect1.Dy = NewRect.Y_Min - Y_Min()
                NewRect1.Yc = (Y_Min() + NewRect.Y_Min) * 0.5
                ReturnList.Add(NewRect1)
                'Rect 2 of _THIS_ widened by Adjacent FROM Y_Min of Adjacent to Y_Max
                Dim NewRect2 = Me.Clone
                NewRect2.Dx += NewRect.Dx
                NewRect2.Xc = If(Adjacent_Right, Xc + NewRect.Dx / 2, Xc - NewRect.Dx / 2)
                NewRect2.Dy = Y_Max() - NewRect.Y_Min()
                NewRect2.Yc = (Y_Max() + NewRect.Y_Min) * 0.5
                ReturnList.Add(NewRect2)
                'AND SPLIT Adjacent into 1 NEW Section
                Dim NewRect3 As ClsRectangle = NewRect.Clone
                NewRect3.Dy = NewRect.Y_Max - Y_Max()
                NewRect3.Yc = (Y_Max() + NewRect.Y_Max) * 0.5
                ReturnList.Add(NewRect3)
            ElseIf NewRect.Y_Min < Y_Max() And NewRect.Y_Max > Y_Max() And IsMatch(NewRect.Y_Min, Y_Min(), 0.01) Then 'Collinear & PARTIALLY Adjacent - adjust This and 2nd new Rectangle to fill in space between the 2.
                ' Here the bottoms match within 0.01 and NewRect is taller. The previous branch
                ' already took any NewRect whose bottom is strictly higher. This is widened to
                ' both outer edges at its own height, centered between them, and NewRect keeps
                ' only its part above this top.
                Dim NewRect1 As ClsRectangle = Me.Clone
                NewRect1.Dx += NewRect.Dx
                NewRect1.Xc = If(Adjacent_Right, (X_Min() + NewRect.X_Max) * 0.5, (X_Max() + NewRect.X_Min()) * 0.5)
                ReturnList.Add(NewRect1)
                Dim NewRect2 As ClsRectangle = NewRect.Clone
                NewRect2.Dy = NewRect.Y_Max - Y_Max()
                NewRect2.Yc = (Y_Max() + NewRect.Y_Max) * 0.5
                ReturnList.Add(NewRect2)
            ElseIf NewRect.Y_Min < Y_Max() And NewRect.Y_Min >= Y_Min() And NewRect.Y_Max <= Y_Max() Then
                'SPLIT _THIS_ INTO 2-3 Sections - 2 will be dy=_Rect.dy()
                If NewRect.Y_Max() < Y_Max() Then 'Create New Rectangle 1
                    ' NewRect lies within this vertical range. This keeps an upper and a lower
                    ' remainder only where they have height, and the band at NewRect's height
                    ' becomes the merged piece, so one to three pieces result.
                    Dim NewRect1 As ClsRectangle = Me.Clone
                    NewRect1.Dy = Y_Max() - NewRect.Y_Max()
                    NewRect1.Yc = (Y_Max() + NewRect.Y_Max()) * 0.5
                    ReturnList.Add(NewRect1)
                End If
                If NewRect.Y_Min() > Y_Min() Then 'Create New Rectangle 2
                    Dim NewRect2 As ClsRectangle = Me.Clone
                    NewRect2.Dy = NewRect.Y_Min - Y_Min()
                    NewRect2.Yc = (NewRect.Y_Min() + Y_Min()) * 0.5
                    ReturnList.Add(NewRect2)
                End If
                Dim NewRect3 As ClsRectangle = Me.Clone  'Create New Rectangle 3
                NewRect3.Dx += NewRect.Dx
                NewRect3.Xc = If(Adjacent_Right, Xc + NewRect.Dx / 2, Xc - NewRect.Dx / 2)
                NewRect3.Dy = NewRect.Dy
                NewRect3.Yc = (NewRect.Y_Max() + NewRect.Y_Min()) * 0.5
                ReturnList.Add(NewRect3)
            ElseIf NewRect.Y_Min() < Y_Min() And NewRect.Y_Max() > Y_Max() Then 'SPLIT ADJACENT Into 3 SECTIONS. FUll WIDTH OF THIS Section by Rect.Dx
                ' NewRect reaches both above and below this. NewRect keeps its parts above and
                ' below, and this is widened over its full height.
                Dim NewRect1 As ClsRectangle = NewRect.Clone
                NewRect1.Dy = NewRect.Y_Max - Y_Max()
                NewRect1.Yc = (NewRect.Y_Max + Y_Max) * 0.5
                ReturnList.Add(NewRect1)
                Dim NewRect2 As ClsRectangle = NewRect.Clone
                NewRect2.Dy = Y_Min() - NewRect.Y_Min()
                NewRect2.Yc = (Y_Min() + NewRect.Y_Min) * 0.5
                ReturnList.Add(NewRect2)
                Dim NewRect3 As ClsRectangle = Me.Clone
                NewRect3.Dx += NewRect.Dx
                NewRect3.Xc = If(Adjacent_Right, Xc + NewRect.Dx / 2, Xc - NewRect.Dx / 2)
                ReturnList.Add(NewRect3)
            ElseIf NewRect.Y_Max > Y_Min And NewRect.Y_Min < Y_Min Then 'SPLIT Adjacent AND THIS INTO 3 SECTIONS
                If NewRect.Y_Max() < Y_Max() Then 'Create New Rectangle 1
                    ' NewRect overlaps this bottom edge, and its top is at or below this top
                    ' because the previous branch took taller ones. This keeps the part above
                    ' NewRect's top if there is one, the merged band runs from this bottom to
                    ' NewRect's top, and NewRect keeps its part below this.
                    Dim NewRect1 As ClsRectangle = Me.Clone
                    NewRect1.Dy = Y_Max() - NewRect.Y_Max
                    NewRect1.Yc = (Y_Max() + NewRect.Y_Max()) * 0.5
                    ReturnList.Add(NewRect1)
                End If
                Dim NewRect2 = Me.Clone
                NewRect2.Dx += NewRect.Dx
                NewRect2.Xc = If(Adjacent_Right, Xc + NewRect.Dx / 2, Xc - NewRect.Dx / 2)
                NewRect2.Dy = NewRect.Y_Max - Y_Min()
                NewRect2.Yc = (NewRect.Y_Max() + Y_Min()) * 0.5
                ReturnList.Add(NewRect2)
                Dim NewRect3 As ClsRectangle = NewRect.Clone
                NewRect3.Dy = Y_Min() - NewRect.Y_Min()
                NewRect3.Yc = (Y_Min() + NewRect.Y_Min) * 0.5
                ReturnList.Add(NewRect3)
            End If
        End If
        Return ReturnList
    End Function
#Region "FileIO"
    Sub FileIO(prefix As String) Implements IFileIO.FileIO
        ' Each key is prefix plus the field name, in English units.
        LineIO(prefix & "Desc", Desc, "")
        ' Only the raw backing fields go through LineIO. The quantity objects are rebuilt from
        ' these fields on every access, so they need no keys of their own.
        LineIO(prefix & "Dx", Dx, 0)
        LineIO(prefix & "Dy", Dy, 0)
        LineIO(prefix & "Xc", Xc, 0)
        LineIO(prefix & "Yc", Yc, 0)
        LineIO(prefix & "Angle_Deg", Angle_Deg, 0)
        LineIO(prefix & "Lb", LbValue, 0)
        LineIO(prefix & "Fy", FyValue, 0)
        LineIO(prefix & "Fu", FuValue, 0)
        LineIO(prefix & "E", EValue, 0)
        LineIO(prefix & "Nd", NdValue, 0)
    End Sub
#End Region
#End Region
#Region "Transformations"
    Public Sub Mirror_About_Yaxis()
        ' The center and Angle_Deg are negated; Dx and Dy stay as they are.
        Xc = -1 * Xc
        ' Negating the angle together with the center makes Corner_Pts produce the mirror image of
        ' the rotated outline across the Y axis.
        Angle_Deg = -1 * Angle_Deg
    End Sub

#End Region
End Class
