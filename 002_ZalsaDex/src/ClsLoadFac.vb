' Represents load combinations as lists of load-type names paired with factors. ClsLoadFac pairs
' one name with a factor and maps known names to short codes. ClsLoadFac_Collection adds, looks
' up, updates, deduplicates and prints these pairs as a combination string such as 1.2*D+1.6*W,
' and Set_Factor treats a zero factor as removing the entry. PrimaryLoadStructure pairs an output
' collection with a set of primary loads.
Imports System.Windows

<Serializable()> Public Class ClsLoadFac

    Public Property LoadType As String
    Public Property Factor As Double

    Sub New()
    End Sub
    Sub New(_Load As String, _Factor As Double)
        LoadType = _Load
        Factor = _Factor
    End Sub

    ''' <summary>
    ''' The match is on the full name. Any other name, including the "Lining" type that AddLining
    ''' creates, returns Nothing, which shows up as nothing after the asterisk in Combo_String.
    ''' </summary>
    Function Load_Type_Abbreviation() As String
        Select Case LoadType
            Case "Dead"
                Return "D"
            Case "Live"
                Return "L"
            Case "Operating"
                Return "O"
            Case "Thermal Cold"
                Return "TC"
            Case "Thermal Hot"
                Return "TH"
            Case "Wind"
                Return "W"
            Case "Wind Static"
                Return "WS"
            Case "Seismic"
                Return "S"
            Case "Seismic Vertical"
                Return "SV"
            Case "Vortex"
                Return "V"
            Case "Vortex Along"
                Return "VA"
            Case "Vortex Fatigue"
                Return "VF"
            Case "Pretension"
                Return "PT"
            Case "Pressure"
                Return "P"
            Case "Impact Load"
                Return "I"
            Case Else
                Return Nothing
        End Select
    End Function

End Class

<Serializable()> Public Class ClsLoadFac_Collection
    Inherits List(Of ClsLoadFac)

    Overloads Sub Add(Load As String, Factor As Double)
        MyBase.Add(New ClsLoadFac(Load, Factor))
    End Sub

    ''' <summary>
    ''' This adds the same objects, not copies, so both collections then share each entry.
    ''' </summary>
    Overloads Sub Add(ByVal LoadFac_Col As ClsLoadFac_Collection)
        For Each LoadFac In LoadFac_Col
            MyBase.Add(LoadFac)
        Next
    End Sub

    Sub AddDead(Factor As Double)
        Add("Dead", Factor)
    End Sub
    Sub AddLining(Factor As Double)
        Add("Lining", Factor)
    End Sub
    Sub AddLive(Factor As Double)
        Add("Live", Factor)
    End Sub
    Sub AddWind(Factor As Double)
        Add("Wind", Factor)
    End Sub
    Sub AddWindStatic(Factor As Double)
        Add("Wind Static", Factor)
    End Sub
    Sub AddSeismic(Factor As Double)
        Add("Seismic", Factor)
    End Sub
    Sub AddSeismicVer(Factor As Double)
        Add("Seismic Vertical", Factor)
    End Sub
    Sub AddOper(Factor As Double)
        Add("Operating", Factor)
    End Sub
    Sub AddHot(Factor As Double)
        Add("Thermal Hot", Factor)
    End Sub
    Sub AddCold(Factor As Double)
        Add("Thermal Cold", Factor)
    End Sub
    Sub AddVortex(Factor As Double)
        Add("Vortex", Factor)
    End Sub
    Sub AddVortexFatigue(Factor As Double)
        Add("Vortex Fatigue", Factor)
    End Sub
    Sub AddGuyPT(Factor As Double)
        Add("Pretension", Factor)
    End Sub

    ''' <summary>
    ''' The first match wins. With no match, Nothing converts to 0.0, so a missing load type reads
    ''' the same as a zero factor.
    ''' </summary>
    Function Get_Factor(LoadType As String) As Double

        For Each LoadFac In Me
            If LoadFac.LoadType.IsEqual(LoadType) Then Return LoadFac.Factor
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' A numeric zero removes the first matching entry, and any other value overwrites its factor.
    ''' A non-numeric value goes through Val, so "abc" stores 0 and "12abc" stores 12. With no
    ''' match, a value that IsZero(0.0001) does not treat as zero is appended as a new entry.
    ''' </summary>
    Sub Set_Factor(LoadType As String, FactorObj As Object)

        For Each LoadFac In Me
            If LoadFac.LoadType.IsEqual(LoadType) Then

                If IsNumeric(FactorObj) AndAlso Val(FactorObj) = 0 Then
                    If Not Remove(LoadFac) Then If Valretro_ApplicationInfo.ShowValretroMasterUser() Then ValretroBox.Show("Error in ClsLoadFac_Collection", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Else
                    LoadFac.Factor = Val(FactorObj)
                    Return
                End If

                ' Leaving the loop right after Remove avoids continuing a For Each over a list
                ' that has just changed, which List enumerators reject.
                Exit For

            End If
        Next
        ' This is reached only after a removal or when nothing matched; after a removal the value
        ' is zero, so nothing is added back.
        If Not Val(FactorObj).IsZero(0.0001) Then Add(LoadType, Val(FactorObj))

    End Sub

    ''' <summary>
    ''' The comparison is case-insensitive through UCase, and the result is the first matching
    ''' position or -1.
    ''' </summary>
    Function Find_Index(LoadType As String) As Integer

        Dim index As Integer
        For index = 0 To Count - 1
            Dim itm = Item(index)
            If UCase(itm.LoadType) = UCase(LoadType) Then
                Return index
            End If
        Next
        Return -1

    End Function

    ''' <summary>
    ''' Example: Prefix "LC1: " with Dead 1.2 and Wind 1.6 gives "LC1: 1.2*D+1.6*W"; the 0.0##
    ''' format writes 1 as 1.0 and 0.33333 as 0.333. A plus sign is added only once the text has
    ''' grown past the prefix.
    ''' </summary>
    Function Combo_String(ByVal Prefix As String) As String
        Combo_String = Prefix
        For Each LoadFac In Me

            Dim Fac = Format(LoadFac.Factor, "0.0##")

            If Combo_String <> Prefix Then Combo_String &= "+"
            Combo_String &= Fac & "*" & LoadFac.Load_Type_Abbreviation
        Next

    End Function

    ''' <summary>
    ''' Keeps the first entry of each load type in its original order, storing the Clone results of
    ''' the kept entries in place of the originals.
    ''' </summary>
    Sub Remove_Redundant_Entries()

        Dim Temp As New ClsLoadFac_Collection

        'use a temp variable to store the contents of the list
        'if the load type exists already, do not copy over
        For Each LoadFac In Me

            If Temp.Count > 0 Then
                Dim Redundant = False
                For Each temploadfac In Temp
                    If temploadfac.LoadType = LoadFac.LoadType Then
                        Redundant = True
                    End If
                Next
                If Not Redundant Then Temp.Add(LoadFac.Clone)
            Else
                Temp.Add(LoadFac.Clone)
            End If

        Next

        ' Clearing and refilling replaces the contents while keeping this same list object for
        ' anyone holding a reference to it.
        Clear()

        'dump the temp list back to the current one
        For Each LoadFac In Temp
            MyBase.Add(LoadFac)
        Next

    End Sub


End Class
''' <summary>
''' Both fields start as empty collections, so a new instance never holds Nothing in them.
''' </summary>
<Serializable> Public Class PrimaryLoadStructure
    Public Output As New ClsOutput_Collection
    Public PrimaryLoads As New ClsLoadPrimary_Collection

End Class
