' Holds a stack's supports, each with a type, elevation, displacement, gap, joint and springs, and
' starts with one Fixed support at elevation 0. FileIO reads or writes the list through
' ValretroFileIO, and when LiftExtraction is on it writes only the supports inside the lift's
' elevation band. Validate applies its type-combination rules through the count helpers and
' attaches errors to every support. InputEcho turns the same fields into a report table.
Imports System.ComponentModel
Imports ZalsaDex.Reports.Add


<Serializable()>
Public Class ClsSupport_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of clsSupport)
    Implements IUserInputs
    Implements IInputEcho

#Region "Parameters"

    Public ReadOnly Property IsGuyed() As Boolean
        Get
            ' Guying belongs to the owning stack system; with no such parent the property returns
            ' False.
            Dim stack = Parents.FindParent(Of clsStackSys)(Me)
            Return If(stack?.IsGuyed(), False)
        End Get
    End Property

#End Region


#Region "New"

    Public Sub New()
        MyBase.New
        ' The default Fixed support makes a new collection match the list FileIO and Clear1 fall
        ' back to when they have no entries.
        Me.Add(New clsSupport("Fixed", 0, 1, 1, 1, 1, 1, 1))
        Layer = "Supports"
        DisableValidation = False
    End Sub

#End Region

#Region "Methods"


    Public Overrides Function Edit() As Boolean
        Return WPFUserInputDG.Edit(Me, "Stack Supports", 500, 450, True, False, Nothing)
    End Function

    Public Sub FileIO(ByVal prefix As String)

        ' Every key is built from this extended prefix, so reads only find what a write with the
        ' same caller prefix produced.
        prefix = prefix & "_Support_"

        If ValretroFileIO.ReadOrWrite = "READ" Then Clear()
        ' On a read the list was just cleared, so num starts at 0 until the Num line below
        ' supplies the stored count.
        Dim num As Integer = Me.Count

        Dim LayerInRange As New List(Of Object)

        ' With extraction on, each support gets an in-band flag and num counts the flags. Example:
        ' elevations 10, 50 and 90 with Bottom 0 and Top 60 give True, True, False and num 2.
        ' Bottom is excluded, so a support at exactly 0 is skipped.
        If LiftExtraction.Extract Then
            num = 0
            For K As Integer = 0 To Me.Count - 1
                Dim Support = Me(K)
                With Support
                    If .Elevation <= LiftExtraction.Top And .Elevation > LiftExtraction.Bottom Then
                        LayerInRange.Add(True)
                    Else
                        LayerInRange.Add(False)
                    End If
                    If LayerInRange(LayerInRange.Count - 1) Then num = num + 1
                End With
            Next
        End If

        ValretroFileIO.LineIO(prefix & "Num", num, 0)

        ' A read or a plain write handles every entry, so num True flags are appended; on a read
        ' the flag list was still empty, so these are the only flags.
        If ValretroFileIO.ReadOrWrite = "READ" Or (ValretroFileIO.ReadOrWrite = "WRITE" And LiftExtraction.Extract = False) Then
            For K As Integer = 0 To num - 1
                LayerInRange.Add(True)
            Next
        End If

        ' Idx numbers only the entries actually handled, so the example above writes keys _0_ and
        ' _1_ with no gap for the skipped support.
        Dim Idx As Integer = 0
        ' A write walks the whole list and uses the flags to skip entries; a read walks the stored
        ' count.
        For K As Integer = 0 To If(ValretroFileIO.ReadOrWrite = "WRITE", Me.Count, num) - 1

            ' On a read this fresh support receives the values; on a write it is replaced by the
            ' existing one.
            Dim Support As New clsSupport

            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                Support = Me(K)
            End If

            With Support

                If LayerInRange(K) Then
                    Dim ArrayPrefix As String = prefix & String.Format("{0}_", Idx)
                    ValretroFileIO.LineIO(ArrayPrefix & "Support", .SupportType, "Fixed")
                    ValretroFileIO.LineIO(ArrayPrefix & "Elev", .Elevation, 0)
                    .DisplacementX.Inches.LineIO(ArrayPrefix & "DisplacementX", 0)
                    .Gap.Inches.LineIO(ArrayPrefix & "Gap", 0)
                    ValretroFileIO.LineIO(ArrayPrefix & "Joint", .Joint, 0)
                    .Springs.FileIO(ArrayPrefix & "Springs_")
                    Idx += 1
                End If

            End With


            If ValretroFileIO.ReadOrWrite = "READ" Then
                ' A read support whose type is not one of these seven names is dropped without any
                ' error.
                If Support.SupportType.In("Fixed", "Guide", "Pinned", "Guide w/ Spring", "Fixed w/ Spring(s)", "Guide w/ Gap", "Guide w/ Displacement") Then Me.Add(Support)
            End If

        Next

        ' If no entries were read, or a plain write had none, the list gets one default Fixed
        ' support at elevation 0, the same as a new collection.
        If num = 0 And Not (ValretroFileIO.ReadOrWrite = "WRITE" And LiftExtraction.Extract) Then Me.Add(New clsSupport("Fixed", 0, 1, 1, 1, 1, 1, 1))


    End Sub

    Public Function FindSupportEl() As Double
        ' Gives the lowest elevation among supports whose Fy is set, or 0 when none is set or the
        ' list is empty.
        Return (From x In Me Where x.Fy.Value Select x.Elevation).DefaultIfEmpty(0).Min
    End Function

    Private Function QtyOfSupports(SupType As String) As Integer
        ' The type must match the whole string exactly, so the "w/ Gap" and "w/ Displacement"
        ' guides never count as Guide.
        Return (From support In Me Where support.SupportType = SupType).Count
    End Function

    Public Function FixedCount() As Integer
        Return QtyOfSupports("Fixed")
    End Function

    Public Function PinnedCount() As Integer
        Return QtyOfSupports("Pinned")
    End Function

    Public Function GuideCount() As Integer
        Return QtyOfSupports("Guide")
    End Function

    Public Function SpringCount() As Integer
        ' Both spring variants are counted here and nowhere else.
        Return QtyOfSupports("Fixed w/ Spring(s)") + QtyOfSupports("Guide w/ Spring")
    End Function

    Public Function SpringFixedLateral() As clsSupport
        For Each support In Me
            ' Returns the first match in list order, or Nothing.
            If support.SupportType.In("Fixed w/ Spring(s)") _
                                       AndAlso support.IsLateralSpring() Then
                Return support
            End If
        Next
        Return Nothing
    End Function

    Public Function TotalCount() As Integer
        ' The totals leave out "Guide w/ Gap" and "Guide w/ Displacement" supports.
        Return FixedCount() + PinnedCount() + GuideCount() + SpringCount()
    End Function

    Private Function IsStable() As Boolean
        ' Any one of these three types counts as a vertical restraint.
        Return Me.Any(Function(support As clsSupport) _
                                  support.SupportType.In("Fixed", "Pinned", "Fixed w/ Spring(s)"))
    End Function

    Public Overrides Sub Validate()
        If Not DisableValidation Then
            ' DisableValidation is set before errors are cleared and properties refresh, so a
            ' Validate triggered by those changes returns at once. Each exit turns it back off.
            DisableValidation = True
            ClearErrorsAll()
            ClearSubCollectionErrorsAll()
            ' In a lift analysis the errors are cleared but no rules are applied.
            If GlobalVars.IsLiftAnalysis Then
                DisableValidation = False
                Exit Sub
            End If


            ' Liner risers get their own rule set: at most one Fixed support and at least one
            ' Guide.
            If Riser() IsNot Nothing AndAlso Riser.RiserType.In("Liner ") AndAlso Riser.Include.Value Then
                ' Only 1 fixed support allowed
                If FixedCount() > 1 Then
                    For Each support In Me
                        ' Collection errors go on every support, not just the one at fault, so
                        ' each row shows the problem.
                        support.AddCollectionError("SupportType", "Can't have 2 or more fixed supports.", Severity.Error)
                    Next
                End If

                ' At least 1 guide support required
                If GuideCount() = 0 Then
                    For Each support In Me
                        support.AddCollectionError("SupportType", "Must have at least 1 guide support.", Severity.Error)
                    Next
                End If
            Else
                ' Stable
                If Not IsStable() Then
                    For Each support In Me
                        If Valretro_ApplicationInfo.IsValretroMasterUser Then
                            support.AddCollectionError("SupportType", String.Format("You must have at least 1 vertical restraint ({0}, {1}, {2}).", "Fixed", "Pinned", "Fixed w/ Spring(s)"), Severity.Error)
                        Else
                            support.AddCollectionError("SupportType", String.Format("You must have at least 1 vertical restraint ({0}, {1}).", "Fixed", "Pinned"), Severity.Error)
                        End If
                    Next
                End If

                '1 movable
                If FixedCount() + PinnedCount() > 1 Then
                    For Each support In Me
                        support.AddCollectionError("SupportType", "Can't have 2 or more vertical restraints due to thermal expansion of stack.", Severity.Error)
                    Next
                End If

                'A "hanging" support structure is one that is unguyed and has at least one movable support 
                'but has no fixed support or guide or horizontal spring to stabilize the top unguyed "tee" - for example only sliding base and no corrugation)
                If Not IsGuyed Then
                    ' Example: an unguyed stack whose only support is a single Pinned one, with no
                    ' Fixed, Guide or spring support, is flagged.
                    If FixedCount() = 0 AndAlso PinnedCount() = 1 _
                        AndAlso GuideCount() = 0 AndAlso SpringCount() = 0 Then
                        For Each support In Me
                            support.AddCollectionError("SupportType", "There is not enough support for stability.", Severity.Error)
                        Next
                    End If
                End If
            End If

            ' Raising change notifications for all properties lets bound views pick up the new
            ' errors.
            IEntryHelper.RaisePropertyChangedAll(Me)
            DisableValidation = False

        End If
    End Sub

    Public Function IsGuideGap() As Boolean
        Return Me.Any(Function(Sup As clsSupport) Sup.SupportType.In("Guide w/ Gap"))
    End Function

    Public Function GetSupport(ByVal JointNum As Integer) As clsSupport

        For Each JointSupport In Me
            ' Returns the first support on that joint, or Nothing when none matches.
            If JointSupport.Joint = JointNum Then
                Return JointSupport
            End If
        Next
        Return Nothing

    End Function

    Public Sub Clear1()
        ' Resets to the same single Fixed support a new collection starts with.
        Clear()
        Add(New clsSupport("Fixed", 0, 1, 1, 1, 1, 1, 1))
    End Sub

    Public Function InputEcho(ByVal TOCLevel As Integer) As clsOutput_Collection Implements IInputEcho.InputEcho
        Dim Elev As New List(Of Double)
        Dim SupType As New List(Of String)
        Dim ButtonSpringText As New List(Of String)
        Dim Gaps As New List(Of Object)

        For Each Support In Me
            Elev.Add(Support.Elevation)
            SupType.Add(Support.SupportType)
            ' A gap value only applies to "Guide w/ Gap" supports; every other row shows "N/A".
            Gaps.Add(If(Support.SupportType = "Guide w/ Gap", CType(Support.Gap, String), "N/A"))
            ButtonSpringText.Add(Support.ButtonSpringsText)
        Next


        Dim tData As ClsTableData
        ' The four lists line up by index, one row per support, under a title that starts with the
        ' riser type.
        tData = New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Supports", Nothing, "", False, True, True)
        tData.Cols.AddDouble("Elevation", "", PublicUnits.Unit.Elevation.Places3, Elev)
        tData.Cols.AddStrings(SupType, "Support Type", "", System.Windows.HorizontalAlignment.Left)
        tData.Cols.AddCol("Gap", "", PublicUnits.Unit.Length.In_mm, 2, 1, Gaps)
        tData.Cols.AddStrings(ButtonSpringText, "Spring", "", System.Windows.HorizontalAlignment.Right)
        Return tData.Output(Nothing, True)

    End Function


#End Region

End Class
