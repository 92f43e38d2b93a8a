' Holds one corrosion-allowance entry of a riser: an elevation marking the top of its range and
' the allowance that applies from there down. Setting either value runs Validate, which uses
' DisableValidation to block re-entry, then runs this item's own checks and then ValidateParent.
' The first item's elevation is tied to the riser height when read. The FindThickness delegate,
' which the collection's InsertItem copies into each item it inserts, supplies the pipe thickness
' so the allowance can be checked against it. FileIO reads or writes the two backing fields under
' keys built from a prefix.
Imports System.ComponentModel
Imports ZalsaDex.RiserDims

''' <summary>
''' Holds information regarding the corrosion allowance
''' </summary>
<Serializable()>
Public Class ClsCorrosion : Inherits WPFNotificationsBaseRiser : Implements IUserInput, IElevation, ValretroFileIO.IFileIO

#Region "SUBROUTINES"

    ''' <summary>
    ''' Validate the current parameters
    ''' </summary>
    Public Sub ValidateMicro()

        ' Errors are cleared first so that messages from earlier values do not survive a new
        ' check.
        ClearErrorsAll()

        ' If Riser is Nothing, the interpolated value is empty and the header reads " Corrosion".
        Header = $"{Riser?.RiserType} Corrosion"

        'Elevation
        ValidateElevation(NameOf(Elevation), Elevation, Header)
        ' Elevation must be above zero. The first item always passes on a positive riser height
        ' because the getter returns RiserHt().
        ValueMeets(NameOf(Elevation), Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header, "",, False, 0.01)

        'Corrosion
        ValueMeets(NameOf(Corrosion), Corrosion, "<=", 0.125, PublicUnits.Unit.Length.In_mm, Header, "", False, True, 0.001)
        ' The thickness check is skipped when no delegate has been assigned, for example on an
        ' item that has not yet been inserted into a collection.
        If FindThickness IsNot Nothing Then
            Dim Thickness As Units.Length = FindThickness.Invoke(Elevation, False, 0)
            ' The check is strict and is compared in inches. For example, a thickness of 0.1 in
            ' with a corrosion of 0.1 in passes the 0.125 cap above but fails here with "Exceeds
            ' Thickness".
            ValueMeets(NameOf(Corrosion), Corrosion, "<", Thickness.Inches.Value, PublicUnits.Unit.Length.In_mm, Header, "Exceeds Thickness", , False, 0.001)
        End If

        ' Notifies listeners of Elevation after the errors have been recorded, so bound views
        ' re-read the value and its errors.
        RaisePropertyChanged(NameOf(Elevation))

    End Sub
    ''' <summary>
    ''' Validate the UserInput (entry)
    ''' </summary>
    Public Overrides Sub Validate()

        ClearErrorsAll()

        ' When Riser is Nothing, Not Riser?.Include evaluates to Nothing, which If treats as
        ' false, so validation still runs. It stops only when a pass is already in progress or the
        ' riser is explicitly excluded.
        If DisableValidation OrElse Not Riser?.Include Then Exit Sub
        ' The flag stays set for the whole pass, so setters reached during the pass do not start a
        ' nested validation.
        DisableValidation = True

        ValidateMicro()

        ValidateParent()

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Regularly scheduled initialization
    ''' </summary>
    Public Sub New()

        ' SetEnable makes the elevation entry editable only on items after the first, because the
        ' first item's elevation always follows the riser height.
        ElevationUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3,
                                  "Elevation",
                                  $"Enter the elevation for the top of the diameter range.  The diameter is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the diameter will be as specified on this level, until you go down to the next diameter specified.  For example, entering the diameter:{Environment.NewLine}{Environment.NewLine} 100 ft    0.25 in{Environment.NewLine} 50 ft     0.375 in{Environment.NewLine}{Environment.NewLine}This will indicate that the 0.25 inch diameter extends from 100 to 50, and then 0.375 inch from 50 to the bottom of the stack.",
                                  NameOf(ElevationUI)) With {.SetEnable = Function(x As ClsCorrosion) x.IsNotFirstItem}

        CorrosionUI = New UIEntry(Me, NameOf(Corrosion), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm,
                                  $"Corrosion{Environment.NewLine}Allowance",
                                  $"Enter the elevation for the top of the Corrosion Allowance range.  The Corrosion Allowance is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the Corrosion Allowance will be as specified on this level, until you go down to the next Corrosion Allowance specified.  For example, entering the Corrosion Allowance values:{Environment.NewLine}{Environment.NewLine}100 ft    0.0625 in{Environment.NewLine} 50 ft     0.125{Environment.NewLine}{Environment.NewLine}in will indicate that the 0.0625 inch Corrosion Allowance extends from 100 to 50, and then 0.125 inch from 50 to the bottom of the stack.",
                                  NameOf(CorrosionUI))

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Regularly scheduled initialization
    ''' </summary>
    ''' <param name="_Elevation">Elevation</param>
    ''' <param name="_Corrosion">Corrosion thickness</param>
    ''' <param name="_Parent">Parent object</param>
    Public Sub New(ByVal _Elevation As Double, ByVal _Corrosion As Double, ByVal _Parent As Object)

        ElevationUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3,
                                  "Elevation",
                                  $"Enter the elevation for the top of the diameter range.  The diameter is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the diameter will be as specified on this level, until you go down to the next diameter specified.  For example, entering the diameter:{Environment.NewLine}{Environment.NewLine} 100 ft    0.25 in{Environment.NewLine} 50 ft     0.375 in{Environment.NewLine}{Environment.NewLine}This will indicate that the 0.25 inch diameter extends from 100 to 50, and then 0.375 inch from 50 to the bottom of the stack.",
                                  NameOf(ElevationUI)) With {.SetEnable = Function(x As ClsCorrosion) x.IsNotFirstItem}

        CorrosionUI = New UIEntry(Me, NameOf(Corrosion), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm,
                                  $"Corrosion{Environment.NewLine}Allowance",
                                  $"Enter the elevation for the top of the Corrosion Allowance range.  The Corrosion Allowance is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the Corrosion Allowance will be as specified on this level, until you go down to the next Corrosion Allowance specified.  For example, entering the Corrosion Allowance values:{Environment.NewLine}{Environment.NewLine}100 ft    0.0625 in{Environment.NewLine} 50 ft     0.125{Environment.NewLine}{Environment.NewLine}in will indicate that the 0.0625 inch Corrosion Allowance extends from 100 to 50, and then 0.125 inch from 50 to the bottom of the stack.",
                                  NameOf(CorrosionUI))

        ' Parent is assigned before the property setters, which call Validate and read IsFirstItem
        ' and Riser.
        Parent = _Parent

        Elevation = _Elevation
        Corrosion = _Corrosion

        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Read or write the parameters from/to file
    ''' </summary>
    ''' <param name="prefix">Designator name</param>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements ValretroFileIO.IFileIO.FileIO

        ' Because the backing fields are passed, a read here does not go through the setters. It
        ' therefore raises no change notification and starts no validation by itself.
        LineIO(prefix & "Elev", _Elevation)
        LineIO(prefix & "Cor", _Corrosion)

    End Sub

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' These fields are excluded from binary serialization, so the values persist only through
    ''' FileIO.
    ''' </summary>
    <NonSerialized>
    Private _Elevation As Double
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            ' Each read overwrites the stored value for the first item. For example, a riser
            ' height of 100 and a stored 80 returns 100.
            If IsFirstItem() Then _Elevation = RiserHt()
            Return _Elevation
        End Get
        Set(ByVal Value As Double)
            _Elevation = Value
            RaisePropertyChanged(NameOf(Elevation))
            ' Validation runs after the change notification, and it runs even if the new value
            ' equals the old one.
            Validate()
        End Set
    End Property
    Public Property ElevationUI As UIEntry

    <NonSerialized>
    Private _Corrosion As Double
    ''' <summary>
    ''' Get or set corrosion allowance
    ''' </summary>
    Public Property Corrosion As Double
        Get
            Return _Corrosion
        End Get
        Set(ByVal Value As Double)
            _Corrosion = Value
            ' The corrosion setter raises no change notification of its own. Validate re-raises
            ' only the Elevation notification.
            Validate()
        End Set
    End Property
    Public Property CorrosionUI As UIEntry

    ''' <summary>
    ''' Get the input variables required on the UI
    ''' </summary>
    ''' <returns>Collection of UserInput objects</returns>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The help below is built from this same sequence, so both follow the order elevation
            ' then corrosion.
            Return {ElevationUI, CorrosionUI}
        End Get
    End Property
    ''' <summary>
    ''' Get the help for the inputs
    ''' </summary>
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The title, header and entries come from UserInput, while the caller controls the
            ' table-of-contents level and the alignment.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Corrosion Allowance", "Corrosion Allowance", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Find the pipe thickness
    ''' </summary>
    Public Property FindThickness As ClsRiserDims.FindThicknessDelegate


#End Region

End Class
