' A modal dialog that rebuilds a riser's ladder and platform collections from an entered top
' elevation, orientation and spacing. GenerateLadder creates the window and calls LaunchForm,
' which binds UserInput to an input grid and shows the window modally. Window_Loaded reads the
' ladder-type table that GetWeightAndWindArea queries. Generate clears both collections and walks
' up the riser in spacing steps. At each step it adds one caged ladder, plus a platform one step
' higher until the next step would reach the top. It then adds a full-ring platform at the top.
Imports System.Windows

Public Class WPFLadGenerate
    Private Property DtLadderTypeData As DataTable
    Private Property Form_Ladder_Col As New ClsLadder_Collection
    Private Property Form_Platform_Col As New ClsPlatform_Collection

    Private Property UserInput As New LadderAndPlatformGenerate
    Private Property Riser As ClsRiser
    ''' <summary>
    ''' The form holds the same collection objects the caller passed. Clear and Add in
    ''' BtnGenerate_Click therefore change the caller's data. Cancel closes without touching them.
    ''' The ByRef assignments after ShowDialog hand the same objects back.
    ''' </summary>
    Private Sub LaunchForm(ByRef _Lad_Col As ClsLadder_Collection, ByRef _Platform_Col As ClsPlatform_Collection, ByVal _Riser As ClsRiser)
        Riser = _Riser
        Form_Ladder_Col = _Lad_Col
        Form_Platform_Col = _Platform_Col
        DataContext = UserInput

        GridUC.Children.Add(New UCUserInput(UserInput, "Parameters", "Description", "Value", "Units", True, True, True, True, 10))

        ShowDialog()
        _Lad_Col = Form_Ladder_Col
        _Platform_Col = Form_Platform_Col

    End Sub

    Shared Sub GenerateLadder(ByRef _Lad_Col As ClsLadder_Collection, ByRef _Platform_Col As ClsPlatform_Collection, ByVal _Riser As ClsRiser)
        Dim frmFloor As New WPFLadGenerate
        frmFloor.LaunchForm(_Lad_Col, _Platform_Col, _Riser)
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try

            ' Generate depends on this table, because GetWeightAndWindArea selects from it. If
            ' loading fails, the table stays Nothing, and Generate's Catch reports the resulting
            ' error.
            DtLadderTypeData = XMLResources.GetTable(My.Resources.LadderType, "LadderTypes")
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub GetWeightAndWindArea(LadderType As String, ByRef Weight As Object, ByRef WindArea As Object)
        ' Single quotes are doubled so the value stays a valid Select string literal. Only the
        ' first matching row is used. With no match, Weight and WindArea keep whatever the caller
        ' passed in.
        Dim rowFindLadderCat() As DataRow = DtLadderTypeData.Select("LadderType= '" & _
                                                                   LadderType.Replace("'", "''") & "'")
        If rowFindLadderCat.Length > 0 Then
            Weight = rowFindLadderCat(0)("Weight").ToString
            WindArea = rowFindLadderCat(0)("Wind_Area").ToString
        End If

    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    Private Sub BtnGenerate_Click(sender As Object, e As RoutedEventArgs) Handles BtnGenerate.Click
        Try

            ' Only an explicit No cancels. Any other result clears both collections and
            ' regenerates them.
            If ValretroBox.Show("Warning, all existing ladder information will be deleted and overwritten with this generated date.  Do you want to proceed?", _
                       "Delete Existing Ladders?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.No Then
                Exit Sub
            End If
            Form_Ladder_Col.Clear()
            Form_Platform_Col.Clear()

            Dim InitElevation As Double = UserInput.Elevation
            Dim InitOrientation As Double = UserInput.Orientation
            Dim InitSpacing As Double = UserInput.Spacing

            'Allow the user to go to ht of stack minus 3.5'-0", which is the height of the top platform (54")
            Dim MaxHt As Double = ElevationHelper.StackHtGlobal - 3.5
            ' For example, with a stack height of 60, MaxHt is 56.5, so an entered elevation of 60
            ' is lowered to 56.5.
            If InitElevation > MaxHt Then
                ValretroBox.Show("The top platform can not extend above the top of the stack, and so the Top elevation has been changed to the highest Elevation allowed, which is " _
                             & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(MaxHt, True, True), "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                InitElevation = MaxHt
            End If

            Dim LadNumber As Integer = 0
            Dim St_Ang As Double
            Dim End_Ang As Double
            Dim Width As Double = 3.5

            ' For a top of 30 and a spacing of 10, the loop visits 0, 10, 20 and 30. Only 0 and 10
            ' get a platform one step higher, at 10 and 20. The ladders at 20 and 30 run to the
            ' top elevation.
            For LadElevation As Double = 0 To InitElevation Step InitSpacing

                LadNumber += 1
                Dim OD As Double = Riser.Dims.FindOD(LadElevation, 0).Feet
                ' 360/(3.14159·OD) is the number of degrees per foot of circumference, so Rng is
                ' the angle spanned by 3 feet. For OD 10 that is 11.459 × 3 = 34.38, which rounds
                ' to 34.
                Dim Rng As Double = Math.Round(3 * (360 / (3.14159 * OD)), 0)

                Dim CagedOnlyElev As Double = LadElevation
                Dim CagedOnlyRng As Double
                Dim LadOrient As Double
                ' LadType never changes, so every ladder gets the same table lookup.
                Dim LadType As String = "Caged Ladder Only"

                'If next lad will pass the top platform, then make this caged only
                If LadElevation + InitSpacing >= InitElevation Then

                    'See if we are at the top.  If is is an odd ladder, take out the orientation change since there is no platform to orient from.  Else add it.
                    If ValretroFunctions.IsNotMatch(Int(LadNumber / 2), LadNumber / 2, 0.01) Then
                        LadOrient = InitOrientation
                    Else
                        LadOrient = InitOrientation + Rng
                    End If

                    CagedOnlyRng = InitElevation
                Else
                    CagedOnlyRng = LadElevation + InitSpacing + 5
                End If


                Dim swLadder As Boolean = True
                Dim Elev As Double
                'if we just missed the ladder then we can skip adding a ladder, but if platform is to high than we need to still allow it a ladder.
                If LadElevation + InitSpacing >= InitElevation Then
                    swLadder = False
                Else
                    Elev = LadElevation + InitSpacing
                End If

                ' OD is read again at the platform's elevation, so the platform angles use the
                ' riser diameter at that height.
                OD = Riser.Dims.FindOD(Elev, 0).Feet

                Dim Platform As ClsPlatform
                If swLadder Then
                    If ValretroFunctions.IsNotMatch(Int(LadNumber / 2), LadNumber / 2, 0.01) Then
                        LadOrient = InitOrientation
                        ' The platform starts 1.25 feet of arc past the ladder. For OD 10, with
                        ' the orientation at 0, that gives St_Ang = 14 and End_Ang = 34 + 14 = 48.
                        St_Ang = InitOrientation + Math.Round(1.25 * (360 / (3.14159 * OD)), 0)
                        End_Ang = Math.Round(3 * (360 / (3.14159 * OD)), 0) + St_Ang
                        Width = 3.5

                    Else
                        LadOrient = InitOrientation + Rng
                        ' Even ladders start 1.25 feet of arc before the orientation. Adding 360
                        ' keeps the value positive until the wrap below.
                        St_Ang = InitOrientation + 360 + Math.Round(-1.25 * (360 / (3.14159 * OD)), 0)
                        End_Ang = Math.Round(3 * (360 / (3.14159 * OD)), 0) + St_Ang
                        Width = 3.5

                    End If

                    ' Both angles shift by 360 together, so the span is kept. For example, St_Ang
                    ' 364 and End_Ang 398 become 4 and 38.
                    If St_Ang > 360 Then
                        St_Ang = St_Ang - 360
                        End_Ang = End_Ang - 360
                    End If
                    Platform = New ClsPlatform With {.Elevation = Elev, .Start_Ang = St_Ang, .End_Ang = End_Ang, .Width = Width}
                    ' A temporary platform is built only to compute the weight, which is then
                    ' passed to the stored platform's constructor.
                    Dim PlatformWt As Double = Platform.Platform_Wt(0)

                    Form_Platform_Col.Add(New ClsPlatform(Elev, St_Ang, End_Ang, PlatformWt, Width, 0, False))
                End If

                Dim Weight As Double
                Dim WindArea As Double
                GetWeightAndWindArea(LadType, Weight, WindArea)
                Form_Ladder_Col.Add(New ClsLadder(CagedOnlyRng, CagedOnlyElev, LadOrient, LadType, Weight, WindArea, False))
            Next
            Dim PlatElev = InitElevation
            ' The top platform is a full 0 to 360 ring at the clamped top elevation, using the
            ' platform Width.
            Dim TopPlatform As New ClsPlatform With {.Elevation = PlatElev, .Start_Ang = 0, .End_Ang = 360, .Width = Width}
            Dim TopPlatformWt As Double = TopPlatform.Platform_Wt(0)

            Form_Platform_Col.Add(New ClsPlatform(PlatElev, 0, 360, TopPlatformWt, Width, 0, False))
            ' Closing returns control to LaunchForm after ShowDialog, which hands the rebuilt
            ' collections back to the caller.
            Close()
        Catch exp As Exception
            WPFError.ShowMessage(exp)
        End Try
    End Sub
End Class
