' Lets the user edit the reinforcement settings of a breach: whether it is reinforced, which
' vertical and circumferential stiffeners are used, and their distances around the opening.
' LaunchForm clones the breach, shows this window modally, and copies the edited fields back only
' if Save closed it. Each radio or text change calls Update_Form, which writes the text box values
' into the clone and redraws the 3D view from it. FormLoading stops those updates while the load
' handler fills the controls, because filling them raises the same change events.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Runtime.Remoting.Messaging
Imports MathNet.Numerics.Optimization
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports Ookii.Dialogs.Wpf
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports ZalsaDex.PublicDims

Public Class WPFBreachReinf
    Private Property Breach As ClsBreach
    ''' <summary>
    ''' True only while the load handler fills the controls, so the change events this raises return
    ''' early from Update_Form instead of writing partly filled values into Breach.
    ''' </summary>
    Private Property FormLoading As Boolean
    ''' <summary>
    ''' Set only after Save passes validation; LaunchForm reads it once ShowDialog returns to decide
    ''' whether to copy edits back.
    ''' </summary>
    Private Property Saved As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'Calling Eyeshot control first call to avoid a delay on first click
        Eyeshot3D.VPDesign.CreateControl()

    End Sub

    Private Sub WPFBreachReinf_Load(sender As Object, e As EventArgs) Handles Me.Loaded
        FormLoading = True

        Dim txt As String = Unit.Length.In_mm.UnitParenthesis
        LblExAboveOpening.Text = "Distance Extended Above Opening " & txt
        LblExBelowOpening.Text = "Distance Extended Below Opening " & txt
        LblOpeningBoth.Text = "Distance from Side of Opening " & txt
        LblCircDistAbove.Text = "Distance Above Opening " & txt
        LblCircDistBelow.Text = "Distance Below Opening " & txt

        ' Breach is already set here, because LaunchForm assigns the clone before it calls
        ' ShowDialog.
        With Breach
            TxtExAboveOpening.Text = .VStiff_Ext_Above_Opening.DisplayValue
            TxtExBelowOpening.Text = .VStiff_Ext_Below_Opening.DisplayValue
            TxtOpeningBothSide.Text = .VStiff_Dist_Beside_Opening.DisplayValue
            TxtCircDistAbove.Text = .CStiff_Above_Opening.DisplayValue
            TxtCircDistBelow.Text = .CStiff_Below_Opening.DisplayValue
            RdYes.IsChecked = .IsReinf
            RdNo.IsChecked = Not .IsReinf
            gpStiffVer.Visibility = .IsReinf.ToVisibility
            gpStiffCirc.Visibility = .IsReinf.ToVisibility

            BtnVerSelection.Content = .VStiff.Description
            BtnCircSelection.Content = .CStiff.Description
        End With

        FormLoading = False

        ' The layers are set up after FormLoading is cleared, and Update_Form then performs the
        ' first draw.
        Eyeshot3D.BuildLayers(New String() {"Stack", "Stiffeners - Rings", "Breach"})
        Eyeshot3D.MoveToolBarToRight()

        Update_Form()
    End Sub

    Private Sub WPFBreachReinf_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Eyeshot3D.VPDesign.ZoomFit()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCanel.Click
        Me.Close()
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        ' The boxes are read again so that InvalidInputs checks the current values; if they are
        ' invalid the window stays open and Saved stays False.
        Update_Form()
        If Breach.InvalidInputs Then Exit Sub

        Saved = True
        Me.Close()
    End Sub

    Private Sub BtnCircSelection_Click(sender As Object, e As EventArgs) Handles BtnCircSelection.Click
        ' The summary UI is switched off only while the stiffener editor is open, and is switched
        ' back on whether or not the edit was accepted.
        Breach.CStiff.UseSummaryUI = False
        If WPFStiffener.Edit(Breach.CStiff, Nothing) Then
            BtnCircSelection.Content = Breach.CStiff.Description
            Update_Form()
        End If
        Breach.CStiff.UseSummaryUI = True
    End Sub


    Private Sub BtnVerSelection_Click(sender As Object, e As EventArgs) Handles BtnVerSelection.Click
        Breach.VStiff.UseSummaryUI = False
        If WPFStiffener.Edit(Breach.VStiff, Nothing) Then
            BtnVerSelection.Content = Breach.VStiff.Description
            Update_Form()
        End If
        Breach.VStiff.UseSummaryUI = True
    End Sub

    Private Sub Controls_Changed(sender As Object, e As EventArgs) Handles RdYes.Checked, RdNo.Checked, TxtCircDistAbove.TextChanged, TxtCircDistBelow.TextChanged, TxtExAboveOpening.TextChanged, TxtExBelowOpening.TextChanged, TxtOpeningBothSide.TextChanged
        Update_Form()
    End Sub

    Private Sub TextBox_Validation(sender As Object, e As EventArgs) Handles TxtCircDistAbove.PreviewKeyDown, TxtCircDistBelow.PreviewKeyDown, TxtExAboveOpening.PreviewKeyDown, TxtExBelowOpening.PreviewKeyDown, TxtOpeningBothSide.PreviewKeyDown
        ' Each key press in the distance boxes goes to TextBoxValidator.DoubleNoSign before the
        ' box handles it.
        TextBoxValidator.DoubleNoSign(sender, e)
    End Sub

    Public Sub LaunchForm(ByRef _Breach As ClsBreach)
        ' Edits go to a clone, so Cancel or closing the window leaves the caller's breach
        ' unchanged.
        Breach = _Breach.Clone

        Me.ShowDialog()

        ' Only these fields are copied back to the caller's breach; any other changes on the clone
        ' are discarded.
        If Saved Then
            _Breach.IsReinf = Breach.IsReinf
            _Breach.VStiff = Breach.VStiff
            _Breach.VStiff_Ext_Above_Opening = Breach.VStiff_Ext_Above_Opening
            _Breach.VStiff_Ext_Below_Opening = Breach.VStiff_Ext_Below_Opening
            _Breach.VStiff_Dist_Beside_Opening = Breach.VStiff_Dist_Beside_Opening
            _Breach.CStiff = Breach.CStiff
            _Breach.CStiff_Above_Opening = Breach.CStiff_Above_Opening
            _Breach.CStiff_Below_Opening = Breach.CStiff_Below_Opening
            _Breach.CSTiff_FullRing = Breach.CSTiff_FullRing
        End If
    End Sub

    Private Sub Update_Form()
        ' This guard keeps the load handler's control changes from triggering a write or a redraw
        ' before all fields are filled.
        If FormLoading Then Exit Sub

        gpStiffVer.Visibility = RdYes.IsChecked.ToVisibility
        gpStiffCirc.Visibility = RdYes.IsChecked.ToVisibility


        ' Each distance is written into the clone's Inches value through GetValFromForm, so the
        ' drawing below uses the clone as it was just updated.
        Breach.CStiff_Above_Opening.Inches.Value = Unit.Length.In_mm.GetValFromForm(TxtCircDistAbove.Text)
        Breach.CStiff_Below_Opening.Inches.Value = Unit.Length.In_mm.GetValFromForm(TxtCircDistBelow.Text)

        Breach.VStiff_Ext_Above_Opening.Inches.Value = Unit.Length.In_mm.GetValFromForm(TxtExAboveOpening.Text)
        Breach.VStiff_Ext_Below_Opening.Inches.Value = Unit.Length.In_mm.GetValFromForm(TxtExBelowOpening.Text)
        Breach.VStiff_Dist_Beside_Opening.Inches.Value = Unit.Length.In_mm.GetValFromForm(TxtOpeningBothSide.Text)

        Breach.IsReinf = RdYes.IsChecked

        'Draw vessel
        With Eyeshot3D.VPDesign
            ' The entities are cleared first so the view shows only the current geometry;
            ' Entities_Breach also receives the raw text of the two circumferential boxes.
            .Entities.Clear()
            .Entities.AddRange(Breach.Entities_Breach(TxtCircDistAbove.Text, TxtCircDistBelow.Text))
            .Invalidate()
            .ZoomFit()
        End With

    End Sub

End Class
