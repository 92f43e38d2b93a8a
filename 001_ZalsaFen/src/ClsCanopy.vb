' Defines the canopy structure input for wind calculations, with three heights: mean roof height
' h, eave height he and canopy height hc. The constructors create these heights and set their
' defaults, and FileIO stores them under the structure's name. Validate checks that the heights
' are consistent and then refreshes the settings criteria and the 3D view. Panels turns he and hc
' into a wall panel and a canopy panel, and Ht and Struc_Elev_List report h as the single
' governing elevation.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Units
''' <summary>
''' Input Class for inputs related to the building structure
''' </summary>
<Serializable>
Public Class ClsCanopy
    Inherits ClsStructureBase
    Implements IUserInput
    Implements IStructure
    ''' <summary>
    ''' Each height is a Length entry owned by this object; the code reads and writes all three
    ''' through their Feet values.
    ''' </summary>
    Public Property H As Length
    Public Property He As Length
    Public Property Hc As Length

    ''' <summary>
    ''' The yield order sets the order of the entries on the input form, with the help button first.
    ''' </summary>
    Public Overrides ReadOnly Iterator Property UIEntries As IEnumerable(Of IEntry)
        Get
            Yield HelpButtonUI
            Yield H
            Yield He
            Yield Hc
        End Get
    End Property

    ''' <summary>
    ''' Builds the canopy-specific narrative, article link, figure and video, then hands them with
    ''' the UI entries to HelpBuilder.Standard, which produces the full help output.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim TOC As New ClsOutput_Collection
            TOC.AddLineMulti($"ASCE 7 has provisions for calculating wind load on a canopy which is attached to a building.  The canopy is designed using the components and cladding criteria for canopies.  Use the zones {Chr(34)}Upper Surface{Chr(34)} and {Chr(34)}Lower Surface{Chr(34)} to get pressures on separate surfaces, which would be used to design the fasteners on the top and soffit elements.  Use the zone {Chr(34)}Upr & Lwr Surf{Chr(34)} to get the pressures on the structure of the canopy, which would be used to design the joists, posts and building fasteners.")
            TOC.AddBlank()
            TOC.AddLineMulti("There is not any Main Wind Force Resisting System (MWFRS) criteria in Chapter 29 that addresses how to calculate wind loads for MWFRS on a canopy.  There is only criteria available in Chapter 30 for Components and Cladding (C&C) Part 4, and so please select Ch 30 Pt 4 to get wind pressures for the design of the canopy.")
            TOC.AddBlank()
            TOC.AddURL("Here is an article that goes into more detail for calculating wind loads on a canopy", "https://www.windtools.example/wind-load-on-a-canopy/", "Click to View Article")
            TOC.AddBlank()
            TOC.AddImage("A716_Fig30_11_1_CC")
            TOC.AddBlank() : TOC.AddVideo("2YqKtRC-m-g")
            TOC.AddBlank()
            Return HelpBuilder.Standard(UIEntries, "Canopy", "Canopy", ,, TOC, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' H must exceed zero. He and Hc are each checked against the other, so the same he/hc conflict
    ''' is flagged on both entries.
    ''' </summary>
    Public Overrides Sub Validate()
        H.Feet.ValueMeets(">",, ,,, 0.01)

        He.Feet.ValueMeets(">=", Hc.Feet, "he must be >= hc",,, 0.01)
        Hc.Feet.ValueMeets("<=", He.Feet, "hc must be <= he",,, 0.01)
        ' Runs only when an ASCE object exists, because of the null-conditional call. The viewer
        ' update follows so the drawing reflects the new heights.
        MainMenuGlobal.ASCE?.Settings.ValidateCriteria()
        EyeShotWind1.UpdateEyeshot()


    End Sub


    ''' <summary>
    ''' The defaults hc = 8, he = 12 and h = 15 satisfy hc &lt;= he and h &gt; 0, so a new canopy
    ''' passes Validate.
    ''' </summary>
    Sub New()
        H = New Length(Me, "h", "Mean Building Roof Height", "The mean roof height of the building which should be greater than 'he'.  It is used to validate whether the calculations meet the limitations and also used to calculate the pressure qh.") With {.SetDefaultFeetMeters = True}
        He = New Length(Me, "he", "Mean Eave Height", "The mean eave height from grade to the bottom of the eave.  It should be greater than the height of the canopy 'hc'.") With {.SetDefaultFeetMeters = True}
        Hc = New Length(Me, "hc", "Mean canopy height", "The mean height of the canopy.  The ASCE 7 standard assumes that it is flat.") With {.SetDefaultFeetMeters = True}
        Hc.Feet.Value = 8
        He.Feet.Value = 12
        H.Feet.Value = 15
        Name = "Canopy"
        TTip = MultiLine({"Canopy overhang which is connected to the wall of a building."})
        GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/Canopy.png"}
        Header = Name
        UpdateHelp(Name)
    End Sub

    ''' <summary>
    ''' The parameters come in the order h, hc, he, which is not the order the properties are
    ''' declared in. Unlike the parameterless constructor, this one sets no Name, tooltip or grid
    ''' image before using Name.
    ''' </summary>
    Sub New(_h As Double, _hc As Double, _he As Double)
        H = New Length(Me, "h", "Mean Building Roof Height", "The mean roof height of the building which should be greater than 'he'.  It is used to validate whether the calculations meet the limitations and also used to calculate the pressure qh.") With {.SetDefaultFeetMeters = True}
        He = New Length(Me, "he", "Mean Eave Height", "The mean eave height from grade to the bottom of the eave.  It should be greater than the height of the canopy 'hc'.") With {.SetDefaultFeetMeters = True}
        Hc = New Length(Me, "hc", "Mean canopy height", "The mean height of the canopy.  The ASCE 7 standard assumes that it is flat.") With {.SetDefaultFeetMeters = True}
        H.Feet.Value = _h
        Hc.Feet.Value = _hc
        He.Feet.Value = _he
        Header = Name
        UpdateHelp(Name)
    End Sub

    Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
        ' Spaces are stripped from Name, so a prefix "P." with Name "Canopy" gives the keys
        ' "P.Canopy.he", "P.Canopy.hc" and "P.Canopy.h".
        prefix &= $"{Name.Replace(" ", "")}."
        ' The defaults passed here (12, 8, 15) match the parameterless constructor's defaults.
        He.Feet.LineIO($"{prefix}he", 12)
        Hc.Feet.LineIO($"{prefix}hc", 8)
        H.Feet.LineIO($"{prefix}h", 15)
    End Sub

    Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        Dim output As New ClsOutput_Collection
        output.AddHdr(0, "Building Inputs", "Building Inputs")
        output.Add(InputEchoBuilder.Standard(Me))
        Return output
    End Function

    ''' <summary>
    ''' Writes h to Output only when a collection is supplied, and always returns h in feet.
    ''' </summary>
    Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        Output?.Add("h", "Overall height of structure above grade", H.Feet, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Return H.Feet
    End Function

    ''' <summary>
    ''' Gets the panels for the structure
    ''' </summary>
    ''' <returns>Panel collection w/ the panels for this structure</returns>
    Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        ' The first panel is a wall in the x = 0 plane spanning y from -he to he and z from 0 to
        ' he. With the defaults that is 24 ft wide and 12 ft tall.
        Dim p As New ClsPanel_Collection
        Dim p1 As New ClsPanel
        p1.PtLwrLeft = New devDept.Geometry.Point3D(0, -He.Feet, 0)
        p1.PtLwrRight = New devDept.Geometry.Point3D(0, He.Feet, 0)
        p1.PtUprLeft = New devDept.Geometry.Point3D(0, -He.Feet, He.Feet)
        p1.PtUprRight = New devDept.Geometry.Point3D(0, He.Feet, He.Feet)
        p1.Shape = "Trapezoid"
        p1.Location = "Canopy"
        p1.Desc = "Canopy"
        ' The same p1 is mutated for the second panel, so a clone is added to keep the first
        ' panel's corners.
        p.Add(p1.Clone)
        ' The second panel is the horizontal canopy at z = hc, reaching out to x = hc and spanning
        ' y from -hc to hc. With the defaults that is 8 ft deep by 16 ft wide at 8 ft up.
        p1.PtLwrLeft = New devDept.Geometry.Point3D(0, -Hc.Feet, Hc.Feet)
        p1.PtLwrRight = New devDept.Geometry.Point3D(0, Hc.Feet, Hc.Feet)
        p1.PtUprLeft = New devDept.Geometry.Point3D(Hc.Feet, -Hc.Feet, Hc.Feet)
        p1.PtUprRight = New devDept.Geometry.Point3D(Hc.Feet, Hc.Feet, Hc.Feet)
        p1.Shape = "Trapezoid"
        p1.Location = "Canopy"
        p1.Desc = "Canopy"
        p.Add(p1.Clone)


        Return p
    End Function

    ''' <summary>
    ''' Returns a one-element list holding h, taken from Ht with no output collection.
    ''' </summary>
    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        Return {Ht()}
    End Function
End Class
