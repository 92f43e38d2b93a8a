' ClsFieldWeld holds one field-weld elevation. Every assignment to Elevation re-runs Validate,
' which checks that the elevation is above 0 and below RiserHt and then validates the parent.
' ClsFieldWeld_Collection holds the welds and checks in Validate that they are in descending
' order. FileIO reads or writes a count line followed by one indexed elevation line per weld; when
' writing a lift extraction, it keeps only the welds inside the lift window. InputEcho reports the
' elevations sorted in descending order, Entities exposes them as elevation entities, and
' InsertItem sets each weld's Parent so that ValidateParent reaches the collection.
Imports ZalsaDex.Reports.Add
Imports ClosedXML.Excel

''' <summary>
''' Container class to hold Field weld elevations
''' </summary>
<Serializable()>
Public Class ClsFieldWeld
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput, IElevation

    Private _Elevation As Double

    ''' <summary>
    ''' Element's elevation in the system of units
    ''' </summary>
    ''' <returns></returns>
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            Return _Elevation
        End Get
        Set(Value As Double)
            ' Storing the value and then calling Validate means every assignment, including one
            ' from a constructor or file read, re-checks the limits.
            _Elevation = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Set ElevUI Property
    ''' </summary>
    Public Property ElevUI As UIEntry

    Public Property WeldType As String

    Public Overrides Sub Validate()
        ClearErrorsAll()
        Dim UIName = "Field Weld"

        ' The weld must lie strictly between the base (0) and RiserHt.
        ValueMeets("Elevation",
                   Elevation,
                   "<",
                   RiserHt,
                   PublicUnits.Unit.Elevation.Flex3,
                   UIName,
                   , True)

        ValueMeets("Elevation",
                   Elevation,
                   ">",
                   0,
                   PublicUnits.Unit.Elevation.Flex3,
                   UIName)

        ' The change notice is raised before the parent is validated, so the parent sees the
        ' updated elevation.
        RaisePropertyChanged("Elevation")
        ValidateParent()
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Only the elevation is editable; WeldType is never shown in the editor.
            Return {Me.ElevUI}
        End Get
    End Property

    Public Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Beginning = New ClsOutput_Collection()
            Beginning.AddLineMulti("This screen is used to enter the elevations on the stack where field welds occur.  A field weld is meant to designate a stack body splice where two shop fabricated sections will be welded together in the field.  For example, " &
                                  "consider a stack that is 30 m tall and the designer intends to ship the stack in two 15 m long sections.  When this stack arrives at the field, these two stack sections would be welded together.  In this situation, the user would enter Elevation 15 m" &
                                  " as the field weld location.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Beginning.AddBlank()
            Beginning.AddLineMulti("Designating a field weld only impacts the weights of the lifting sections that are calculated by ValretroStack.  At this time there is no other design check on the field weld itself, the software assumes that the field weld has been designed to be at least as strong as the original shell without welds. " &
                                  " The Field welds elevations should be entered in descending order from the highest to lowest level on the stack.  If the elevations are not entered in descending order then they will automatically be placed into descending order upon close. ",
                                   Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Return HelpBuilders.HelpBuilder.Standard(Me.UserInput, "Field Weld", "Field Weld", "", "", Beginning.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Field Weld Container Class Constructor
    ''' </summary>
    Public Sub New()
        ' This constructor does not assign Elevation, so the field keeps its default and Validate
        ' is not run.
        ElevUI = New UIEntry(Me,
                             "Elevation",
                             PublicConst.UITypes.DoubleU,
                             PublicUnits.Unit.Elevation.Flex3,
                             "Field Weld Elevation",
                             "Enter the elevation on the stack where the field welds are to be  located.  This elevation must be between the top and bottom of " &
                             "the stack and should be entered in descending order.",
                             "ElevUI")

    End Sub

    Public Sub New(_Elev As Double, _WeldType As String)
        ElevUI = New UIEntry(Me,
                             "Elevation",
                             PublicConst.UITypes.DoubleU,
                             PublicUnits.Unit.Elevation.Flex3,
                             "Field Weld Elevation",
                             "Enter the elevation on the stack where the field welds are to be  located.  This elevation must be between the top and bottom of " &
                             "the stack and should be entered in descending order.",
                             "ElevUI")
        ' ElevUI must exist before this assignment, because the Elevation setter runs Validate.
        Elevation = _Elev
        WeldType = _WeldType
    End Sub

End Class

''' <summary>
''' Container class to hold collection of Field Weld elevations
''' </summary>
<Serializable()>
Public Class ClsFieldWeld_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsFieldWeld)
    Implements IUserInputs, IElevationEntities, IInputEcho, ValretroFileIO.IFileIO

    Public Sub New()
        ' This layer name matches the one given to each entity in Entities.
        LayerElevations = "Elevations Field Welds"
    End Sub

    Public Overloads Sub Add(Elev As Double, WeldType As String)
        ' Goes through InsertItem, so the new weld gets its Parent set.
        MyBase.Add(New ClsFieldWeld(Elev, WeldType))
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim Ref = DirectCast(Me, IUserInputs)
        Return WPFUserInputDG.Edit(Ref, "Field Welds", 550, 450, True, False, Nothing)
    End Function

    Public Overrides Sub Validate()
        ' Checks that the elevations are in descending order.
        ElevationHelper.ValidateElevationsDescending(Me, "Elevation")
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    Public Sub FileIO(Prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        ' On read, existing welds are cleared so the file contents replace them instead of being
        ' appended. This also leaves Count at 0, so the extraction loop below adds nothing when
        ' reading.
        If ValretroFileIO.ReadOrWrite = "READ" Then
            Clear()
        End If

        Dim FWCount = Count
        Dim Include As New List(Of Boolean)

        ' For a lift extraction, only welds in the window (Bottom, Top] are counted. For example,
        ' with Bottom 10, Top 30 and welds at 40, 30, 20 and 10, Include becomes False, True,
        ' True, False and FWCount becomes 2.
        If LiftExtraction.Extract Then

            FWCount = 0

            For i = 0 To Count - 1

                With Item(i)

                    If .Elevation <= LiftExtraction.Top And .Elevation > LiftExtraction.Bottom Then
                        Include.Add(True)
                    Else
                        Include.Add(False)
                    End If

                    If Include(Include.Count - 1) Then FWCount += 1

                End With

            Next
        End If

        'Write/Read number of field welds to/from file
        LineIO($"{Prefix}_FieldWeld", FWCount, 0)

        'Set all items within the LiftExtraction envelope to True
        If ValretroFileIO.ReadOrWrite = "READ" _
        Or
              (ValretroFileIO.ReadOrWrite = "WRITE" And Not LiftExtraction.Extract) Then

            ' When reading, or when writing without extraction, every one of the FWCount entries
            ' is marked for inclusion.
            For i = 0 To FWCount - 1
                Include.Add(True)
            Next

        End If

        'Loop through field welds and input or output
        Dim Idx = -1

        ' When writing an extraction, the loop walks all items while Include skips those outside
        ' the window.
        If ValretroFileIO.ReadOrWrite = "WRITE" And LiftExtraction.Extract Then
            FWCount = Count
        End If

        ' Idx counts only the included welds, so the labels run 0 to FWCount-1 and match the count
        ' line. In the example above, 30 and 20 become _FieldWeld_0_ and _FieldWeld_1_.
        For i = 0 To FWCount - 1

            ' A fresh weld is used as the target when reading; when writing, it is replaced by the
            ' existing item.
            Dim FW = New ClsFieldWeld

            If ValretroFileIO.ReadOrWrite = "WRITE" Then FW = Item(i)

            With FW

                'Label Field Weld name (i.e. _FieldWeld_0_)

                If Include(i) Then
                    Idx = Idx + 1

                    Dim Lbl = $"{Prefix}_FieldWeld_{Idx}_"

                    LineIO($"{Lbl}Elev", .Elevation, 0)

                End If
            End With

            ' Each weld read from the file is appended through InsertItem, which sets its Parent.
            If ValretroFileIO.ReadOrWrite = "READ" Then Add(FW)

        Next

    End Sub

    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        Dim InputEchoTable = New ClsOutput_Collection()

        ' An empty collection gives an empty section with no header.
        If Count = 0 Then
            Return InputEchoTable
        Else
            InputEchoTable.AddHdr(TOCLevel,
                                  $"{Riser().RiserType}Field Weld(s)",
                                  $"{Riser().RiserType}Field Weld(s):",
                                  "",
                                  "NEUTRAL",
                                  System.Windows.HorizontalAlignment.Left,
                                  Nothing,
                                  12,
                                  General.HTMLFontStyle.Bold)
        End If

        ' The elevations are copied and sorted for the report only; the collection's own order is
        ' unchanged.
        Dim ElevList = (From FW In Me Select FW.Elevation).ToList()

        List_Sort_Descending(ElevList)

        Dim TblData = New ClsTableData(Me, TOCLevel + 1, $"{Riser().RiserType}Field Weld Elevations", Nothing, "", False, False, True)

        TblData.Cols.AddDouble("Field Weld Elevations", "", PublicUnits.Unit.Elevation.Places3, ElevList)

        InputEchoTable.Add(TblData.Output(Nothing, True))

        Return InputEchoTable
    End Function

    Public Sub SortDescending()
        ' The new order is taken from a list built from the clone before any Item(i) is
        ' reassigned, so the reassignments do not disturb the sequence being read.
        Dim RiserClone = Me.Clone()
        Dim sortedItems = RiserClone.OrderByDescending(Function(x) x.Elevation).ToList()
        For i = 0 To sortedItems.Count - 1
            Item(i) = sortedItems(i)
        Next
    End Sub

    ''' <summary>
    ''' Override Default Insert to Intercept Call
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="item"></param>
    ''' <remarks>Intercept Insert and execute additional code specified in overridden function</remarks>
    Protected Overrides Sub InsertItem(index As Integer, item As ClsFieldWeld)
        ' Parent is set before insertion, so validation triggered from the weld can reach this
        ' collection.
        item.Parent = Me
        MyBase.InsertItem(index, item)
    End Sub

    Public ReadOnly Property Entities As ElevationEntities Implements IElevationEntities.Entities
        Get
            ' AddUnique means welds at the same elevation produce a single entity.
            If Me.HasItems Then
                Dim Ents As New ElevationEntities
                For Each FW In Me
                    Ents.AddUnique(New ElevationEntity(FW.Elevation, "Field Weld", "Elevations Field Welds"))
                Next
                Return Ents
            Else
                Return New ElevationEntities
            End If
        End Get
    End Property

End Class
