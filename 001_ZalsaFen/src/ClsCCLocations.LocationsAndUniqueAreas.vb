' Holds component-and-cladding location collections and user-entered unique areas for the summary.
' ClsCCLocations filters its stored location collections by the structure type and building
' settings found on ASCE, and its names, item checks and counts all go through that filter.
' ClsCCUniqueArea_Collection holds ClsCCUniqueArea entries, each wrapping one area input, and
' turns them into a sorted, de-duplicated button label. File IO passes prefixes down so that each
' entry reads and writes under its own key.
Imports System.Windows
Imports ZalsaDex

<Serializable>
Public Class ClsCCLocations
    Inherits List(Of ClsCC_Collection)
    ''' <summary>
    ''' Builds a fresh list on every call, so it always reflects the current ASCE settings. A
    ''' structure type with no matching case, or a missing ASCE, gives an empty result.
    ''' </summary>
    Public Function ActiveLocations() As ClsCCLocations
        Dim CurrentActiveLocations As New ClsCCLocations()
        Select Case ASCE?.Structure.GetType
            Case GetType(ClsBuilding)
                ' The branches are tested in order and only one applies, so an L-shaped building
                ' uses the End locations even if it is also elevated.
                If ASCE?.Standard.Building.BuildingType = "L Shaped" Then
                    CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"End 1", "End 2"})))
                ElseIf (ASCE?.Standard.GetType = GetType(ClsASCE7_22)) AndAlso (ASCE?.Standard.Building.IsElevated) Then
                    CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Roof & Wall", "Floor"})))
                ElseIf (ASCE.Standard.Building.CurrentRoofType.IsCustomRoofUnits = True) And (ASCE.Building.CurrentRoofType.RoofTypeName.In({"Gabled"})) Then
                    ' Gabled roofs with custom roof units get two locations, and -Y is added
                    ' before +Y, so the result lists them in that order.
                    CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Roof -Y"})))
                    CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Roof +Y"})))
                Else
                    ' Every other building falls back to the combined roof and wall location.
                    CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Roof & Wall"})))
                End If

            Case GetType(ClsBin), GetType(ClsSilo), GetType(ClsTank)
                CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Bin/Silo/Wall"})))
            Case GetType(ClsCanopy)
                CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Canopy"})))
            Case GetType(ClsRoofPavers)
                CurrentActiveLocations.AddRange(Where(Function(x) x.CCLocation.In({"Roof Pavers"})))
        End Select
        Return CurrentActiveLocations
    End Function
    Public ReadOnly Property CCLocationList As IEnumerable(Of String)
        Get
            ' Names come from the filtered set, so stored locations that are not active for the
            ' current structure are left out.
            Return ActiveLocations.Select(Function(x) x.CCLocation)
        End Get
    End Property

    ''' <summary>
    ''' The description acts as the key for GetCCLocation, so a second Add with the same description
    ''' is ignored rather than replacing the first.
    ''' </summary>
    Public Overloads Sub Add(_Description As String, Optional ByVal _Building As ClsBuilding = Nothing)
        If Not Me.Any(Function(x) x.CCLocation = _Description) Then
            MyBase.Add(New ClsCC_Collection(_Description, _Building))
        End If
    End Sub

    Public Sub FileIO(Prefix As String)
        ' Keys depend on list position. With Prefix "X." the second entry uses "X.CCLocation.1.",
        ' so reordering entries changes which key each one reads and writes.
        ForEach(Sub(x) x.FileIO($"{Prefix}CCLocation.{ IndexOf(x) }{"."}"))
    End Sub

    Public Function HasItems() As Boolean
        ' Only active locations are checked, so items stored under inactive locations do not
        ' count.
        Return ActiveLocations.Any(Function(x) x.HasItems)
    End Function

    Public Function CountCCItems() As Integer
        Return ActiveLocations.Sum(Function(CCLoc) CCLoc.Count)
    End Function

    Public Function GetCCLocation(Description As String) As ClsCC_Collection
        ' Searches every stored location, not just the active ones, and returns Nothing when the
        ' description is absent.
        Return Me.FirstOrDefault(Function(CCLoc) CCLoc.CCLocation = Description)
    End Function
    Public Function GetBuilding(Description As String) As ClsBuilding
        Dim CCLoc = GetCCLocation(Description)
        ' Falls back to the standard's building when the location is missing or has no building of
        ' its own.
        Return If(CCLoc?.Building, ASCE?.Standard?.Building)
    End Function
