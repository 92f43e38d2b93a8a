' Holds the guy wire sets of a guyed structure as a notifying collection and keeps them consistent
' with collection-wide settings, file data and the rest of the model. Setting GuysPerSet or
' Symmetrical pushes the value into every set already held, and each insert or removal refreshes
' every set's lug GuysPerSet. FileIO streams the sets through LineIO under per-set key prefixes;
' on read it builds new sets, upgrades older documents' flat cable fields into a ClsCable, and
' adds each set only once it is fully loaded. Other methods hand each set the member and tension
' collections, sort by elevation, or report elevations to the shared elevation stack.
<Serializable>
Partial Public Class ClsGuySet_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsGuySet)
    Implements IUserInputs, IElevationEntities

    ''' <summary>
    ''' Backing value for GuysPerSet; it is only copied into sets when the property setter runs, not
    ''' when a set is added later.
    ''' </summary>
    Private _guysperset As Integer
    Private _symmetrical As Boolean = True
    Public Property GuysPerSet As Integer
        Get
            Return _guysperset
        End Get
        Set(value As Integer)
            _guysperset = value
            ' Existing sets get the new count, and each set's GuySetMod_Collection is rebuilt with
            ' Setup so its entries match that count.
            For Each GuySet In Me
                GuySet.GuysPerSet = value
                GuySet.GuySetMod_Collection.Setup(value)
            Next
        End Set
    End Property

    Public Property Symmetrical As Boolean
        Get
            Return _symmetrical
        End Get
        Set(value As Boolean)
            _symmetrical = value
            For Each GuySet In Me
                GuySet.Symmetrical = value
            Next
        End Set
    End Property

    Public Sub New()
        Header = "Guy Wire Sets"
    End Sub


    Public Sub FileIO(prefix As String)

        ' On write the count comes from the collection; on read it starts at 0 and the loop bound
        ' is whatever LineIO leaves in it.
        Dim GuySet_Num As Integer = 0

        If ReadOrWrite = "WRITE" Then GuySet_Num = Me.Count

        LineIO(prefix & "_Guy_Num", GuySet_Num, 0)

        For n As Integer = 0 To GuySet_Num - 1

            Dim GuySet As ClsGuySet
            Dim GuySet_Prefix As String

            If ReadOrWrite = "WRITE" Then
                GuySet = Me(n)
            Else
                ' Read builds a fresh set with its Parent pointing here, so anything it resolves
                ' through its parent works before it joins the collection.
                GuySet = New ClsGuySet
                GuySet.Parent = Me
            End If
            ' Keys nest under the caller's prefix, e.g. prefix "T" and n = 2 give
            ' "T_GUYSET_2_Guy_Elev".
            GuySet_Prefix = prefix & $"_GUYSET_{n}"

            With GuySet
                ' Str puts a leading space before non-negative numbers, so Trim is needed for the
                ' suffix to read "2" rather than " 2".
                Dim index = Str(n).Trim

                LineIO(GuySet_Prefix & "_Guy_Elev", .Elevation, 0)

                LineIO(GuySet_Prefix & "_Guy_DM_Num", .DM_Num, 0)
                LineIO(GuySet_Prefix & "_Guy_Orien_Num", .Orien_Num, 0)

                ' Documents older than 5553 stored cable properties as loose values; these are
                ' read into locals and converted into a ClsCable, while writes and newer reads use
                ' the cable's own FileIO.
                If ReadOrWrite = "READ" And AppInfo.DocumentVersion < 5553 Then

                    Dim Guy_Dia As Double
                    Dim Guy_Type As String = ""
                    Dim Guy_BS As Double
                    Dim Guy_Modulus As Double
                    Dim Guy_Area As Double
                    Dim Guy_Wt As Double
                    Dim Guy_Pretension As Double


                    LineIO(GuySet_Prefix & "_Guy_Dia", Guy_Dia, 0)
                    LineIO(GuySet_Prefix & "_Guy_Type", Guy_Type, "EXIWRC")
                    LineIO(GuySet_Prefix & "_Guy_BS", Guy_BS, 0)
                    LineIO(GuySet_Prefix & "_Guy_Modulus", Guy_Modulus, 0)
                    LineIO(GuySet_Prefix & "_Guy_Area", Guy_Area, 0)
                    LineIO(GuySet_Prefix & "_Guy_Wt", Guy_Wt, 0)

                    ' The old type code picks the catalog description; a code matching no case
                    ' leaves the cable with only its units set.
                    .Cable = New ClsCable With {.CableUnits = "ENGLISH"}
                    Select Case Guy_Type
                        Case "STRAND"
                            .Cable.CableType = "STRUCTURAL STRAND"
                            .Cable.Classification = "ASTM A-586"
                            .Cable.Override.Value = False
                            .Cable.Diameter_Inch = Guy_Dia

                            .Cable.Core = "Not Applicable"
                            .Cable.Grade = "Not Applicable"
                            .Cable.Galvanized = True
                            .Cable.GalvanizeSpec = "GRADE 1: CLASS A THROUGHOUT"

                            ' Stored BS and modulus are scaled by 1000 before comparison, e.g.
                            ' 26.7 becomes 26700 lbs; if either fails IsMatch against the cable's
                            ' own values (with 100 as its third argument), Override is turned on
                            ' so the stored numbers win.
                            If Not IsMatch(Guy_BS * 1000, .Cable.BS_lbs, 100) Or
                            Not IsMatch(Guy_Modulus * 1000, .Cable.E_psi, 100) Then
                                .Cable.Override.Value = True
                            End If

                        Case "EXIWRC"
                            .Cable.CableType = "WIRE ROPE"
                            .Cable.Classification = "6 X 19"
                            .Cable.Override.Value = False
                            .Cable.Diameter_Inch = Guy_Dia
                            .Cable.Core = "IWRC"
                            .Cable.Grade = "EIPS"
                            .Cable.Galvanized = True
                            .Cable.GalvanizeSpec = "Galvanized"
                            If Not IsMatch(Guy_BS * 1000, .Cable.BS_lbs, 100) Or
                            Not IsMatch(Guy_Modulus * 1000, .Cable.E_psi, 100) Then .Cable.Override.Value = True
                        Case "IWRC"
                            .Cable.CableType = "WIRE ROPE"
                            .Cable.Classification = "6 X 19"
                            .Cable.Override.Value = False
                            .Cable.Diameter_Inch = Guy_Dia
                            .Cable.Core = "IWRC"
                            .Cable.Grade = "IPS"
                            .Cable.Galvanized = True
                            .Cable.GalvanizeSpec = "Galvanized"
                            If Not IsMatch(Guy_BS * 1000, .Cable.BS_lbs, 100) Or
                            Not IsMatch(Guy_Modulus * 1000, .Cable.E_psi, 100) Then .Cable.Override.Value = True
                        Case "FIBER"
                            .Cable.CableType = "WIRE ROPE"
                            .Cable.Classification = "6 X 19"
                            .Cable.Override.Value = False
                            .Cable.Diameter_Inch = Guy_Dia
                            .Cable.Core = "FIBER"
                            .Cable.Grade = "IPS"
                            .Cable.Galvanized = True
                            .Cable.GalvanizeSpec = "Galvanized"
                            If Not IsMatch(Guy_BS * 1000, .Cable.BS_lbs, 100) Or
                            Not IsMatch(Guy_Modulus * 1000, .Cable.E_psi, 100) Then
                                .Cable.Override.Value = True
                            End If
                        ' User-defined types always keep the stored numbers, so no comparison is
                        ' made.
                        Case "USER_ROPE"
                            .Cable.CableType = "WIRE ROPE"
                            .Cable.Classification = "6 X 19"
                            .Cable.GalvanizeSpec = "Galvanized"
                            .Cable.Override.Value = True
                            .Cable.Diameter_Inch = Guy_Dia
                            .Cable.Core = "IWRC"
                            .Cable.Grade = "IPS"
                            .Cable.Galvanized = True
                        Case "USER_STRAND"
                            .Cable.CableType = "STRUCTURAL STRAND"
                            .Cable.Classification = "ASTM A-586"
                            .Cable.GalvanizeSpec = "GRADE 1:CLASS A THROUGHOUT"
                            .Cable.Override.Value = True
                            .Cable.Diameter_Inch = Guy_Dia
                            .Cable.Core = "Not Applicable"
                            .Cable.Grade = "Not Applicable"
                            .Cable.Galvanized = True
                            .Cable.GalvanizeSpec = "GRADE 1: CLASS A THROUGHOUT"
                    End Select

                    ' Only overridden cables take the old values; the modulus is copied into both
                    ' E_psi and E_high_psi.
                    If .Cable.Override.Value Then

                        .Cable.BS_lbs = Guy_BS * 1000
                        .Cable.E_psi = Guy_Modulus * 1000
                        .Cable.E_high_psi = Guy_Modulus * 1000
                        .Cable.A_sqin = Guy_Area
                        .Cable.Wt_lbperft = Guy_Wt
                    End If


                    LineIO(GuySet_Prefix & "_Guy_Pretension", Guy_Pretension, 0)
                    .PretensionBasis.Basis = "Pretension Force"
                    .PretensionBasis.Force = Guy_Pretension
                    ' Old files held only a force, so the percentage is derived from the cable's
                    ' strength in kips, e.g. 2.67 / (26700 / 1000) * 100 = 10.
                    .PretensionBasis.Percentage = Guy_Pretension / (.Cable.BS_lbs / 1000) * 100
                Else
                    'for V5553 +
                    .Cable.FileIO(GuySet_Prefix)

                    ' Newer documents store basis, force and percentage separately, with "% of
                    ' Breaking Strength" as the default basis.
                    LineIO(GuySet_Prefix & "_Guy_PretensionBasis", .PretensionBasis.Basis, "% of Breaking Strength")
                    LineIO(GuySet_Prefix & "_Guy_PretensionForce", .PretensionBasis.Force, 0)
                    LineIO(GuySet_Prefix & "_Guy_PretensionPercentage", .PretensionBasis.Percentage, 0)
                End If

                LineIO(GuySet_Prefix & "_Guy_DM_Offset_Elev", .DM_Offset_Elev, 0)
                LineIO(GuySet_Prefix & "_Guy_DM_Offset_Rad", .DM_Offset_Rad, 0)

                ' These keys carry the index twice, once inside the prefix and once as a suffix,
                ' e.g. "T_GUYSET_2_Guy_StkEff2"; both must be kept for older files to match.
                LineIO(GuySet_Prefix & "_Guy_StkEff" & index, .StkEff, 0)
                LineIO(GuySet_Prefix & "_Guy_DemEff" & index, .DeMEff, 0)
                LineIO(GuySet_Prefix & "_Guy_GuysPerSet" & index, .GuysPerSet, 3)
                LineIO(GuySet_Prefix & "_Guy_Lug_Type", .Lug_Type, "None")

                .GuyHardware.FileIO(GuySet_Prefix)
                .GuyLug.FileIO(GuySet_Prefix)

                ' GuySetMod_Collection keys are read or written only while IsValretroMasterUser is
                ' true.
                If IsValretroMasterUser Then .GuySetMod_Collection.FileIO(GuySet_Prefix)

            End With

            ' Adding after every field is set means InsertItem's autosizing and validation work on
            ' loaded values, not defaults.
            If ReadOrWrite = "READ" Then Add(GuySet)
        Next


    End Sub

    Public Sub Clear_list()
        For Each GuySet In Me
            GuySet.Clear_lists()
        Next
    End Sub
    Public Sub Set_Guy_Memb_Props(ByRef Members As ClsMemb_Collection,
                                  LoadNum As Integer,
                                  ByRef Tensions As ClsGuyTension_Collection)

        ' The loop index is passed so each set knows its position among the sets when filling
        ' members and tensions.
        For GuySet_Num = 0 To Me.Count - 1
            Me(GuySet_Num).Set_Guy_Memb_Props(Members,
                                              LoadNum,
                                              Tensions,
                                              GuySet_Num)
        Next
    End Sub
    Public Sub Set_Dummy_Memb_Props(ByRef Members As ClsMemb_Collection)
        For Each Item As ClsGuySet In Me
            Item.Set_Dummy_Memb_Props(Members)
        Next
    End Sub

    Public Function IsCustomGuySet() As Boolean
        ' Any returns False for an empty collection, so no sets means no custom guys.
        Return Me.Any(Function(GuySet) GuySet.GuySetMod_Collection.IsCustomGuys)
    End Function

    Protected Overrides Sub InsertItem(index As Integer, item As ClsGuySet)


        'before warning check to make core stuff work for project validation
        item.GuyHardware.AutoSizeTurnbuckle()
        ' Hardware is sized before the base insert and before Validate, so the checks see sized
        ' turnbuckles and shackles.
        item.GuyHardware.AutoSizeStackShackle()
        ' The DM count comes from the owning ClsGuySys's DMSets; the null-conditional calls keep a
        ' set with no such parent from throwing here.
        item.DMCount = Parents.GetParent(Of ClsGuySys)(Me)?.DMSets?.Count
        ' A negative DM_Num is moved to the first DM set only when at least one exists, e.g. -1
        ' with two DM sets becomes 0, with none it stays -1.
        If item.DM_Num < 0 Then If Not item.DMCount < 1 Then item.DM_Num = 0
        MyBase.InsertItem(index, item)

        ' Every set, not just the new one, is refreshed so all lugs share the collection's
        ' GuysPerSet.
        UpdateGuysPerSet()

        item.Validate()

    End Sub

    Private Sub UpdateGuysPerSet()
        For Each item As ClsGuySet In Me
            item.GuyLug.GuysPerSet = GuysPerSet
        Next

    End Sub

    Public Sub SortDescending()
        ' Sorting a cloned snapshot lets the indexer overwrite positions without disturbing the
        ' sequence being read; OrderByDescending is stable, so equal elevations keep their order,
        ' e.g. 50, 120, 80 become 120, 80, 50.
        Dim sorted = Me.Clone.OrderByDescending(Function(x) x.Elevation).ToList()
        For i As Integer = 0 To sorted.Count - 1
            ' Assigning through the indexer replaces items in place instead of removing and
            ' re-adding them, so InsertItem's sizing and validation do not run again.
            Me(i) = sorted(i)
        Next
    End Sub
    Protected Overrides Sub RemoveItem(index As Integer)
        MyBase.RemoveItem(index)

        ' Remaining sets are refreshed the same way as after an insert.
        UpdateGuysPerSet()


    End Sub

    Public ReadOnly Property Entities As ElevationEntities Implements IElevationEntities.Entities
        Get

            Dim EEntities As New ElevationEntities

            ' Each set contributes its elevation labelled "Guy Wire" for the "Elevations Stack",
            ' passed through AddUnique.
            Me.ForEach(Sub(Inst) EEntities.AddUnique(New ElevationEntity(Inst.Elevation, "Guy Wire", "Elevations Stack")))

            Return EEntities
        End Get
    End Property
End Class
