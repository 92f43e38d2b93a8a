' Presents the design wind speed input together with two helper buttons: one opens the online ASCE
' 7 hazard lookup and the other opens a modal speed-conversion window. The constructor builds a UI
' descriptor for each, tying it by NameOf to its backing property and, for the buttons, to a
' private click handler. UserInput returns the three descriptors, and Help hands them to
' HelpBuilder.Standard together with the explanatory text. The speed entry's enable state and
' tooltip are given as functions, so their result depends on LicenseLevel at the moment they are
' called.
Imports System.Windows
Imports ZalsaDex.PublicUnits.Unit.Velocity
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
<Serializable>
Public Class ClsWindSpeedHelp
    Inherits WPFNotificationsBase
    Implements IUserInput

    Public Sub New()
        ' The entry and WindSpeedButtonText both format through Mph_mPers, so the button text uses
        ' the same unit as the entry. The demo sentence is appended to the tooltip only when
        ' LicenseLevel equals "Demo".
        WindSpeedUI = New UIEntry(Me, NameOf(WindSpeed), PublicConst.UITypes.Velocity, Mph_mPers, "V", toolTip:="", memberName:="WindSpeedUI") With {
            .Description = "Design Wind Speed",
            .SetEnable = Function() LicenseLevel.NotIn("Demo"),
            .SetToolTip = Function() $"The wind speed (3 second gust at 10 m [33 ft] above grade) that is consistent with the standard being selected.{If(LicenseLevel = "Demo", " The demo version is limited to 80 mph.", "")}"
        }

        HazardToolUI = New UIButton(Me, NameOf(HazardTool), "Hazard", "ASCE 7 has an free Hazard Online Tool that allows a designer to look up wind parameters for locations in the United States.", memberName:="HazardToolUI") With {
            .Description = "ASCE 7 Online Hazard Tool",
             .ClickMethod = AddressOf HazardToolClick
        }

        ConversionUI = New UIButton(Me, NameOf(Conversion), "Conv", "This tool is used in a situation where you may have a wind speed that is a different basis (gust duration, reccurance interval, etc..) and you want to convert it to the basis used by the selected standard.  This tool will help you do that conversion based upon ASCE 7-10 Fig C26.5-1", memberName:="ConversionUI") With {
            .Description = "Wind Speed Conversions",
            .ClickMethod = AddressOf ConversionClick
            }
    End Sub


    Public Property WindSpeed As Double

    Public ReadOnly Property WindSpeedButtonText As String
        Get
            Return Mph_mPers.SendStrToForm(WindSpeed)
        End Get
    End Property
    Public Property WindSpeedUI As UIEntry

#Region "Hazard Tool"

    ''' <summary>
    ''' This is a fixed caption that HazardToolUI is bound to through NameOf(HazardTool); being
    ''' read-only with an initializer, it never changes.
    ''' </summary>
    Public ReadOnly Property HazardTool As String = "Visit Website"

    Public Property HazardToolUI As UIButton

    Private Sub HazardToolClick()
        ' Process.Start hands the address to the operating system, which opens it with the default
        ' handler for web links.
        Process.Start("https://asce7hazardtool.online/")
    End Sub

#End Region

#Region "Window Speed Conversion Tool"

    Public ReadOnly Property Conversion As String = "Conversion"

    Public Property ConversionUI As UIButton

    Private Sub ConversionClick()
        ' A fresh window is created on every click, and ShowDialog blocks until it closes. Nothing
        ' is read back from it afterwards, so a converted speed does not reach WindSpeed through
        ' this code.
        Dim ConversionWindow As New WPFWindConversion
        ConversionWindow.ShowDialog()
    End Sub

#End Region

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help passes this same collection to HelpBuilder.Standard, so an input added here
            ' also reaches the help builder.
            Return {WindSpeedUI, HazardToolUI, ConversionUI
                    }
        End Get
    End Property

    ''' <summary>
    ''' TOCLevel and the header alignment are not used here; they are forwarded unchanged to
    ''' HelpBuilder.Standard, while HelpContent supplies the page body.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IHelp.Help
        Get

            Dim HelpContent As ClsOutput_Collection = New ClsOutput_Collection()
            With HelpContent
                .AddLineMulti("Enter the wind speed on this window.  In most cases the wind speed will be a known parameter that is clearly provided for the construction site.  In instances where the wind speed is not clearly provided, there are some additional resources provided on this window.  ")
                .AddBlank()
                ' The wind-speed-basis note from HelpVConsistent comes last, after the
                ' introduction and a blank line.
                .Add(HelpVConsistent)
            End With

            Return HelpBuilder.Standard(UserInput, "Wind Speed", "Wind Speed", "", "The wind speed is an important parameter in the wind analysis, and for sites in the USA this value is usually provided in local building codes and/or by referencing the wind maps provided in ASCE 7.", HelpContent.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Function HelpVConsistent() As ClsOutput_Collection
        Dim Result As ClsOutput_Collection = New ClsOutput_Collection()
        With Result
            .AddLineMulti("Please note that the wind speed must be consistent with the standard selected.  Here is an article to explain the considerations that should be given for the wind speed specified:")
            .AddURL("Wind Speed Basis Article: ", "https://www.windsoftware.example/change-wind-speed/", "I feel the need to change wind speed")

        End With

        Return Result.With

    End Function
    Public Overrides Sub Validate()

    End Sub
End Class
