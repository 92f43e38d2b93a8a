''' <summary>
''' Keeps an editable, serializable list of load combinations, either cloned from a standard set
''' when automatic or entered by hand, and tracks whether they are for ASD or strength design.
''' Setting Automatic or StdLoadCombinations pushes state down to every held combination, and
''' InsertItem applies the same state to each newly inserted one, so the two always agree.
''' AddStandard and AddGuyorSelf build the standard combinations, adding a hot and a cold variant
''' for guyed structures. FileIO writes or reads the hand-entered combinations under a key prefix,
''' and Generate_Output turns the list into a report table with one factor column per primary load.
''' </summary>
<Serializable>
Public Class ClsLoadCombo_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsLoadCombo)
    Implements IUserInputs

    Private _automatic As Boolean      'Set to true if load combinations are automatically generate.
    Public Property Automatic() As Boolean

        Get
            Return _automatic
        End Get

        Set(ByVal value As Boolean)

            ' The field is stored before regenerating so that the setter's own loop and
            ' InsertItem, reached through MyBase.Add, both see the new value. When set to True
            ' with no standard set assigned, the current items are kept and are only disabled.
            _automatic = value

            'When the load combos are set to automatic, generate the load combinations.
            If _automatic = True And StdLoadCombinations IsNot Nothing Then

                'Clear this collection
                Me.Clear()
                ' Each standard combination is cloned before it is added, so editing this list
                ' does not reach into the standard set.
                For Each obj As ClsLoadCombo In StdLoadCombinations

                    'Add the item
                    MyBase.Add(obj.Clone())

                Next

                ' The ASD flag follows the copied set, so regenerated combinations keep the
                ' analysis basis they were written for.
                ASD = StdLoadCombinations.ASD

            End If

            'Set the "LoadComboEnabled" flag based on if the union is automatic
            For Each LoadCombo As ClsLoadCombo In Me
                ' Combinations are editable only in manual mode, so switching between modes locks
                ' or unlocks every existing item.
                LoadCombo.LoadComboEnabled = Not _automatic
            Next

        End Set

    End Property

    Private _ASD As Boolean      'Set to true if these load combinations are for linear stress based analysis (with factors of safety).  Set to false if these are load combinations for strength design analysis.
    Public Property ASD() As Boolean
        Get
            Return _ASD
        End Get

        Set(ByVal value As Boolean)
            _ASD = value
        End Set
    End Property 

    Private _Description As New List(Of String)
    Public Property Description As List(Of String)

        Get
            Return _Description
        End Get

        Set(ByVal value As List(Of String))
            _Description = value
        End Set

    End Property

    Public ReadOnly Property UniquePrimaryLoads As List(Of Object)
        Get

            Dim UniqueList As New List(Of Object)

            For Each LoadCombo In Me
                For Each LoadFactor In LoadCombo.Load_Factors
                    ' Every factor's LoadType in every combination is passed to
                    ' List_Add_Unique_Object, which builds the result list across the whole
                    ' collection.
                    ValretroFunctions.List_Add_Unique_Object(UniqueList, LoadFactor.LoadType)
                Next
            Next

            Return UniqueList

        End Get
    End Property

    Public ReadOnly Property NoStress As Boolean
        Get
            ' True when no combination is marked for stress, and also when the collection is
            ' empty.
            Return Not Me.Any(Function(x) x.Stress)
        End Get
    End Property

    Private _StdLoadCombinations As ClsLoadCombo_Collection
    Public Property StdLoadCombinations() As ClsLoadCombo_Collection
        Get
            Return _StdLoadCombinations
        End Get
        Set(ByVal value As ClsLoadCombo_Collection)
            _StdLoadCombinations = value
            ' Only combinations already in the list are updated here; later insertions receive the
            ' reference through InsertItem.
            For Each x In Me
                x.StdLoadCombinations = value
            Next
        End Set
    End Property


    'Main Constructor
    Public Sub New()
        MyBase.New()
        ' The constructor runs with StdLoadCombinations still Nothing, so this only sets the flag
        ' and touches no items.
        Automatic = True
        ASD = True
    End Sub

    Overloads Sub Add(ByVal Desc_Long As String, ByVal Desc_Short As String, ByVal Config As ClsConfig, ByVal Active As Boolean, ByVal Defl As Boolean,
                      ByVal SF As Double, ByVal Load_Factors As ClsLoadFac_Collection, ByVal PrimaryLoads As ClsLoadPrimary_Collection, Optional ByVal Number As Integer = 0)
        MyBase.Add(New ClsLoadCombo(Number, Desc_Long, Desc_Short, Config, Active, Defl, SF, Load_Factors, PrimaryLoads))
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFLoadCombos.Edit(Me)
    End Function

    Public Function CheckStress(ByVal LoadNum As Integer) As Boolean

        ' The first combination whose Number matches gives the result; an unknown number gives
        ' False instead of throwing.
        Return (From combo In Me
                Where combo.Number = LoadNum
                Select combo.Stress.Value).DefaultIfEmpty(False).First()

    End Function


    Public Function FindCombo(ByVal LoadNum As Integer) As ClsLoadCombo

        ' Returns Nothing when no combination has that number, and the first match when numbers
        ' repeat.
        Return Me.FirstOrDefault(Function(Combo As ClsLoadCombo) Combo.Number = LoadNum)

    End Function

    Public Sub AddStandard(ByVal Desc_Long As String, ByVal Active As Boolean, ByVal Defl As Boolean, ByVal IsHot As Boolean, ByVal SF As Double, ByVal Load_Factors As ClsLoadFac_Collection)

        With Me
            Dim LoadCombo As New ClsLoadCombo()
            LoadCombo.SetStandard(Desc_Long, Active, Defl, IsHot, SF, Load_Factors)
            ' The single-argument call resolves to the base collection Add, so the new combination
            ' goes through InsertItem and picks up the enabled state and standard-set reference.
            .Add(LoadCombo)

        End With

    End Sub

    ''' <summary>
    ''' Adds the Valretro disclaimer for stack load combinations.
    ''' </summary>
    Public Sub AddDisclaimer()
        With Description
            .Add("")
            .Add("Disclaimer:  ")
            .Add("  No direct guidance is provided in the selected standards for the load combinations and/or")
            .Add("  Stress factors used in this design.  The designer of the stack must confirm that the ")
            .Add("  parameters used are appropriate to use in this design.")
        End With
    End Sub

    Public Sub AddGuyorSelf(ByVal Desc As String, ByVal Stress As Boolean, ByVal Defl As Boolean, ByVal SF As Double, ByVal LF_Orig As ClsLoadFac_Collection, ByVal IsGuyed As Boolean)

        'Create the description

        'Check if the structure is Guyed or not
        If IsGuyed Then  'Guyed Structure

            'Add Hot Condition
            Dim LoadFactorsCopy As New ClsLoadFac_Collection
            ' The Clear and the Clone passed to each AddStandard call allow one working collection
            ' to be refilled for the cold case without handing the same object to both
            ' combinations.
            LoadFactorsCopy.Clear()

            'Add Load Factors from load case 6
            LoadFactorsCopy.Add(LF_Orig)

            'Add Pretensioned Guys
            LoadFactorsCopy.Add("Thermal Hot", 1.0)
            ' The hot case pairs Thermal Hot with Pretension and is flagged IsHot; for example,
            ' Desc "Wind" produces "Wind (Hot)" here and "Wind (Cold)" below.
            LoadFactorsCopy.Add("Pretension", 1.0)

            'Add Standard Combination
            AddStandard(Desc & " (Hot)", Stress, Defl, True, SF, LoadFactorsCopy.Clone)

            'Add Cold Condition
            LoadFactorsCopy.Clear()

            'Add Load Factors from load case 6
            LoadFactorsCopy.Add(LF_Orig)

            LoadFactorsCopy.Add("Pretension", 1.0)
            ' The cold case uses Thermal Cold with the same pretension and passes IsHot as False.
            LoadFactorsCopy.Add("Thermal Cold", 1.0)

            'Add Standard Combination 
            AddStandard(Desc & " (Cold)", Stress, Defl, False, SF, LoadFactorsCopy.Clone)

        Else    'Self Supporting Structure

            'Add Standard Combination
            AddStandard(Desc, Stress, Defl, True, SF, LF_Orig.Clone)

        End If

    End Sub

    Public Sub FileIO(ByVal prefix As String)

        ' Keys nest under the caller's prefix; for example, prefix "STACK." makes the first factor
        ' of the first combination "STACK.LOADCOMBO.0.0.FACTOR".
        prefix += "LOADCOMBO."
        'Autogenerate Load Combinations
        ValretroFileIO.LineIO(prefix & "AUTOMATIC", Automatic, True)
        ' Automatic and ASD are passed ByRef as properties, so in read mode VB writes the values
        ' back through their setters; reading Automatic as True regenerates the list from
        ' StdLoadCombinations if one is set.
        ValretroFileIO.LineIO(prefix & "ASD", ASD, True)

        ' Automatic combinations are rebuilt from the standard set, so only hand-entered ones are
        ' saved or loaded.
        If Not Automatic Then
            If ValretroFileIO.ReadOrWrite = "WRITE" Then

                ' The count is written ahead of the indexed blocks so the reader knows how many
                ' "i." groups to read back.
                ValretroFileIO.LineIO(prefix & "NUM", Me.Count, 0)

                For i = 0 To Count - 1
                    Dim LC = Me(i)
                    Dim prefix_i = prefix & $"{i}."

                    LC.Stress.All.LineIO(prefix_i & "ACTIVE", True)
                    LC.Defl.All.LineIO(prefix_i & "DEFLECTION", False)
                    ValretroFileIO.LineIO(prefix_i & "DESC_LONG", LC.Desc_Long, "")
                    LC.SF.Places4.LineIO(prefix_i & "SF", 1.0)

                    ' Each combination's factor count likewise comes before its "i.j." entries.
                    ValretroFileIO.LineIO(prefix_i & "LOAD_FACTORS", LC.Load_Factors.Count, 0)
                    For j = 0 To LC.Load_Factors.Count - 1
                        Dim LFj = LC.Load_Factors(j)
                        Dim prefix_ij = prefix_i & $"{j}."
                        ValretroFileIO.LineIO(prefix_ij & "LOADTYPE", LFj.LoadType, "None")
                        ValretroFileIO.LineIO(prefix_ij & "FACTOR", LFj.Factor, 0.0)
                    Next

                Next
            Else
                'Read values from a file

                Dim Num = 0
                ' The list is emptied before reading so that loaded combinations replace the
                ' current ones.
                Clear()
                ValretroFileIO.LineIO(prefix & "NUM", Num, 0)
                For i = 0 To Num - 1
                    Dim LC As New ClsLoadCombo
                    Dim prefix_i = prefix & $"{i}."

                    LC.Stress.All.LineIO(prefix_i & "ACTIVE", True)
                    LC.Defl.All.LineIO(prefix_i & "DEFLECTION", True)
                    ValretroFileIO.LineIO(prefix_i & "DESC_LONG", LC.Desc_Long, "")
                    LC.SF.Places4.LineIO(prefix_i & "SF", 1.0)

                    Dim Num_LFac = 0
                    ValretroFileIO.LineIO(prefix_i & "LOAD_FACTORS", Num_LFac, 0)
                    Dim LF_Array As New ClsLoadFac_Collection()
                    For j = 0 To Num_LFac - 1
                        Dim LFj As New ClsLoadFac
                        Dim prefix_ij = prefix_i & $"{j}."
                        ValretroFileIO.LineIO(prefix_ij & "LOADTYPE", LFj.LoadType, "None")
                        ' Any stored load type containing "pretension", in any letter case, is
                        ' renamed to "Pretension", the name AddGuyorSelf uses.
                        If LFj.LoadType.ToLower.Contains("pretension") Then LFj.LoadType = "Pretension"
                        ValretroFileIO.LineIO(prefix_ij & "FACTOR", LFj.Factor, 0.0)
                        LF_Array.Add(LFj)
                    Next
                    LC.Load_Factors = LF_Array
                    ' Add routes through InsertItem, so each loaded combination gets the enabled
                    ' state and standard-set reference of this collection.
                    Add(LC)
                Next
            End If
        End If

    End Sub

    Public Function Generate_Output(ByVal PrimaryLoads As ClsLoadPrimary_Collection, ByVal IsPressure As Boolean) As ClsOutput_Collection

        Dim LoadComboNumList As New List(Of Integer)
        Dim LoadComboDescLong As New List(Of Object)
        Dim LoadComboForces As New List(Of Object)
        Dim LoadComboDirect As New List(Of Object)
        Dim LoadComboSF As New List(Of Object)
        Dim LoadRunStress As New List(Of Object)
        Dim LoadRunDefl As New List(Of Object)

        'Get the list of unique load types used by the load combinations
        Dim LoadTypeList As New List(Of String)
        Dim LoadTypeDescShort As New List(Of String)
        Dim LoadFactorsArray As New List(Of List(Of String))

        'Create the unique list of load types
        For j = 0 To PrimaryLoads.Count - 1
            Dim LoadPrimary = PrimaryLoads(j)
            LoadTypeList.Add(LoadPrimary.LoadType)
            LoadTypeDescShort.Add(LoadPrimary.Desc_Short)
            ' There is one factor column per primary load, in PrimaryLoads order, and each
            ' column's list receives exactly one entry per combination.
            LoadFactorsArray.Add(New List(Of String))
        Next

        'Add pressure
        If IsPressure Then
            ' Pressure gets its own column, looked up by the load type "Pressure" like the others,
            ' and abbreviated "P".
            LoadTypeList.Add("Pressure")
            LoadTypeDescShort.Add("P")
            LoadFactorsArray.Add(New List(Of String))
        End If


        'Cycle through each load combo
        For i = 0 To Count - 1

            Dim LoadCombo = Me(i)

            'Generate the tabular Output
            LoadComboNumList.Add(PrimaryLoads.Count + i + 1)
            ' Descriptions are cut to 30 characters to fit the column.
            LoadComboDescLong.Add(Left(LoadCombo.Desc_Long, 30))
            LoadComboForces.Add(LoadCombo.Config)
            LoadComboDirect.Add(LoadCombo.Config.Direction)
            LoadComboSF.Add(LoadCombo.SF.Places3.Value)

            If LoadCombo.Stress Then
                LoadRunStress.Add("X")
            Else
                LoadRunStress.Add(" ")
            End If

            If LoadCombo.Defl Then
                LoadRunDefl.Add("X")
            Else
                LoadRunDefl.Add(" ")
            End If

            'Cycle through the loading arrays
            For j = 0 To LoadTypeList.Count - 1

                'Get the list of load factors from the current load combo that correseponds to the current load type
                'First, find the index of the load factor in the load combo that corresponds to the current primary load
                Dim Fac_Idx As Integer = LoadCombo.Load_Factors.Find_Index(LoadTypeList(j))

                'Next make sure that an index is returned before we try accessing the collection
                If Fac_Idx >= 0 Then

                    'Create a local load factor 
                    Dim LoadFac = LoadCombo.Load_Factors(Fac_Idx)

                    'Finally check if the number exists
                    If LoadFac.Factor.IsNotZero Then
                        ' "0.0##" keeps at least one and at most three decimals, so 1 prints as
                        ' "1.0", 1.25 as "1.25" and 0.3333 as "0.333".
                        LoadFactorsArray(j).Add(Format(LoadFac.Factor, "0.0##"))
                    Else
                        LoadFactorsArray(j).Add("")
                    End If

                Else    'If the load factor is not found, then "print" an empty string.
                    ' A blank is still added when the factor is missing or zero, so every column
                    ' keeps one cell per row.
                    LoadFactorsArray(j).Add("")
                End If

            Next

        Next

        'Generate the output
        Dim TableData As New Reports.Add.ClsTableData(Me, 0, "Load Combinations", "Column Abbreviations can be found in the Primary Load Table", "", False, True, True)

        With TableData
            .Cols.AddInteger(LoadComboNumList, "Num", "")
            .Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, LoadComboDescLong)
            .Cols.AddCol("S", "", PublicUnits.Unit.String, 1, 1, LoadRunStress, "ENGLISH", "ENGLISH")
            .Cols.AddCol("D", "", PublicUnits.Unit.String, 1, 1, LoadRunDefl, "ENGLISH", "ENGLISH")
            .Cols.AddCol("FS", "", PublicUnits.Unit.None.Places3, 1, 1, LoadComboSF)
            .Cols.AddCol("Dir", "", PublicUnits.Unit.Angular.Degrees.Places0, 2, 1, LoadComboDirect)
            For k = 0 To LoadTypeList.Count - 1
                ' Column k takes its header from the matching short description, so LoadTypeList,
                ' LoadTypeDescShort and LoadFactorsArray must stay index-aligned.
                .Cols.AddStrings(LoadFactorsArray(k), LoadTypeDescShort(k), "", System.Windows.HorizontalAlignment.Center)

            Next

            If Not Automatic Then
                .Notes.AddLine("** These load combinations were manually entered by the user. **")
            End If

            .Notes.AddLine("FS:  Factor of Safety used in Conjunction with the Stress Code which has been selected.")
            .Notes.AddLine("Dir: Direction of Lateral Loads (Wind/Seismic/Vortex), 0 Deg = X Axis, 90 Deg = Z Axis")
            .Notes.AddLine("P:   Internal Pressure (Doesn't produce support loads only used for stack tensile stress)")
            .Notes.AddLine("S:   Include in Stress Analysis                         D:  Calculate Deflections ")

            If Automatic Then
                .Notes.AddLine("Load Combinations were Automatically generated")
            Else
                If ASD Then
                    .Notes.AddLine("Load Combinations were manually specified and indicated to be for ASD.")
                Else
                    .Notes.AddLine("Load Combinations were manually specified and indicated to be for LRFD (Strength) analysis.")
                End If
            End If

            ' Lines from Description, including any added by AddDisclaimer, appear last in the
            ' notes, after the fixed legend.
            If Description IsNot Nothing Then
                For n = 0 To Description.Count - 1
                    .Notes.AddLine(Description(n))
                Next
            End If

        End With
        Generate_Output = TableData.Output(Nothing, True)

    End Function

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ClsLoadCombo)
        ' A Nothing item is replaced by a default combination when the list is empty, or otherwise
        ' by a clone of the last one.
        If item Is Nothing Then
            If Me.Count = 0 Then
                item = New ClsLoadCombo
            Else
                item = Me(Me.Count - 1).Clone
            End If

        End If

        ' Every insertion, including clones made when Automatic is set, is enabled only in manual
        ' mode and shares the collection's standard set.
        item.LoadComboEnabled = Not Automatic
        item.StdLoadCombinations = StdLoadCombinations
        MyBase.InsertItem(index, item)
    End Sub

End Class
