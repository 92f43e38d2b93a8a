' Builds the version-history listing as one ClsOutput_Collection, with one block per release,
' starting at the highest version number and working down. GetVersionHistory creates the outer
' collection and adds releases 1077 through 1059 from ValretroFunctions.VersionRelease. Each of
' those calls takes the version number, the release-date text and an array of change descriptions.
' It then adds releases 1058 through 1041, each built by its own private helper. Each helper fills
' a fresh collection with a header, bullet lines and blank entries, then returns Output.With. No
' state is kept between calls, so every call rebuilds the whole history.
Imports System.Windows
Imports ZalsaDex

''' <summary>
''' As a Module its members are reached without an instance. Only GetVersionHistory is Public, so
''' callers can get the complete history but never a single older release on its own.
''' </summary>
Public Module LugVersionHistory
    ''' <summary>
    ''' The outer collection is created anew on each call, and its items are themselves per-version
    ''' collections. The Add calls run from the highest version down to the lowest, so anything that
    ''' lists the items in insertion order shows the newest release first. Any new Add call must
    ''' keep that descending order.
    ''' </summary>
    Public Function GetVersionHistory() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection

        ' This is the newest release. A new release goes above this call, with the next higher
        ' number, so the descending order is kept. Each string in the array is one change
        ' description; here three strings give three entries for version 1077.
        Output.Add(ValretroFunctions.VersionRelease(1077, "May 22, 2025",
            {"Fix validation issues for Twk & Twa",
             "Fix issue with missing report sections",
             "Fix issue with table headers missing from WRC"
            }))

        ' Same argument shape as above: version number, release-date text, then the array of
        ' change descriptions for that release.
        Output.Add(ValretroFunctions.VersionRelease(1076, "May 13, 2025",
            {"Performance Improvements",
             "Improve Report Window",
             "Improve Report Layout"
            }))

        ' The second description is one array element even though it reads as a full sentence with
        ' a reason; VersionRelease receives it whole.
        Output.Add(ValretroFunctions.VersionRelease(1075, "April 4, 2025",
            {"OPF side load added to the shackle checks",
             "Cheek plates use 1/2 of total load on the lug since there are 2"
            }))

        Output.Add(ValretroFunctions.VersionRelease(1074, "March 21, 2025",
            {"Trunnion and Stub needed new Override of Allowable Local Stress added",
             "The proper plane for In-Plane loads was not correct for Stub and Trunnion",
             "Fix bug with loads input when having a value in OPF"
            }))

        ' Five elements here, so release 1073 carries five change descriptions.
        Output.Add(ValretroFunctions.VersionRelease(1073, "March 18, 2025",
            {"Fix issues with shackles",
             "Fix issues with lift validation",
             "Fix graphical issues with lift",
             "Added local stress options to override allowable stress used",
             "Fix issue with ibeam transverse lug causing crash"
            }))

        ' At nine elements this is the longest array among the VersionRelease calls. Several
        ' elements are long multi-sentence texts, and each still counts as a single description
        ' because commas separate elements only between the quoted strings.
        Output.Add(ValretroFunctions.VersionRelease(1072, "March 14, 2025",
            {"Add Out-Of-Plane load factor that automatically considers a % of in-plane loads acting out of plane on the lug.",
             "WRC Correct load transformation for Cylinder Transverse type of lug",
             "WRC Correct formula displayed for Rm (Value was correct)",
             "Local Stress basis not being retrieved for Cylinder Longitudinal and Cylinder Transverse configurations",
             "Local Line load stress not being checked for Cylinder Longitudinal",
             "Bednar Line Loads had incorrect axes defined for Cylinder long lug",
             "WRC 537 Corrected to match intent of the standard, which will lead to different results than past analysis. The changes have resulted in some cases where the local stress is larger, and others where it is smaller.",
             "Lifting System wouldn't allow you to rotate lugs",
             "Lifting system used lug loads for last lug, rather than the loads calculated for that particular lug"
            }))

        ' The quotes inside the fifth element are single quotes, so they stay part of the text and
        ' do not end the VB string.
        Output.Add(ValretroFunctions.VersionRelease(1071, "March 04, 2025",
            {"Lug Pair with an off-center hole (W2<>0) would not display correctly",
             "Stub configuration added Full Penetration option for Keeper Plates and Lug Pipe Attachment",
             "Stub add ability to specify Inner and Outer Keeper plate thickness",
             "Cyl Long Lug Pair Radial wasn't displaying correctly",
             "Cyl Long Lug changed local stress to use C1/C2 per 'Pressure Vessel Design Manual' By Moss (3rd Edition) Figure 5-10",
             "Local stress Combined Intensity was not considering the negative case for the +/-, so the worst case was not always being captured.",
             "Allow Fx and Fz to be entered as negative, which can play a roll in local stress for Trunnion/Stub options.",
             "Fix ghost errors from appearing on a lug in a lifting system"
            }))

        ' Even a release with one change is passed as a one-element array literal, because
        ' VersionRelease takes the descriptions as an array in every call here.
        Output.Add(ValretroFunctions.VersionRelease(1070, "February 10, 2025",
            {"Fix issue of a blank UI when launching the application by clicking on a file."
            }))

        Output.Add(ValretroFunctions.VersionRelease(1069, "February 6, 2025",
            {"Fix value issue with Trunnion Pipe OD"
            }))

        ' Four descriptions for release 1068, listed in the order they are written.
        Output.Add(ValretroFunctions.VersionRelease(1068, "January 30, 2025",
            {"Fix crash on validation error on Lug Stiffeners.",
             "Fix issue with invalid lug types for certain lifting systems",
             "Fix table of contents for lifting system",
             "Fix loads not generating for lugs on lifting systems"
            }))

        ' Fourteen elements. The first string keeps its double space as written, since the text is
        ' passed through unchanged.
        Output.Add(ValretroFunctions.VersionRelease(1067, "January 20, 2025",
            {"Major Rewrite to Improve Output formatting to be  more condensed and compact",
             "Added subscripts, greek letters and two columns for most of output to look more professional",
             "Output will default to summarized version that shows only Worst Case Calculations, rather than showing detailed calculation for all loads. There is an option to revert to the detailed format formerly used.",
             "Fixed output for WRC local stress checks for Trunnion and Pipe stubs, which was messed up.",
             "Fix some weld calculations for Trunnion and Stub calculations which had the wrong axis selected for Polar properties",
             "Fix various other errors or inconsistencies found in the calculations.",
             "Combined the Cylinder Longitudinal and Cylinder Longitudinal w/ Rings into a single configuration",
             "Cylinder Longitudinal added ability to have 2 lugs (Pair) that are either Radial or Tangential. These could be used for large pressure vessels or tailing lugs on stacks.",
             "For Lug configurations that lap the attachment (i.e. Plate Parallel) an option was added to attach the lug by bolting rather than welding.",
             "Lifting analysis revised to combine the three options for stacks (Trunnions, stubs and lugs) into a single option, where the user can pick any of these options.",
             "Stack Lifting allows trunnions to be used for tailing on stack configurations",
             "Stack Lifting Trunnions and Trunnion Stubs allow a non-spreader bar lifting option, so that side loads are considered due to the slings going to a single point",
             "Full penetration weld option for lugs that lend themselves to that type of weld",
             "Cylinder Vertical option now gives user the ability to specify stiffening rings that are any shape (Channel, Angle, IBeam, etc..) or even a custom shape."
            }))

        ' Another single-element array. The product names inside the string are plain text for
        ' display only.
        Output.Add(ValretroFunctions.VersionRelease(1066, "November 25, 2024",
            {"CEFSharp Rollback to fix issue with running QualaTia and ValretroStack at the same time."
            }))

        ' The seventh element contains a Greek letter, so the string is Unicode text and the file
        ' must stay saved in an encoding that keeps it.
        Output.Add(ValretroFunctions.VersionRelease(1065, "November 15, 2024",
            {"Fix DeferRefresh Error",
             "Fix Key Diagram for Cylinder Vertical Lugs to show Hl from hole to top of cylinder",
             "Cylinder Vertical Lugs fix the forces and moments used for weld, as well as display eWeld value",
             "Weld stress corrections to fx,fy and fz.",
             "Weld stress forces and moment equations displayed were corrected",
             "Weld stress torsional stress modified to account for X and Y components by introducing αrt",
             "Weld stress checks changed to address some incorrect breaking of forces and moments into x, y and z components."
            }))

        Output.Add(ValretroFunctions.VersionRelease(1064, "October 18, 2024",
            {"Fix material database issues"
            }))

        ' Both descriptions sit on one source line, but the comma between them still makes two
        ' separate array elements, so release 1063 has two entries.
        Output.Add(ValretroFunctions.VersionRelease(1063, "October 7, 2024",
            {
                "Correct Allow Tens Stress on Net Area (Eqn 3-2) which was using Fy instead of Fu in some instances", "Made several changes across code base to reports and UI"
            }))

        ' The opening brace on its own line is only layout; the array still holds one element.
        Output.Add(ValretroFunctions.VersionRelease(1062, "September 11, 2024",
            {
                "Corrected value for PinDia on Pin Bearing Stress Calculations"
            }))

        ' Three short descriptions on one line, which gives three elements.
        Output.Add(ValretroFunctions.VersionRelease(1061, "August 29, 2024",
            {
                "Improve Application Opening Speed", "Cleaned up some reports", "Added some values to reports"
            }))

        ' The third element contains "2" and "4" as text. They are part of the description and are
        ' not computed.
        Output.Add(ValretroFunctions.VersionRelease(1060, "July 29, 2024",
            {
                "Fix 'DeferRefresh' is not allowed error",
                "Clarify Lug rotation is relative to Local Lug Axis, not global axis",
                "Fixed problem with 2 lift point with 1 crane asymmetric to measure crane height relative to pt 1 rather than pt 2, and fixed descriptions to reference pt 2 rather than pt 4.",
                "Added option to specify horizontal welds only on Lug Configurations that have a lug welded parallel to the plate."
            }))

        ' This is the last release built through VersionRelease; every release below it is built
        ' by a dedicated helper.
        Output.Add(ValretroFunctions.VersionRelease(1059, "May 29, 2024",
            {
                "Allowable local stress reference added so basis was more clear.",
                "Added information on Categories to determine an equivalent Impact Factor basis",
                "Fix issue with application crash on loads for stubs"
            }))

        ' From here on each release comes from a private helper that builds its own header and
        ' lines directly. The helpers are called in descending version order, so the listing runs
        ' on from 1059 without a break in numbering.
        Output.Add(Get1058())
        Output.Add(Get1057())
        Output.Add(Get1056())
        Output.Add(Get1055())
        Output.Add(Get1054())
        Output.Add(Get1053())
        Output.Add(Get1052())
        Output.Add(Get1051())
        Output.Add(Get1050())
        Output.Add(Get1049())
        Output.Add(Get1048())
        Output.Add(Get1047())
        Output.Add(Get1046())
        Output.Add(Get1045())
        Output.Add(Get1044())
        Output.Add(Get1043())
        Output.Add(Get1042())
        ' Release 1041 is the oldest entry and the last one added.
        Output.Add(Get1041())

        ' The caller receives the outer collection holding all releases, from 1077 down to 1041.
        Return Output
    End Function

    ''' <summary>
    ''' Every helper below follows the same order. It creates a new collection, adds a level-0
    ''' header, a blank entry, the bullet lines and a closing blank entry, then returns Output.With.
    ''' A new helper should keep this order so its block matches the others.
    ''' </summary>
    Private Function Get1058() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' The arguments are level 0, the bare version number, the "Version N" caption, the date
        ' text, the "NEUTRAL" string and centred alignment. HorizontalAlignment.Center resolves
        ' through the System.Windows import.
        Output.AddHdr(0, "1058", "Version 1058", "May 8, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' The bullet mark is part of the string itself, so every line added by these helpers has
        ' to begin with it to look like its neighbours.
        Output.AddLineMulti("• Fix issue with LiftLug & TailLug Not updating")
        Output.AddLineMulti("• Welding stress broken up to calculate weld stress And weld size as separate checks to make summary clearer")
        ' The closing blank entry sits after the last bullet, so each version block ends with one
        ' blank entry before the next release's header.
        Output.AddBlank()

        ' The helper returns Output.With rather than Output itself. This is the value
        ' GetVersionHistory adds as the item for this release.
        Return Output.With
    End Function

    Private Function Get1057() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1057", "Version 1057", "April 29, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fixed AttachPlate Not being saved to file")
        ' This bullet text describes a past numeric problem; nothing is calculated here, and the
        ' string is added as written.
        Output.AddLineMulti("• Fix issue where section properties lead to NaN when section property break at OD of hole.")
        Output.AddBlank()

        Return Output.With
    End Function
    Private Function Get1056() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1056", "Version 1056", "April 5, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix some issues found with import of ValretroStack file primarily related to Tailing Lug (CylLong)")
        Output.AddLineMulti("• Metric input echo was sometimes converted twice resulting in very high values")
        Output.AddBlank()

        Return Output.With
    End Function
    Private Function Get1055() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' The date text is abbreviated here; it is passed through as written and not parsed.
        Output.AddHdr(0, "1055", "Version 1055", "Mar 7, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Correct description & units for weld stress Polar Modulus")
        ' The capitalised "And" words are part of the literal text and are shown exactly as typed.
        Output.AddLineMulti("• WRC 537 checks were using incorrect Rm And T values, And Beta2 formula was shown incorrectly")

        ' The blank source line above this call has no effect; only the AddBlank call adds an
        ' entry.
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1054() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1054", "Version 1054", "Feb 23, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' Release 1054 has a single bullet between its two blank entries.
        Output.AddLineMulti("• Fix input value errors on values >= 1000 getting reset")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1053() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1053", "Version 1053", "Feb 12, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix bug that didn't populate all data for Lifting Sys when read from File")
        Output.AddLineMulti("• Shackle Model 2130 25 ton wasn't drawing correctly")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1052() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1052", "Version 1052", "Jan 24, 2024", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' Seven bullet lines follow, each added by its own call in the order written.
        Output.AddLineMulti("• Local Stress Basis was being set globally rather than lug specific as it was intended.")
        Output.AddLineMulti("• Fix issues with printing models")
        Output.AddLineMulti("• Fix Performance Related issues")
        Output.AddLineMulti("• Speed improvements for New File, Save File, and Load File")
        Output.AddLineMulti("• Fix Table Width too wide on PDF")
        Output.AddLineMulti("• Fix Installation on ARM Platforms")
        Output.AddLineMulti("• Fix Print Preview of 3D Model Error")

        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1051() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' The release-date text here uses another abbreviation style, again passed unchanged to
        ' AddHdr.
        Output.AddHdr(0, "1051", "Version 1051", "Sept 26, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix Misc Analysis Errors")
        Output.AddLineMulti("• Fix Analysis Table Note Errors")
        Output.AddLineMulti("• Fix NullReferenceException errors")
        Output.AddLineMulti("• Fix Analysis Settings missing Validation errors and warnings")
        Output.AddLineMulti("• Improved Report Buttons Layout")
        Output.AddLineMulti("• Loading time improved")
        Output.AddLineMulti("• Local Stress was throwing an error for line loads")

        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1050() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' Release 1050 holds one bullet only.
        Output.AddHdr(0, "1050", "Version 1050", "August 20, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Report settings improvements to add and remove a header/footer.")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1049() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1049", "Version 1049", "August 10, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix Invalid TC Validation When Shackle Manual is Selected")
        Output.AddLineMulti("• Add Advanced Print Preview Capabilities.")
        Output.AddLineMulti("• Fixed Brazilian Structure Shape Errors.")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1048() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1048", "Version 1048", "July 17, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix validation of issues when no shackle specified")
        Output.AddLineMulti("• Fix Report a Bug unable to send error")
        Output.AddLineMulti("• Fix Various Report formatting issues")
        Output.AddLineMulti("• Fix Scientific Notation Data Entry issues")
        Output.AddLineMulti("• Update Analysis Window")
        Output.AddLineMulti("• Fix PDF Report formatting issues")
        Output.AddLineMulti("• Fix export report tables to Excel error")
        ' The library name in this bullet is display text only and does not affect which libraries
        ' are loaded.
        Output.AddLineMulti("• Update graphics library (Eyeshot 2023)")

        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1047() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1047", "Version 1047", "June 6, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix issues editing lugs when no lug selected")
        Output.AddBlank()

        ' A second header with level 1 instead of 0 and an empty date argument. The eight bullets
        ' after it form a sub-section inside release 1047, and no AddBlank is placed between this
        ' header and its bullets.
        Output.AddHdr(1, "New Report Functionality", "New Report Functionality", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddLineMulti("• Export Tables to Excel")
        Output.AddLineMulti("• Custom Report Header")
        Output.AddLineMulti("• Custom Report Footer")
        Output.AddLineMulti("• Improved Formatting")
        Output.AddLineMulti("• Reduced File Sizes")
        Output.AddLineMulti("• Improved performance and responsiveness")
        Output.AddLineMulti("• Copy to Clipboard Capabilities")
        Output.AddLineMulti("• Single window preview")

        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1046() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' No release-date text is supplied for 1046. Releases 1045, 1043, 1042 and 1041 also pass
        ' an empty date argument.
        Output.AddHdr(0, "1046", "Version 1046", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Fix issues with cheek and stiffener for configurations with beams")
        Output.AddLineMulti("• Clean up issues found with calculation reports")

        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1045() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1045", "Version 1045", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Beam selection for lug configurations was not selectable")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1044() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1044", "Version 1044", "March 1, 2023", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' The entries for this release are added one per call, with no check for repeated text.
        Output.AddLineMulti("• Fix Material.xml sync process and correct some misspellings in database")
        Output.AddLineMulti("• Fix CylTran weld direction")
        Output.AddLineMulti("• Fix Material.xml sync process")
        Output.AddLineMulti("• Fix problems with stiffener selection")
        Output.AddLineMulti("• Bug with Attachment beam selection using new stiffener window")
        Output.AddLineMulti("• Fix bug where crash when lug index doesn't work")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1043() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        ' Another release without a date argument; the rest of the block follows the usual
        ' pattern.
        Output.AddHdr(0, "1043", "Version 1043", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("• Add lines around tables")
        Output.AddLineMulti("• Fix problems when duplicate loads and analysis wouldn't run")
        Output.AddLineMulti("• Fix issue with shackle drawing wrong")
        Output.AddLineMulti("• Add validation to loads to try to warn when they look like wrong units being used.")
        Output.AddBlank()

        Return Output.With
    End Function

    Private Function Get1042() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1042", "Version 1042", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' This bullet is descriptive text only; no licence check happens in this module.
        Output.AddLineMulti("• Fixed security issue when there is no license present for a new user.")
        Output.AddLineMulti("• Fix issue with values for CylVer: Ls and Location, and CylLong Local Stress Basis not being saved.")
        Output.AddBlank()

        Return Output.With
    End Function

    ''' <summary>
    ''' This is the oldest release and the last helper called by GetVersionHistory.
    ''' </summary>
    Private Function Get1041() As ClsOutput_Collection
        'Basic setup for most what will be a simple collection of updates for each version
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "1041", "Version 1041", "", "NEUTRAL", HorizontalAlignment.Center)
        Output.AddBlank()
        ' This helper uses AddLine, while every other helper uses AddLineMulti, so its bullets go
        ' through a different ClsOutput_Collection method from the rest of the listing.
        Output.AddLine("• Fix problem with specifying a manual pin diameter")
        Output.AddLine("• Fig G-2140 Inside_Dia values and add missing G-2140 sizes from 0.5 to 21 ton")
        ' This long sentence is added through AddLine as one entry, like the two lines before it.
        Output.AddLine("• Shackle data was incorrectly based upon US Tons when it should have been metric tons.  This was incorrect but was a conservative mistake.")
        Output.AddBlank()

        ' Same return as the other helpers, so this block is added in the same way as the rest.
        Return Output.With
    End Function

End Module
