''' <summary>
''' A response-spectrum seismic standard that keeps most of its state in a ClsEQ_Response_Collection
''' and forwards values to it. The vertical acceleration, the live and operating mass factors, and
''' the horizontal and vertical seismic load collections are all passed through to that collection.
''' A button opens a grid editor on the collection and then revalidates. FileIO writes this class's
''' values under a "RESPONSE." prefix, then hands the extended prefix to the collection.
''' Calculations passes the FEA model to the collection's RespSpect. The constructor creates the
''' collection before any setter that writes into it can run.
''' </summary>
<Serializable> Public Class ClsEQ_ResponseNew : Inherits EQBase
  Implements IUserInput
  Implements ISeismicStandard
  Public Property EQResponse As String
    Get
      ' Reports the collection's item count rather than stored text. For example, three items
      ' gives "3 Entries", and an empty collection gives "0 Entries".
      If EQResponseList.HasItems Then Return $"{EQResponseList.Count} Entries" Else Return "0 Entries"
    End Get
    Set(ByVal value As String)
      ' The incoming value is discarded; the setter only raises change notification so the bound
      ' UI re-reads the count text.
      RaisePropertyChanged("EQResponse")
    End Set
  End Property

  Public Property EQResponseUI As UIButton
  Sub EQResponseClick()
    ' Opens the collection in an editable 950 by 450 grid. Validate runs afterward so the errors
    ' reflect the edits.
    WPFUserInputDG.Edit(EQResponseList, "Response Spectrum", 950, 450)
    Validate()
  End Sub
  Public Property Title As String
  Public Property TitleUI As UIEntry
  Public Property EQResponseList As ClsEQ_Response_Collection
  Private _VerticalAccel As Double
  Public Overridable Property VerticalAccel As Double
    Get
      Return _VerticalAccel
    End Get
    Set(ByVal Value As Double)
      _VerticalAccel = Value
      ' Each assignment is copied into the collection, so EQResponseList must already be assigned
      ' when this setter runs.
      EQResponseList.VerticalAccel = _VerticalAccel
      RaisePropertyChanged("VerticalAccel")
    End Set
  End Property
  Public Property VerticalAccelUI As UIEntry

  Public Overrides Property [Fac_Live] As Units.Dimensionless
  Public Overrides Property [Fac_Oper] As Units.Dimensionless

  Public Overrides Property SeismicLoads As ClsMembJointLoad_Collection
    Get
      Return EQResponseList.SeismicLoads
    End Get
    Set(value As ClsMembJointLoad_Collection)
      If EQResponseList Is Nothing Then Exit Property
      ' A Nothing value is replaced by an empty collection. An assignment made while
      ' EQResponseList is Nothing is ignored.
      If value Is Nothing Then EQResponseList.SeismicLoads = New ClsMembJointLoad_Collection Else EQResponseList.SeismicLoads = value
    End Set
  End Property
  Public Overrides Property SeismicLoadsVertical As ClsMembJointLoad_Collection
    Get
      Return EQResponseList.SeismicLoadsVertical
    End Get
    Set(value As ClsMembJointLoad_Collection)
      If EQResponseList Is Nothing Then Exit Property
      ' Same handling as the horizontal loads: Nothing becomes an empty collection.
      If value Is Nothing Then EQResponseList.SeismicLoadsVertical = New ClsMembJointLoad_Collection Else EQResponseList.SeismicLoadsVertical = value
    End Set
  End Property


  Public Overrides ReadOnly Property [UIEntries] As IEnumerable(Of IEntry)
    Get
      ' This order sets the display order; the two factor properties act as their own entries.
      Return {TitleUI, EQResponseUI, VerticalAccelUI, [Fac_Live], [Fac_Oper]}
    End Get
  End Property
  Public Overrides ReadOnly Property [Help](Optional ByVal TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
    Get
      Dim x As ClsOutput_Collection = New ClsOutput_Collection
      x.AddLineMulti("")
      Return HelpBuilders.HelpBuilder.Standard(UIEntries, $"Seismic Code: {DescriptionShort}", "", "", "", x.With, TOCLevel, HeaderTextHorizontalAlignment)
    End Get
  End Property
  Public Overrides Sub Validate()
    ClearErrorsAll()
    ' Lift analyses stop here, leaving all errors cleared.
    If GlobalVars.IsLiftAnalysis Then Exit Sub
    ' The collection's errors are recorded under the EQResponse name, the property bound to the
    ' button.
    GetErrors(EQResponseList, "EQResponse", Header, True)
  End Sub

  Public Overrides Sub FileIO(ByVal prefix As String) Implements ISeismicStandard.FileIO
    ' The caller's prefix is extended, so keys read like "...RESPONSE.VERTICALACCEL", and the
    ' collection sees the extended prefix.
    prefix &= "RESPONSE."
    ValretroFileIO.LineIO($"{prefix}VERTICALACCEL", VerticalAccel)
    [Fac_Live].Places3.LineIO($"{prefix}FAC_LIVE", 0.6)
    [Fac_Oper].Places3.LineIO($"{prefix}FAC_OPER", 0.6)
    EQResponseList.FileIO(prefix)
  End Sub

  Public Overloads Function Calculations(FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
    Return EQResponseList.RespSpect(FEA, 1)
  End Function

  Sub New()
    EQResponseUI = New UIButton(Me, NameOf(EQResponse), "EQ Response", "Checking the button", NameOf(EQResponseUI)) With {.Description = "Launch EQ Response", .ClickMethod = AddressOf EQResponseClick}
    Title = "Standard: Response Spectrum"
    TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Response Spectrum Analysis", NameOf(TitleUI)) With {.Description = Title}
    ' Must precede the factor entries, whose override setters write into this collection.
    EQResponseList = New ClsEQ_Response_Collection
    TT_Fac = ValretroFunctions.MultiLine({"Enter a factor to apply to loads specified for the consideration as seismic masses.",
                        "Enter 0 to have the load not considered as a seismic mass",
                        "Enter 1 to have 100% of the load to be considered as a seismic mass",
                        "Enter between 0 and 1 to have some fractional amount of the load considered as a seismic mass"})
    VerticalAccelUI = New UIEntry(Me, NameOf(VerticalAccel), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Acceleration.Gs, "Fac_Oper", TT_Fac, NameOf(VerticalAccelUI)) With {.Description = "Vertical Acceleration applied to Stack"}
    ' When the factor's base value is set, this lambda copies it into the collection, keeping the
    ' two in step.
    Fac_Live = New Units.Dimensionless(Me, NameOf(Fac_Live), "Factor to apply to Live loads to be treated as Mass", TT_Fac, PublicConst.Sign.UnSigned, NameOf(Fac_Live)) With {.BaseOverrideSet = Sub(x As ClsEQ_ResponseNew, Value As Double) x.EQResponseList.Fac_Live = Value}
    Fac_Oper = New Units.Dimensionless(Me, NameOf(Fac_Oper), "Factor to apply to operating loads to be treated as Masses", TT_Fac, PublicConst.Sign.UnSigned, NameOf(Fac_Oper)) With {.BaseOverrideSet = Sub(x As ClsEQ_ResponseNew, Value As Double) x.EQResponseList.Fac_Oper = Value}
    Code_Seismic = "Code_Seismic_Response"
    Header = "Seismic " & DescriptionShort
  End Sub

  Public Shadows Function Clone() As ClsEQ_ResponseNew
    Dim x As New ClsEQ_ResponseNew
    x.VerticalAccel = VerticalAccel
    ' Replaces the collection that was just given VerticalAccel. The copy therefore carries
    ' whatever vertical acceleration the source collection's clone holds.
    x.EQResponseList = EQResponseList.Clone
    CloneBase(x.With)
    Return x.With
  End Function
End Class
