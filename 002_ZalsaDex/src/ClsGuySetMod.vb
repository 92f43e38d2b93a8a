''' <summary>
''' Holds one custom guy definition, and the collection type holds one entry per guy in a set. Setup
''' sizes the list, FileIO reads or writes it through ValretroFileIO by prefixed keys, and
''' IsCustomGuys reports whether any entry overrides default guy values.
''' </summary>
<Serializable>
Public Class ClsGuySetMod
    Public Property Dia As Double
    Public Property Type_Guy As String
    Public Property BS As Double
    Public Property Modulus As Double
    Public Property Area As Double
    Public Property Wt As Double
    Public Property Stack_Delta_Rad As Double
    Public Property Stack_Delta_Elev As Double
    Public Property Stack_Delta_Orien As Double
    Public Property Pretension As Double

    Public Sub New()

    End Sub
End Class

<Serializable>
Public Class ClsGuySetMod_Collection
    Inherits List(Of ClsGuySetMod)

    ''' <summary>
    ''' The list is always cleared first, so a zero or negative count leaves it empty, and every new
    ''' entry starts with default values.
    ''' </summary>
    Public Sub Setup(GuysPerSet As Integer)
        Dim GuySet As ClsGuySetMod

        Clear()
        If GuysPerSet <= 0 Then Exit Sub
        For i = 0 To GuysPerSet - 1
            GuySet = New ClsGuySetMod
            Add(GuySet)
        Next
    End Sub

    ''' <summary>
    ''' A single routine serves both directions, with ValretroFileIO.ReadOrWrite deciding whether
    ''' LineIO stores or loads each value. The count goes first so that a read knows how many
    ''' entries to rebuild.
    ''' </summary>
    Public Sub FileIO(Prefix As String)
        'Read or Write GuySetMod to the app file
        Dim Ct As Integer
        Dim Suffix As String

        'Get the number of guy types to read
        Ct = 0
        If ValretroFileIO.ReadOrWrite = "WRITE" Then Ct = Count
        ValretroFileIO.LineIO(Prefix & "_GuySetMod_Num", Ct, 0)
        ' When the count is zero, the routine returns before clearing, so a read leaves the
        ' existing entries in place.
        If Ct <= 0 Then Exit Sub

        If ValretroFileIO.ReadOrWrite = "READ" Then
            Clear()
            ' The list is rebuilt before the loop so that Item(i) exists for each index that is
            ' read.
            Setup(Ct)
        End If

        For i = 0 To Ct - 1
            With Item(i)
                ' Each key combines the prefix with the index, for example Prefix_GUYSETMOD_0_D,
                ' so the order of entries must match between write and read.
                Suffix = Prefix & String.Format("_GUYSETMOD_{0}", i)
                ValretroFileIO.LineIO(Suffix & "_D", .Dia, 0D)
                ValretroFileIO.LineIO(Suffix & "_TG", .Type_Guy, "")  '2023.04.19: validation needed for ""
                ' A stored "0" is read back as an empty guy type.
                If .Type_Guy = "0" Then .Type_Guy = ""
                ValretroFileIO.LineIO(Suffix & "_BS", .BS, 0D)
                ValretroFileIO.LineIO(Suffix & "_Mod", .Modulus, 0D)
                ValretroFileIO.LineIO(Suffix & "_A", .Area, 0D)
                ValretroFileIO.LineIO(Suffix & "_Wt", .Wt, 0D)
                ValretroFileIO.LineIO(Suffix & "_DE", .Stack_Delta_Elev, 0D)
                ValretroFileIO.LineIO(Suffix & "_PT", .Pretension, 0D)
            End With
        Next
    End Sub

    ''' <summary>
    ''' This returns True only for a master user when any entry has a nonzero area, breaking
    ''' strength, diameter, modulus or weight, or a non-empty type. Pretension and the stack deltas
    ''' are not checked.
    ''' </summary>
    Public Function IsCustomGuys() As Boolean
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            For Each GuySetMod In Me
                With GuySetMod
                    If .Area.IsNotZero Then Return True
                    If .BS.IsNotZero Then Return True
                    If .Type_Guy <> "" Then Return True
                    If .Dia.IsNotZero Then Return True
                    If .Modulus.IsNotZero Then Return True
                    If .Wt.IsNotZero Then Return True
                End With
            Next
        End If
        Return False
    End Function

End Class