End Class

<Serializable>
Public Class ClsCCUniqueArea_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsCCUniqueArea)
    Implements IUserInputs
    Public ReadOnly Property ListItems As List(Of Double)
        Get
            Dim Temp As New List(Of Double)
            For Each Item As ClsCCUniqueArea In Me
                ' Values are always taken in square feet, whatever units are shown to the user.
                Temp.Add(Item.Area.SquareFeet.Value)
            Next
            Return Temp
        End Get
    End Property

    Public Overrides Function Edit() As Boolean
        Return WPFUserInputDG.Edit(Me, "C&C Areas")
    End Function

    Public Overloads Sub Add(Area As Double)
        Me.Add(New ClsCCUniqueArea(Area))
    End Sub

    Public Sub FileIO(Prefix As String)
        ValretroFileIO.FileIOCollection(Of ClsCCUniqueArea)(Me, Prefix & "_CCUniqueArea_")
    End Sub

    Public Function ButtonText() As String
        Dim Output As String

        Dim areas As New List(Of String)
        Dim TempArea As New List(Of Double)
        If Me.Count > 0 Then
            For Each CCArea In Me
                ' Numeric duplicates are removed before sorting. Entries 20, 10 and 10 become {20,
                ' 10}, then sort to {10, 20}.
                Call TempArea.List_Add_Unique_Object(CCArea.Area.SquareFeet.Value)
            Next

            TempArea.Sort()

            For Each area In TempArea
                ' A second de-duplication works on the formatted strings, so values that format
                ' the same appear once.
                Call areas.List_Add_Unique_Object(PublicUnits.Unit.Area.Ft_m_2Flex.SendStrToForm(area))
            Next

            ' The label is the first string returned by List_to_String.
            Output = areas.List_to_String(1000)(0)
        Else
            Output = "Click to Enter"
        End If
        Return Output

    End Function
    Public Sub New()
        Header = "Unique Areas"
    End Sub

End Class

<Serializable>
Public Class ClsCCUniqueArea
    Inherits WPFNotificationsBase
    Implements IUserInput, IFileIO
    ''' <summary>
    ''' The area input is created with its feet and meters default set.
    ''' </summary>
    Private _Area As Units.Area = New Units.Area(Me, "Area", "Area", "Enter the unique area that is to be included in the Component and Cladding summary.") With {.SetDefaultFeetMeters = True}

#Region " User Inputs "
    Public Property Area As Units.Area
        Get
            Return _Area
        End Get
        Set(value As Units.Area)
            _Area = value
        End Set
    End Property
#End Region

    Public Sub New()
        Header = "Unique Areas"
    End Sub
    Public Sub New(UniqueArea As Double)
        Header = "Unique Areas"
        ' The supplied number is always stored as square feet.
        Area.SquareFeet.Value = UniqueArea
    End Sub

#Region " Interface Requirements "

    ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Area}
        End Get
    End Property

#End Region

    Public Overrides Sub FileIO(prefix As String)
        Area.SquareFeet.LineIO(prefix & "Area")
    End Sub

    ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim ClsOutput_Collection As New ClsOutput_Collection
            With ClsOutput_Collection
                .AddLineMulti("The Components and Cladding Summary produces a summary table with the pressures at certain Areas.  The application automatically determines the minimum areas that need to be included in the table in order to provide a comprehensive output.  If the user has other areas that they wish to specifically be considered in this summary, then those values are included here.  If the user happens to specify a duplicate area with one that is already being considered, it is of little consequence since all duplicates will be eliminated.  The specific order of the areas specified is also not important, the output will automatically be sorted in ascending order.")
                .AddBlank()
            End With
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Unique Areas", "Unique Areas", "", "", ClsOutput_Collection.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ClearErrorsAll()
        If Not DisableValidation Then
            ' While the flag is set, nested Validate calls skip their checks. It is cleared again
            ' once the check is done.
            DisableValidation = True

            ' A unique area must be strictly greater than zero.
            Area.SquareFeet.ValueMeets(">", 0)

            DisableValidation = False
        End If
    End Sub

End Class
