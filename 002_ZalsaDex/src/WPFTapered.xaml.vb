' Dialog window that splits the span between a top and bottom elevation into a chosen number of
' elements and lists each element's elevation and OD. A caller may preload values with SetAll,
' then calls LaunchForm, which hands back references to the form's two result lists and shows the
' window modally. Loading fills default text, and every edit of a text box or the match option
' reruns Update_dgv, which refills those same lists and rebinds the grid. Save sets Saved and
' closes, while Cancel empties the lists before closing, so the caller reads empty results.
Imports System.ComponentModel
Imports System.Windows

Public Class WPFTapered
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Guards Update_dgv while Loaded writes default text, since each write fires a TextChanged
    ''' handler; it is cleared once the defaults are in place.
    ''' </summary>
    Dim IsLoading As Boolean = True
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub


    Private Property Form_Title As String
    Private Property Form_Desc As String
    Private Property OD_Top As Double
    Private Property OD_Bot As Double
    Private Property El_Top As Double
    Private Property El_Bot As Double
    Private Property Num_Elements As Integer
    Private Property List_El As New List(Of Object)
    Private Property List_OD As New List(Of Object)

    Private Property ListElementsValue As New List(Of Elements)
    ''' <summary>
    ''' The setter raises PropertyChanged, but Update_dgv only changes this list in place, so the
    ''' grid is refreshed by rebinding instead.
    ''' </summary>
    Private Property ListElements As List(Of Elements)
        Get
            Return ListElementsValue
        End Get
        Set(ByVal value As List(Of Elements))
            ListElementsValue = value
            NotifyPropertyChanged("ListElements")
        End Set
    End Property

    ''' <summary>
    ''' Set only by the Save button, so callers can check it after LaunchForm returns to tell Save
    ''' from Cancel or closing the window.
    ''' </summary>
    Property Saved As Boolean


    Public Sub SetAll(_Form_Title As String, _Form_Desc As String, _OD_Top As Double,
                      _OD_Bot As Double, _El_Top As Double, _El_Bot As Double,
                      _Num_Elements As Integer, _List_El As List(Of Object), _List_OD As List(Of Object))
        Form_Title = _Form_Title
        Form_Desc = _Form_Desc
        OD_Top = _OD_Top
        OD_Bot = _OD_Bot
        El_Top = _El_Top
        El_Bot = _El_Bot
        Num_Elements = _Num_Elements
        ' Replacing the lists with the caller's instances means later recomputes clear and refill
        ' the caller's own lists.
        List_El = _List_El
        List_OD = _List_OD
    End Sub

    Public Sub LaunchForm(ByVal _Form_Title As String, ByVal _Form_Desc As String, ByRef _List_El As List(Of Object), ByRef _List_OD As List(Of Object))
        Form_Title = _Form_Title
        Form_Desc = _Form_Desc
        ' ByRef assignment points the caller's variables at this form's lists, which Update_dgv
        ' refills in place while the dialog runs, so the results are visible once ShowDialog
        ' returns.
        _List_El = List_El
        _List_OD = List_OD
        ShowDialog()
    End Sub

    Private Sub WPFTapered_Loaded(sender As Object, e As RoutedEventArgs)
        IsLoading = True

        ' Setting this while IsLoading is True fires the Checked handler, but Update_dgv ignores
        ' it.
        optMatchTop.IsChecked = True

        Title = Form_Title
        LblDesc.Text = Form_Desc

        LblUnitElTop.Text = PublicUnits.Unit.Length.Ft_m_3places.Units()
        LblUnitElBot.Text = PublicUnits.Unit.Length.Ft_m_3places.Units()
        LblUnitODTop.Text = PublicUnits.Unit.Length.Ft_m_3places.Units()
        LblUnitODBot.Text = PublicUnits.Unit.Length.Ft_m_3places.Units()
        Dim Units As String = PublicUnits.Unit.Length.Ft_m_3places.UnitParenthesis()

        ' Val of blank or non-numeric text is zero, so an empty count field defaults to 10
        ' elements.
        If Val(TxtNumElem.Text).IsZero Then TxtNumElem.Text = 10

        Dim ElTop As Double
        Dim ODTop As Double
        Dim ODBot As Double
        ' Defaults differ by unit system and are only written into boxes that are still empty, so
        ' values already present are kept.
        If UnitsGlobal = "ENGLISH" Then
            ElTop = 100
            ODTop = 3
            ODBot = 6
        Else
            ElTop = 98.42519685039369
            ODTop = 3.280839895013123
            ODBot = 9.84251968503937
        End If
        If TxtElTop.Text = "" Then TxtElTop.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(ElTop)
        If TxtElBot.Text = "" Then TxtElBot.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(0)
        If TxtODTop.Text = "" Then TxtODTop.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(ODTop)
        If TxtODBot.Text = "" Then TxtODBot.Text = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(ODBot)

        IsLoading = False
        ' One explicit recompute after the defaults, because the TextChanged calls made during
        ' loading were skipped.
        Update_dgv()

        TxtElTop.Focus()
        TxtElTop.Select(0, TxtElTop.Text.Length)
    End Sub

    Private Sub Update_dgv()
        If Not IsLoading Then

            El_Top = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtElTop.Text)
            El_Bot = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtElBot.Text)
            OD_Top = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtODTop.Text)
            OD_Bot = PublicUnits.Unit.Length.Ft_m_3places.GetValFromForm(TxtODBot.Text)
            ' Val returns a Double, so a fractional count is converted to Integer on assignment,
            ' and zero or unparsable text leaves the grid unchanged.
            Num_Elements = Val(TxtNumElem.Text)
            If Num_Elements = 0 Then Exit Sub

            ' A zero top elevation or either OD stops the recompute, leaving the previous lists
            ' and grid as they were; a zero bottom elevation is allowed.
            If El_Top.IsZero Then Exit Sub
            If OD_Top.IsZero Then Exit Sub
            If OD_Bot.IsZero Then Exit Sub

            ' Reached only for negative counts; writing the corrected text fires
            ' TxtNumElem_TextChanged, which reruns this method with a count of 1.
            If Num_Elements < 1 Then
                'We need At least 1 element
                Num_Elements = 1
                TxtNumElem.Text = Num_Elements.ToString
            End If

            Dim Delta_Elev As Double
            Dim Delta_OD As Double
            List_El.Clear()
            List_OD.Clear()

            ' Example: top 100, bottom 0 and 10 elements give Delta_Elev 10 and elevations 100,
            ' 90, ... 10, so the bottom elevation itself is never listed.
            Delta_Elev = (El_Top - El_Bot) / Num_Elements
            Delta_OD = (OD_Bot - OD_Top) / Num_Elements

            For i As Integer = 0 To Num_Elements - 1

                Dim Elev As Double = El_Top - Delta_Elev * i
                Dim OD As Double

                If optMatchTop.IsChecked Then
                    OD = Interpolate_LinLin(El_Top, Elev, El_Bot, OD_Top, OD_Bot, True)
                Else
                    ' Match-bottom mode shifts both OD end values by Delta_OD. For OD 3 to 6 over
                    ' 10 elements that is 0.3, so the interpolation runs between 3.3 and 6.3.
                    OD = Interpolate_LinLin(El_Top, Elev, El_Bot, OD_Top + Delta_OD, OD_Bot + Delta_OD, True)
                End If

                List_El.Add(Elev)
                List_OD.Add(OD)

            Next

            ListElements.Clear()
            For i As Integer = 0 To List_El.Count - 1
                Dim _elements As Elements = New Elements()
                ' Grid rows hold the values as formatted by SendStrToForm, while List_El and
                ' List_OD keep the unformatted numbers.
                _elements.Elev = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(List_El(i))
                _elements.OD = PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(List_OD(i))

                ListElements.Add(_elements)
            Next

            ' Clearing ItemsSource first forces the grid to re-read the same list instance, which
            ' raises no change notifications of its own.
            DgvElements.ItemsSource = Nothing
            DgvElements.ItemsSource = ListElements
        End If
    End Sub

    Private Sub TxtElTop_TextChanged(sender As Object, e As EventArgs) Handles TxtElTop.TextChanged
        Update_dgv()
    End Sub

    Private Sub TxtElBot_TextChanged(sender As Object, e As EventArgs) Handles TxtElBot.TextChanged
        Update_dgv()

    End Sub

    Private Sub TxtODBot_TextChanged(sender As Object, e As EventArgs) Handles TxtODBot.TextChanged
        Update_dgv()

    End Sub

    Private Sub TxtODTop_TextChanged(sender As Object, e As EventArgs) Handles TxtODTop.TextChanged
        Update_dgv()

    End Sub

    Private Sub TxtNumElem_TextChanged(sender As Object, e As EventArgs) Handles TxtNumElem.TextChanged
        Update_dgv()

    End Sub

    ''' <summary>
    ''' Only Checked events are handled; switching options checks the other button, so one handler
    ''' runs per switch.
    ''' </summary>
    Private Sub OptMatchBot_CheckedChanged(sender As Object, e As EventArgs) Handles optMatchBot.Checked
        Update_dgv()

    End Sub

    Private Sub OptMatchTop_CheckedChanged(sender As Object, e As EventArgs) Handles optMatchTop.Checked
        Update_dgv()

    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        Saved = True
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Emptying the shared lists tells the caller that nothing was accepted.
        List_El.Clear()
        List_OD.Clear()
        Close()
    End Sub

    Public Class Elements
        Public Property Elev As Double
        Public Property OD As Double
    End Class
End Class
