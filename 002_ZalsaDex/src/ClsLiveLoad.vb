''' <summary>
''' Holds the live-load pressure applied to platforms, defaulting to 100, and exposes it through a
''' single UIEntry with a multi-line tooltip built in the constructor. FileIO saves the value under
''' the caller's prefix plus "LIVELOAD", and Validate performs no checks.
''' </summary>
<Serializable>
Public Class ClsLiveLoad
    Inherits WPFNotificationsBase
    Implements IUserInput
    Public Property Live_Load As Double
    Public Property Live_LoadUI As UIEntry
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Live_LoadUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help

        Get
            Dim Item As New ClsOutput_Collection

            Item.AddLineMulti("", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

            ' Help is built from a new ClsLiveLoad, not from this instance, and adds one empty
            ' left-aligned line.
            Return HelpBuilders.HelpBuilder.Standard(New ClsLiveLoad, "", "", "", "", Item.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get

    End Property
    Public TT_Text_LiveLoad As String
    Public Overrides Sub Validate()
    End Sub
    Public Sub New()
        TT_Text_LiveLoad = MultiLine({"Live load pressure applied to platforms.",
                                      "A conservative value that is typically used",
                                      "Is 100 psf [4.78 Kpa]"})
        ' The entry names the Live_Load property by string, so the property and that name must
        ' stay in step.
        Live_LoadUI = New UIEntry(Me, "Live_Load", PublicConst.UITypes.DoubleU, PublicUnits.Unit.WindPress.Psf_KPa, "LiveLoad", TT_Text_LiveLoad, "Live_LoadUI") With {.Description = "Live Load pressure applied to platforms"}
        ' Set after the entry exists. The unit is Psf_KPa, and the tooltip gives 100 psf.
        Live_Load = 100
    End Sub
    Public Sub SetAll(_Live_Load As Double)
        Live_Load = _Live_Load
    End Sub
    Public Overrides Sub FileIO(prefix As String)
        ' Only Live_Load is written. The entry itself holds no separate stored state here.
        LineIO(prefix + "LIVELOAD", Live_Load, 0.0)
    End Sub
End Class
