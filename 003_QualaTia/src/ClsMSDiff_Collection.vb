Option Explicit On
Option Infer On
Option Strict On


Imports ZalsaDex


''' <summary>VARIABLES CREATED TO TRACK DIFFERENCES BETWEEN QUALATIA AND MECASTACK VARIABLES.</summary>
<Serializable()> Public Class ClsMSDiff_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsMSDiff)
    Implements IUserInputs

#Region "Methods"
    Public Overloads Sub Add(Description As String, Val_ML As Object, Val_MS As Object, Unit As ClsUnit, Use_MS_Vals As Boolean, Use_ML_Vals As Boolean, MS_Var As String, ValretroStackChangeAllowed As Boolean)

        MyBase.Add(New ClsMSDiff(Description, Val_ML, Val_MS, Unit, Use_MS_Vals, Use_ML_Vals, MS_Var, ValretroStackChangeAllowed))
    End Sub

    Public Overloads Sub Add(Description As String,
                   unit As ClsUnit,
                   ValretroStackVar As String,
                   Optional ValretroStackChangeAllowed As Boolean = True)

        ' Both values start at zero and neither source is selected.
        MyBase.Add(New ClsMSDiff(Description, 0, 0, unit, False, False, ValretroStackVar, ValretroStackChangeAllowed))
    End Sub

    Public Sub Update_MS_File(ValretroStackFile As String)


        Dim UpdateIO As New ValretroFileIO.ClsFileFindReplace_Collection

        ' Only entries not set to keep the ValretroStack value, and whose ValretroStack value may be
        ' changed, are written back, each as its QualaTia value under its ValretroStack variable name.
        For Each MS_Diff In Me.Where(Function(MS_Diff1) Not MS_Diff1.UseValretroStack AndAlso MS_Diff1.ValretroStackChangeAllowed)
            UpdateIO.Add(MS_Diff.ValretroStack_Variable, MS_Diff.QualaTia)
        Next

        ' With nothing to write, the ValretroStack file is left untouched.
        If UpdateIO.HasItems Then
            UpdateIO.UpdateFileIO(ValretroStackFile)
        End If
    End Sub

    Public Sub UpdateMSDiff(ValretroStackVar As String, QualaTia_Value As Double, ValretroStack_Value As Double)

        For Each MS_Diff As ClsMSDiff In Me
            ' Only the first entry with this variable name is updated; an unknown name changes
            ' nothing.
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then
                ' Both values are stored in form format through the entry's own unit.
                MS_Diff.ValretroStack = MS_Diff.UnitType.SendStrToForm(ValretroStack_Value)
                MS_Diff.QualaTia = MS_Diff.UnitType.SendStrToForm(QualaTia_Value)
                Exit For
            End If
        Next

    End Sub
    Public Function GetQualaTiaValue(ValretroStackVar As String) As Object
        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then
                ' Reading this value also clears UseValretroStack, so a later Update_MS_File writes
                ' this entry into the ValretroStack file.
                Dim Val As Double = MS_Diff.UnitType.GetValFromForm(MS_Diff.QualaTia)

                'RETURN QUALATIA VALUE TO MECASTACK AND UPDATE TO OVERWRITE VALUE IN QUALATIA
                MS_Diff.UseValretroStack.Value = False

                Return Val
            End If
        Next
        ' An unknown variable returns an Integer 0 rather than Nothing, so callers cannot tell it
        ' from a stored zero; the other lookups do the same.
        Return 0
    End Function

    Public Function GetValretroStackValue(ValretroStackVar As String) As Object
        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then
                Dim Val As Double = MS_Diff.UnitType.GetValFromForm(MS_Diff.ValretroStack)
                Return Val
            End If
        Next
        Return 0
    End Function

    Public Function GetUseValretroStackValue(ValretroStackVar As String) As Object
        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then
                Return MS_Diff.UseValretroStack.Value
            End If
        Next
        Return 0
    End Function

    Public Function GetUseQualaTiaValue(ValretroStackVar As String) As Object
        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then
                ' When ValretroStack may not be changed, this reports False whatever UseQualaTia holds.
                If MS_Diff.ValretroStackChangeAllowed Then Return MS_Diff.UseQualaTia.Value Else Return False
            End If
        Next
        Return 0
    End Function


    Public Function IsValretroStackChanged() As Boolean

        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.UseQualaTia Then Return True
        Next

        Return False

    End Function
    ''' <summary>RETURN MECASTACK CLS_MS_DIFF CLASS FOR MECAUSTACKVAR STRING</summary>
    Public Function FindMSDiff(ValretroStackVar As String) As ClsMSDiff
        For Each MS_Diff As ClsMSDiff In Me
            If MS_Diff.ValretroStack_Variable = ValretroStackVar Then Return MS_Diff
        Next
        Return Nothing
    End Function

#End Region

    ''' <summary>NUMBER OF VALUE CONFLICTS BETWEEN QUALATIA AND MECASTACK</summary>
    Public ReadOnly Property Conflicts As Integer
        Get
            Conflicts = 0
            For Each clsMSDiff1 As ClsMSDiff In Me
                If clsMSDiff1.ValretroStack <> clsMSDiff1.QualaTia Then Conflicts += 1
            Next
        End Get
    End Property
End Class
