Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' Collection of Custom Rectangles
''' </summary>
<Serializable()>
Public Class StiffenerCustomCol
    Inherits WPFNotificationsCollectionBase(Of StiffenerCustom)
    Implements IUserInputs

    ''' <summary>
    ''' Starts with one default rectangle, so a new collection is never empty.
    ''' </summary>
    Sub New()
        Defaults()
    End Sub

    ''' <summary>
    ''' Constructor which builds the collection from a rectangle collection.
    ''' </summary>
    ''' <param name="_EnableEdit">Whether to Enable the Editing of the Elements or not.</param>
    ''' <param name="_RectangleCol">Rectangle Collection to build the initial values</param>
    ''' <remarks></remarks>
    Sub New(_EnableEdit As Boolean, _RectangleCol As ClsRectangle_Collection)
        ' The rectangles are loaded first so that setting EnableEdit next reaches every new entry.
        ' This constructor adds no default rectangle, so an empty input gives an empty collection.
        RectangleCol = _RectangleCol
        EnableEdit = _EnableEdit
    End Sub

    Private Sub Defaults()
        ' Arguments are Description, Dx, Dy, Xc, Yc; here Xc 1.5 is half of Dx 3.
        Add(New StiffenerCustom("Rectangle", 3, 0.5, 1.5, 0))
        DisableValidation = False
    End Sub

    Private _EnableEdit As Boolean = True

    ''' <summary>
    ''' Sets the enabled properties to the same value as the rectangle collection
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Property EnableEdit As Boolean
        Get
            Return _EnableEdit
        End Get
        Set(value As Boolean)
            _EnableEdit = value
            ' Only entries present now are updated; entries added afterwards keep their own
            ' setting.
            For Each StiffCustEntry As StiffenerCustom In Me
                StiffCustEntry.EnableEdit = value 'This will be true or false.
            Next
        End Set
    End Property

    Public Sub Entities2D(ByRef vpd As devDept.Eyeshot.Control.Design)
        ' Nothing is drawn when the viewport has no layers. The "Default" layer is built before
        ' any entity is added to it.
        If vpd.Layers.HasItems = False Then Exit Sub
        BuildLayers(vpd, {"Default"})
        Try
            For Each Item As StiffenerCustom In Me
                vpd.Entities.Add(Item.Entity2D, "Default")
            Next
            vpd.Invalidate()
        Catch ex As Exception
            ' Errors are shown only to master users; for everyone else they are swallowed.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                ValretroBox.Show(ex.Message, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        End Try
    End Sub
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' Held for the whole run so that notifications raised below cannot re-enter Validate; both
        ' exit paths reset it.
        DisableValidation = True
        ClearErrorsAll()
        If ZalsaDex.Validation.ValidationGlobal Then
            DisableValidation = False
            Exit Sub
        Else
            'First Scope the rectangles out:
            If NoElementsOnYaxis Then
                AddError("NoElementsOnYaxis", "At least one element needs to have an Xll value of 0.", "")
            End If
            'Finally notify other classes of model updated.
            RaiseModelUpdated()
            RaisePropertyChanged("SaveEnabled")
            RaisePropertyChanged("SaveToolTips")
            DisableValidation = False
        End If
    End Sub

    ''' <summary>
    ''' Information to output.
    ''' </summary>
    ''' <param name="TOClevel">Top Level Table of Contents item</param>
    ''' <param name="Description">Description</param>
    ''' <value>Output Generated </value>
    ''' <returns>Returns a table of the rectangles</returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property InputEcho(TOClevel As Integer, Description As String) As ClsOutput_Collection
        Get
            Dim ClsTDStiffCustCol As New Reports.Add.ClsTableData(Me, TOClevel, "", Nothing, "", False, True, True)
            With ClsTDStiffCustCol
                ' Every column is projected from the same enumeration, so row i in each column is
                ' the same rectangle.
                .Cols.AddStrings(Me.Select(Function(x) x.Description), "Description", "", System.Windows.HorizontalAlignment.Center)
                .Cols.AddDouble("Dx", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Dx))
                .Cols.AddDouble("Dy", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Dy))
                .Cols.AddDouble("Xc", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Xc))
                .Cols.AddDouble("Xll", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Xll))
                .Cols.AddDouble("Yc", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Yc))
                .Cols.AddDouble("Yll", "", PublicUnits.Unit.Length.In_mm, Me.Select(Function(x) x.Yll))
            End With
            Return ClsTDStiffCustCol.Output(Nothing, True)
        End Get
    End Property

    ''' <summary>
    ''' Whether there is an X of 0 in the elements.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NoElementsOnYaxis As Boolean
        Get
            ' An empty collection has no element at zero, so it reports True and fails validation.
            Return Not Me.Any(Function(StiffEntry As StiffenerCustom) StiffEntry.Xll.IsZero(0.0001))
        End Get
    End Property

    ''' <summary>
    ''' Retrieve/Set the Rectangle Collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RectangleCol As ClsRectangle_Collection
        Get
            ' Returns a fresh copy on each call, carrying only Description, Dx, Dy, Xc and Yc.
            ' Edits to the copy do not reach this collection.
            Dim Rtn As New ClsRectangle_Collection
            Rtn.AddRange((Me.Select(Function(Rect) New ClsRectangle(Rect.Description, Rect.Dx, Rect.Dy, Rect.Xc, Rect.Yc))))
            Return Rtn
        End Get
        Set(value As ClsRectangle_Collection)
            ' Replaces every entry. An empty value leaves the collection empty, and Nothing throws
            ' in For Each.
            Clear()
            For Each Rectan As ClsRectangle In value
                Add(New StiffenerCustom(Rectan.Desc, Rectan.Dx, Rectan.Dy, Rectan.Xc, Rectan.Yc))
            Next
        End Set
    End Property

    ''' <summary>
    ''' Button Text to show.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ButtonText() As String
        Get
            Return If(Count = 0,
                      "Click to Enter",
                      $"{Count} Elements")
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes the custom rectangle data, keyed by the given prefix.
    ''' </summary>
    ''' <param name="Prefix"></param>
    ''' <remarks></remarks>
    Public Sub FileIO(Prefix As String)
        ' Any mode other than "WRITE" reads. The count is written first so that a read knows how
        ' many rectangles follow.
        If ReadOrWrite = "WRITE" Then
            Dim Count_Local As Integer = Count
            Call LineIO($"{Prefix}Custom_Rectangle_Count", Count_Local, 0)
            If Count > 0 Then
                For i = 0 To Count - 1
                    FileIORectangle(Prefix, i, Item(i))
                Next
            End If
        Else
            Dim RectangleCount As Integer
            Call LineIO($"{Prefix}Custom_Rectangle_Count", RectangleCount, 0)
            ' A missing or zero count loads the single default rectangle instead of an empty set.
            If RectangleCount > 0 Then
                Clear()
                For i = 0 To RectangleCount - 1
                    Dim StiffCustom As New StiffenerCustom
                    FileIORectangle(Prefix, i, StiffCustom)
                    Add(StiffCustom)
                Next
            Else
                Clear()
                Defaults()
            End If
        End If
    End Sub
    Private Sub FileIORectangle(Prefix As String,
                                RectangleIndex As Integer,
                                ByRef StiffCustom As StiffenerCustom)
        ' For prefix "A" and index 2 the keys become "ACustom_Rectangle_2_Dx" and so on; read and
        ' write build the same keys.
        Dim RectangleBase As String = $"{Prefix}Custom_Rectangle_{RectangleIndex}_"
        ' Validation on the entry is switched off before its fields are handled one at a time.
        StiffCustom.GlobalDisableValidation(True)
        ' Only these five values are stored per rectangle.
        Call LineIO($"{RectangleBase}Description", StiffCustom.Description, "")
        Call LineIO($"{RectangleBase}Dx", StiffCustom.Dx, 0)
        Call LineIO($"{RectangleBase}Dy", StiffCustom.Dy, 0)
        Call LineIO($"{RectangleBase}Xc", StiffCustom.Xc, 0)
        Call LineIO($"{RectangleBase}Yc", StiffCustom.Yc, 0)
        StiffCustom.GlobalDisableValidation(False)
    End Sub

End Class
