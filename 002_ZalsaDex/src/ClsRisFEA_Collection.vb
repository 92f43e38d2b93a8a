''' <summary>
''' A list of ClsRisFEA results. It supports element-wise cloning, a frequency summary table built
''' across all entries that also feeds a ClsCheckOutput_Collection, searches for the entry with the
''' lowest frequency or the lowest period of one mode, and per-entry mode summaries collected in
''' list order.
''' </summary>
<Serializable()>
Public Class ClsRisFEA_Collection
    Inherits List(Of ClsRisFEA)

#Region "Methods"

    Public Function Clone() As ClsRisFEA_Collection

        Dim cloned As New ClsRisFEA_Collection

        For Each FEA As ClsRisFEA In Me
            ' Each element is copied through its own Clone, so the result does not hold the same
            ' element objects as this list.
            cloned.Add(FEA.Clone)
        Next

        Return cloned.With()

    End Function

    ''' <summary>
    ''' Each entry must have at least NumModes items in DynModes, or the index in the inner loop
    ''' fails. CheckOut receives one group of entries per mode.
    ''' </summary>
    Public Function Summary_Frequency(ByVal NumModes As Integer, ByRef CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection

        Dim dF_Num As New List(Of Object)
        Dim dF_Corroded As New List(Of Object)
        Dim dF_IsHot As New List(Of Object)
        Dim dF_Direction As New List(Of Object)
        Dim dF_RiserAngle As New List(Of Object)

        ' There is one list per mode, and each list gets one value per FEA row in list order.
        Dim dF_Freq_Cols As New List(Of List(Of Object))
        Dim dF_Desc As New List(Of String)

        For M As Integer = 0 To NumModes - 1
            Dim cDF_Freq As New List(Of Object)
            dF_Freq_Cols.Add(cDF_Freq)
        Next

        For FEA_Num As Integer = 0 To Me.Count - 1
            Dim FEA As ClsRisFEA = Me.Item(FEA_Num)
            Dim Config As ClsConfig = FEA.Config


            dF_Num.Add(FEA_Num + 1)
            dF_Corroded.Add(If(Config.Corroded = True, "True", "False"))
            dF_IsHot.Add(If(Config.IsHot = True, "True", "False"))
            dF_Desc.Add(Config.Desc)
            dF_Direction.Add(Config.Direction)
            dF_RiserAngle.Add(Config.RiserAngle)


            For M As Integer = 0 To NumModes - 1
                ' Modes are taken by their position in DynModes, not by their ModeNum.
                dF_Freq_Cols(M).Add(FEA.DynModes(M).Frequency)
            Next

        Next

        ' Create Output Summary Table
        Dim OTable As New Reports.Add.ClsTableData(Me, 0, "Frequency Summary", Nothing, "", False, True, True)
        OTable.Cols.AddStrings(dF_Desc, "Description", "", System.Windows.HorizontalAlignment.Left)
        OTable.Cols.AddCol("Direction", "", PublicUnits.Unit.Angular.Degrees.Places2, 2, 1, dF_Direction)
        For M As Integer = 0 To NumModes - 1
            Dim ColData As List(Of Object) = dF_Freq_Cols(M)
            OTable.Cols.AddCol("Mode", $"# {M + 1}", PublicUnits.Unit.Dynamic.Hz, 2, 1, ColData)

            ' Frequencies pair with descriptions by row, for example the keys "Freq Mode #
            ' 2|<description>".
            CheckOut.AddLists($"Freq Mode # {M + 1}", dF_Desc, ColData, False)
        Next

        ' Store Summary Table
        Return OTable.Output(Nothing, True)

    End Function

    Public Function FEA_MinFreq() As ClsRisFEA


        ' The large starting value lets any real frequency replace it. If the list is empty or has
        ' no modes, a new default ClsRisFEA is returned.
        Dim CurMinFreq As Double = 9.0E+99
        Dim MinFreqFEA As New ClsRisFEA

        For Each FEA In Me
            For Each Mode In FEA.DynModes
                ' The strict comparison keeps the first entry when frequencies tie.
                If Mode.Frequency < CurMinFreq Then
                    CurMinFreq = Mode.Frequency
                    ' A clone is stored, so the caller cannot change the list's element through
                    ' the result.
                    MinFreqFEA = FEA.Clone
                End If
            Next
        Next

        Return MinFreqFEA

    End Function

    Public Function FEA_MinPeriod(ByVal ModeNum As Integer) As ClsRisFEA


        Dim CurMinPeriod As Double = 9.0E+99
        Dim MinPeriodFEA As New ClsRisFEA

        For Each FEA In Me
            For Each Mode In FEA.DynModes
                ' Only modes whose ModeNum matches are compared, unlike FEA_MinFreq, which checks
                ' every mode.
                If Mode.ModeNum = ModeNum Then
                    If Mode.Period < CurMinPeriod Then
                        CurMinPeriod = Mode.Period
                        MinPeriodFEA = FEA.Clone
                    End If
                End If
            Next
        Next

        Return MinPeriodFEA

    End Function

    Public Function Summary_Mode(ByVal NumModes As Integer) As ClsOutput_Collection

        Dim Out As New ClsOutput_Collection

        For Each FEA In Me
            Out.Add(FEA.Summary_Mode(NumModes))
        Next

        Return Out.With()

    End Function

#End Region

End Class
