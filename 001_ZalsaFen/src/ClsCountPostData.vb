' Builds five numeric usage codes from the current standard, structure and settings and posts them
' together. Each Counter function joins fixed digit strings chosen by Select Case lookups. It then
' returns that string through an implicit String-to-Integer conversion, so any leading zeros are
' lost. CounterPostData evaluates the five functions and hands their results to
' PostClosingDataToSolo. All inputs come from shared ASCE state, so the codes reflect whatever is
' current when it runs.
Imports ZalsaDex

Public Class ClsCountPostData

    ''' <summary>
    ''' Version digits followed by code-name digits; e.g. V = 3 and CodeNameDigits "22" give "322",
    ''' returned as 322.
    ''' </summary>
    Private Function Counter1() As Integer

        Dim output As String

        Dim year As String = ASCE.Standard.CodeNameDigits

        Dim ver As Short = ASCE.Standard.V

        output = CStr(Convert.ToInt16(ver)) & year

        Return output

    End Function

    Private Function Counter2() As Integer

        Dim output As String
        ' First digit is 1 for the Building structure and 2 for every other structure.
        Dim libtype As String = If(ASCE.Standard.Structures.CurrentItem.Name = "Building", "1", "2")

        'Unit_Type
        Dim unittype As String = "00"
        ' Two-digit unit code; building subtypes and other structure kinds reuse the same numbers,
        ' so the leading library digit tells them apart, and an unmatched name stays "00".
        Select Case ASCE.Standard.Structures.CurrentItem.Name
            Case "Building"
                Select Case ASCE.Standard.Building.BuildingType
                    Case "Enclosed" : unittype = "01"
                    Case "Open" : unittype = "02"
                    Case "Partially Enclosed" : unittype = "03"
                    Case "L Shaped" : unittype = "04"
                    Case "Partially Open" : unittype = "05"
                End Select
            Case "Bin" : unittype = "01"
            Case "Canopy" : unittype = "02"
            Case "Chimney" : unittype = "03"
            Case "Open Sign" : unittype = "04"
            Case "Rooftop Equipment" : unittype = "05"
            Case "Silo" : unittype = "06"
            Case "Single Plane Open Frame" : unittype = "07"
            Case "Solar Panels on Roof" : unittype = "08"
            Case "Solid Sign" : unittype = "09"
            Case "Tank" : unittype = "10"
            Case "Trussed Tower" : unittype = "11"
            Case "Freestanding Wall" : unittype = "12"
            Case "Rigid Tile" : unittype = "13"
            Case "Garage & Rolling Doors" : unittype = "14"
            Case "Roof Pavers" : unittype = "15"
            Case "Solar Panels on Ground" : unittype = "16"
        End Select

        'PC type
        Dim comp As New Computer_Sys_Info
        ' OS, bitness and memory codes are appended at whatever width Computer_Sys_Info returns
        ' them.
        Dim ost As String = comp.Post_Code_OS.ToString
        Dim x64 As String = comp.Post_Code_64bit()
        Dim mem As String = comp.Post_Code_Memory()

        output = libtype & unittype & ost & x64 & mem

        Return output

    End Function

    Private Function Counter3() As Integer

        Dim output As String

        'Temprature&Wind
        Dim airtemp As String, lapsemov As String
        airtemp = "000"

        lapsemov = "0"

        ' The wind-analysis code and diaphragm flag apply only to buildings; other structures keep
        ' "000" and "0".
        If ASCE.Standard.Structures.CurrentItem.Name = "Building" Then

            ' Both sides are upper-cased and the field is trimmed, so matching ignores case and
            ' surrounding spaces; "Ch 27" alone maps the same as Part 1.
            Select Case ASCE.Standard.MWFRSType.ToUpper.Trim
                Case UCase("None") : airtemp = "000"
                Case UCase("Analytical") : airtemp = "021"
                Case UCase("Analytical Low-Rise") : airtemp = "022"
                Case UCase("Simplified") : airtemp = "020"
                Case UCase("Other") : airtemp = "023"
                Case UCase("Ch 27 Pt 1"), UCase("Ch 27") : airtemp = "271"
                Case UCase("Ch 27 Pt 2") : airtemp = "272"
                Case UCase("Ch 28 Pt 1"), UCase("Ch 28") : airtemp = "281"
                Case UCase("Ch 28 Pt 2") : airtemp = "282"
                Case UCase("FBC") : airtemp = "071"
            End Select

            lapsemov = If(ASCE.Standard.SimpleDiaphragm, "1", "0")
        End If

        Dim z As String
        ' Elevation mode digit; any unrecognised mode gives "0".
        Select Case ASCE.Settings.Elevs.ElevType.ToUpper
            Case UCase("Manual") : z = "3"
            Case UCase("Automatic") : z = "2"
            Case UCase("Mean Ht") : z = "1"
            Case Else : z = "0"
        End Select

        ' E.g. Mean Ht on a non-building structure gives "1" & "0" & "000" = "1000"; when z is "0"
        ' that leading zero vanishes in the Integer result.
        output = z & lapsemov & airtemp

        Return output

    End Function

    ''' <summary>
    ''' Component-and-cladding method, location count and two summary flags; e.g. a building using
    ''' Ch 30 Pt 2 with 12 locations, summary on and OH summary off yields "302" &amp; "012" &amp;
    ''' "1" &amp; "0" = 30201210.
    ''' </summary>
    Public Shared Function Counter4() As Integer

        Dim output As String

        'CC
        Dim ccreq As String
        ccreq = "300" 'NONE
        If ASCE.Standard.Structures.CurrentItem.Name = "Building" Then

            ' Unmatched types and non-building structures keep "300".
            Select Case ASCE.Standard.CCAnalysis.CCType.ToUpper.Trim
                Case "None".ToUpper.Trim : ccreq = "300" : ccreq = "300"
                Case "Ch 30 Pt 1".ToUpper.Trim : ccreq = "301"
                Case "Ch 30 Pt 2".ToUpper.Trim : ccreq = "302"
                Case "Ch 30 Pt 3".ToUpper.Trim : ccreq = "303"
                Case "Ch 30 Pt 3a".ToUpper.Trim : ccreq = "333"
                Case "Ch 30 Pt 4".ToUpper.Trim : ccreq = "304"
                Case "Ch 30 Pt 5".ToUpper.Trim : ccreq = "305"
                Case "Ch 30 Pt 6".ToUpper.Trim : ccreq = "306"
                Case "Ch 30 Pt 7".ToUpper.Trim : ccreq = "307"
                Case "FBC 17 Alt".ToUpper.Trim : ccreq = "317"
                Case "Ch 30 Pt 2a".ToUpper.Trim : ccreq = "402"
                Case "Ch 30 Pt 4a".ToUpper.Trim : ccreq = "404"
                Case "Simplified".ToUpper.Trim : ccreq = "110"
                Case "Analytical".ToUpper.Trim : ccreq = "121"
                Case "Low Rise".ToUpper.Trim : ccreq = "120"
                Case "Alternative".ToUpper.Trim : ccreq = "122"
                Case "Open".ToUpper.Trim : ccreq = "123"
                Case "Other".ToUpper.Trim : ccreq = "124"
            End Select
        End If

        'Loc_#
        Dim locnum As String
        locnum = "000" 'Locations

        If ASCE.Standard.Structures.CurrentItem.Name = "Building" Then

            ' Pads the active location count to three digits, e.g. 7 becomes "007".
            locnum = Format(CC.CCLocations.ActiveLocations.CountCCItems, "000")

        End If

        'Summary
        Dim info As String = If(CBool(ASCE.CCSettings.CCSummary) = True, "1", "0")

        Dim infoOH As String = If(CBool(ASCE.CCSettings.CCSummaryOH) = True, "1", "0")

        output = ccreq & locnum & info & infoOH

        Return output

    End Function

    ''' <summary>
    ''' Dynamic, topographic, override, reaction, altitude, unit and license digits, joined in that
    ''' order.
    ''' </summary>
    Private Function Counter5() As Integer

        Dim output As String

        'DYNAMIC TYPE
        Dim dyntype As String = If(ASCE.Settings.DynType = "Flexible", "1", "2")

        'HILL TYPE
        Dim hilltype As String = ""
        ' An unmatched hill type leaves an empty string, which shortens the code by one digit and
        ' shifts every later field.
        Select Case ASCE.Settings.Topographic.HillType.ToUpper
            Case UCase("No Obstruction") : hilltype = "0"
            Case UCase("3-D Axisymetrical Hill") : hilltype = "1"
            Case UCase("2-D RIDGE") : hilltype = "2"
            Case UCase("2-D ESCARPMENT") : hilltype = "3"
            Case UCase("Manual") : hilltype = "4"
        End Select

        'GENERAL
        Dim kzover As String = If(CBool(ASCE.Settings.Kdover), "1", "2")

        Dim govert As String = If(CBool(ASCE.Settings.Gover), "1", "2")

        ' Reaction display is 1 for detailed and 3 for summary; any other setting, and every
        ' non-building structure, gives 2.
        Dim alreac As String = If(
            ASCE.Standard.Structures.CurrentItem.Name = "Building",
            If(
                ASCE.Settings.ShowReacs = "Detailed",
                "1",
                If(
                    ASCE.Settings.ShowReacs = "Summary",
                    "3", "2")),
            "2")

        'Elevation
        Dim AltAbovSea As String = "0"
        ' The altitude digit is 2 for ASCE 7-05. For the later standards listed, it is 1 only when
        ' a building has a positive altitude above sea level. Any other standard gives 0.
        Select Case ASCE.StandardName
            Case "ASCE 7-05" : AltAbovSea = "2"
            Case "FBC 2017", "ASCE 7-10", "ASCE 7-16", "FBC 2020", "ASCE 7-22", "FBC 2023"
                AltAbovSea = If(
                    ASCE.Standard.Structures.CurrentItem.Name = "Building" _
                    AndAlso ASCE.Settings.AltAboveSea > 0,
                    "1", "2")
        End Select

        'Unit
        Dim unit As String = If(UnitsGlobal = "ENGLISH", "2", "1")

        'License_Type
        Dim licenseType As String = LicType

        ' The license type is appended as it is, so its width depends on LicType.
        output = dyntype & hilltype & kzover & govert & alreac & AltAbovSea & unit & licenseType

        Return output

    End Function

    Public Sub CounterPostData()

        ' Arguments are evaluated left to right, so the five codes are computed in order just
        ' before posting.
        PostClosingDataToSolo(Counter1(), Counter2(), Counter3(), Counter4(), Counter5())

    End Sub

End Class
