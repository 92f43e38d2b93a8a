Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex

''' <summary>
''' The module holds no state. System.Windows supplies HorizontalAlignment and System.Windows.Media
''' supplies Colors. Only GetVersionHistory is public, and the per-build functions are reached only
''' through it.
''' </summary>
Public Module WindVersionHistory
    ''' <summary>
    ''' Builds the whole release-history page as one output collection. Recent builds come from
    ''' VersionRelease and older ones from one hand-written Get function per build. Each build is
    ''' appended as a finished collection, so its header and bullets stay together. A new collection
    ''' is built on every call and nothing is kept in the module between calls.
    ''' </summary>
    Public Function GetVersionHistory(ByVal TOCLevel As Integer) As ClsOutput_Collection
        ' Outer collection for the page. Each Add below receives a complete release, from 2529 at
        ' the top down to 2408 at the bottom.
        Dim List As New ClsOutput_Collection
        ' Releases are added newest first, and the page keeps exactly this call order. The date
        ' text is never parsed or compared, so the date alone does not place a build. A new
        ' release goes above this line as another VersionRelease call: its build number, its date
        ' as display text, then one string per bullet.
        List.Add(VersionRelease(2529, "May 22, 2025", {"Fix issue with missing report sections"}))
        ' The order of the List.Add calls is the only thing that places an entry, so this call
        ' puts 2528 second, directly under 2529. The braces create a three-element String array,
        ' and its first element becomes this build's first bullet.
        List.Add(VersionRelease(2528, "May 13, 2025", {"Performance Improvements", "Improve Report Window", "Improve Report Layout"}))
        ' The ampersand in each "C&C" is inside the quotes, so Visual Basic keeps it as a
        ' character of the string. Outside quotes the same sign would join two strings. This holds
        ' for every "C&C" in the module.
        List.Add(VersionRelease(2527, "May 06, 2025", {"Fix FBC Standard not showing up for Pro Licenses", "Fix CCLoc showing an error when there is none", "Fix columns UI options not appearing when selected for Open Buildings"}))
        ' This call passes four strings, and one is much longer than the others. Nothing in this
        ' call shortens or splits a bullet, so each string is handed on to VersionRelease exactly
        ' as typed.
        List.Add(VersionRelease(2526, "April 23, 2025", {"Add dimensions to Tower Truss and Rooftop Equipment", "Fix C&C showing up in output despite no C&C being selected", "Replace error message showing up for no valid CCBasis with a ValretroBox pop up notifying C&C was reset to none due to no valid C&C for the selected standard", "Fix CC summary tables not correctly being removed when unchecked from TOC"}))
        ' This array holds six strings, the most of any single-line VersionRelease call. String
        ' literals keep every character, so the two spaces inside the last string are passed on
        ' unchanged.
        List.Add(VersionRelease(2525, "April 15, 2025", {"Fix base distance reference elevation being calculated in inches rather than feet", "Fix zone 4 not being editable in C&C zones", "Cleanup output for freestanding wall", "ASCE 7-10 fix GCpi reference figure", "Parapet GCpi was displaying as 0", "Parapet C&C show two sets of data, one with +GCpi and the other with -GCpi.  The next pressure is unchanged, but pressure on each surface is different."}))
        ' A single bullet still goes inside braces. The argument is then a one-element array
        ' literal, the same form as the longer lists around it, so the call shape does not change
        ' with the bullet count.
        List.Add(VersionRelease(2524, "March 20, 2025", {"Fix missing Zones from C&C Summary"}))
        ' The parentheses in "file(s)" are inside the quotes, so they are text. They have no
        ' effect on how Visual Basic groups this call's arguments.
        List.Add(VersionRelease(2523, "March 11, 2025", {"Report-a-bug window modified to allow user to attach file(s)", "Fix CC crash", "Fix Null exception in TableCol"}))
        ' Adding or removing a bullet changes only this array. The build number and date arguments
        ' before it are separate values and stay as they are.
        List.Add(VersionRelease(2522, "March 04, 2025", {"A722 Fig 30.4-1 needed to add Partial Open option which was added in A722", "C&C Summary wasn't including Parapet information", "Fix Open Pitched roof type perpetually loading"}))
        List.Add(VersionRelease(2521, "February 21, 2025", {"Fix unwanted values displaying in CC table when a manual height is set", "Fix parapet header displaying when no parapet zones/summary is set", "Gust factor details were not being displayed in output.", "Natural Frequency Estimator had problems"}))
        ' Nothing here computes or checks that build numbers go down by one from call to call.
        ' 2520 sits between 2521 and 2519 only because the calls were written in that sequence.
        List.Add(VersionRelease(2520, "February 20, 2025", {"Fix CC dropdowns not working"}))
        ' Single quotes inside the literal are part of the bullet text. The closing double quote
        ' ends the string, and only a single quote outside it would start a comment.
        List.Add(VersionRelease(2519, "February 19, 2025", {"Fix typo 'Ration' to 'Ratio' in Wizard > Misc", "Fix help menu crashing due to common unit error", "C&C Graphic not updating when building dim's changed", "Ultimate - Valid zones not updating and giving appropriate warnings when building dim's changed"}))
        List.Add(VersionRelease(2518, "February 17, 2025", {"Fix Vi Input issues", "Fix Aog not appearing for monoslope and some other partially enclosed rooftypes", "Fix Base Dist error message appearing when it wasn't visible"}))
        ' Five strings here. The slashes in "7-05/10/16" are characters of the literal and do not
        ' divide the text into separate bullets. Only the commas between quoted strings do that.
        List.Add(VersionRelease(2517, "February 11, 2025", {"peed improvements across the application", "ASCE 7-05/10/16 C&C Ch 30 Pt 2 wasn't including Overhang Zones", "C&C Summary for OH checkbox wasn't always displaying", "C&C Check to see if Overhang zone valid was only checking Soffits and was showing all Overhangs as Invalid", "ASCE 7-05/10 C&C Ch 30 Pt 2 was showing Key Diagrams associated with ASCE 7-16"}))
        List.Add(VersionRelease(2516, "February 06, 2025", {"Fix errors when pitch changes cause invalid zones", "C&C Summary only, wasn't displaying 'a' parameter"}))
        List.Add(VersionRelease(2515, "January 31, 2025", {"Fix CC Database inaccessible error", "Fix hipped unit errors", "Fix Hipped C&C graphic issues", "Fix parapet height not updating correctly"}))
        ' These four strings are plain display text. They are stored as data for the page and
        ' reach no other code in this module.
        List.Add(VersionRelease(2514, "January 27, 2025", {"Fix issues with Chimney Analysis Report", "Fix issues with chimney Validation", "Fix issues with Perform Analysis Global Validation Notices", "Fix CC Generate Elevations"}))
        List.Add(VersionRelease(2513, "January 23, 2025", {"Bin Calculation had wrong formula displayed for Axy", "Bin was using h/D instead of H/D for bin determination of zone 1 width b", "Fix Chimney error with Waddl Field", "Fix Display of Solid Sign"}))
        List.Add(VersionRelease(2512, "January 22, 2025", {"Fix saving issue with Sawtooth & MultiGabled", "Fix missing validation notices on tabs", "Fix End Slope error", "Fix analysis crashing error on C&C Summary", "Fix C&C Summary Table missing values"}))
        List.Add(VersionRelease(2511, "January 21, 2025", {"Fix User Interface error with LShaped - Hipped"}))
        ' Each comma between closing and opening quotes starts a new array element, so this call
        ' passes three bullets even though the middle string contains a parenthesised phrase.
        List.Add(VersionRelease(2510, "January 14, 2025", {"When C&C Summary ONLY is selected, include the C&C Zone graphic in output", "Address some performance issues that was causing slow analysis (Especially Elevated w/ Floor)", "C&C Effective width was being calculated in units of inch rather than feet"}))
        List.Add(VersionRelease(2509, "January 13, 2025", {"ASCE 7-22 Elevated building with floor was not including MWFRS or C&C calculations in output."}))
        ' The commas and periods inside this third string belong to the literal. The two commas
        ' between the quoted strings are the only ones that separate array elements here.
        List.Add(VersionRelease(2508, "January 03, 2025", {"Fix crashing when changing from imperial to metric then changing building type", "Fix validation for roof zones", "Fix error for international users who use a comma instead of a period for digit grouping and vice versa for decimals."}))
        List.Add(VersionRelease(2507, "January 02, 2025", {"Fix false error showing in C&C collection", "Fix duplicate entries showing in Roof/Wall Detailed Table", "Fix issue with C&C crashing", "Fix missing zones for enclosed monoslope buildings"}))
        ' A one-element array again. Whether a build has one bullet or many, it takes one line and
        ' one List.Add in this block.
        List.Add(VersionRelease(2506, "December 27, 2024", {"C&C Summary for Open Building wasn't displaying"}))
        List.Add(VersionRelease(2505, "December 10, 2024", {"Fix issue with units displaying in Imperial when they should be in Metric"}))
        ' Long bullet lists put one string per line inside the braces, and Visual Basic continues
        ' the statement after each comma. The commas between the quoted strings are therefore
        ' required, while commas inside the quotes are only text. Bullets appear in array order.
        List.Add(VersionRelease(2504, "December 09, 2024", {"Hipped Roof add option to default hipped slope to match main roof slope",
                                                            "Add Custom Roof Option for Gabled, Monoslope and Flat. This is an Ultimate feature and allows custom overhangs on each side and Ridge offset for gabled.",
                                                            "C&C Graphics option added for Ultimate version, which provides a graphical representation of the C&C zones for the building.",
                                                            "C&C Validation that indicates when a zone is not physically possible (Ultimate Version)",
                                                            "Improvements to MWFRS and C&C Output formatting and organization",
                                                            "Stepped roof option saw significant improvements and is now represented as a true stepped roof.",
                                                            "Solid Sign add Moments about base of sign to calculations"}))
        ' Counting the block, the VersionRelease calls run from 2529 down to 2476 with no number
        ' left out, which makes 54 calls, each adding one finished release.
        List.Add(VersionRelease(2503, "December 04, 2024", {"Fix issue with missing FBC standards on Network version of Pro and Ult"}))
        ' The two strings here are independent elements. Editing the wording of one does not move
        ' the other, because the order comes only from their position in the braces.
        List.Add(VersionRelease(2502, "November 27, 2024", {"Kzt calculation was incorrectly using Z in inches rather than feet in one section", "Pro and Ult were not seeing FBC standards"}))
        List.Add(VersionRelease(2501, "November 25, 2024", {"CEFSharp Rollback to fix issue with running Valretro software simultaneously"}))
        ' Five strings. Visual Basic treats each quoted literal as a separate array element, so a
        ' bullet can hold its own commas without being split.
        List.Add(VersionRelease(2500, "November 13, 2024", {"FBC 23 Ch 30 Pt 1 wasn't including Kd", "Fixed dimension sliders for text size, placement, and arrow size", "Fixed discrepancy when calculating GaH2 for solar panels on A722", "Fixed C&C image for Gabled roofs A716", "General performance improvements for C&C tab"}))
        List.Add(VersionRelease(2499, "November 07, 2024", {"Fixed graphic for parapet", "Fix missing C&C Zones for tall L-Shaped buildings"}))
        List.Add(VersionRelease(2498, "November 01, 2024", {"Added Hipped End Pitch of Roof to Hipped Roofs in the UI", "Fix DeferRefresh Error", "FBC23 Ch30 Part 2 had bug where it wasn't using formula for pressure with Kd included", "Fix validation for Zi so that it reflects in the UI"}))
        ' 2497, 2496 and 2495 pass identical date text. Only the order of these three calls
        ' separates them, and swapping two of these lines swaps the two builds on the page.
        List.Add(VersionRelease(2497, "October 28, 2024", {"Fix qz & qh analysis error"}))
        List.Add(VersionRelease(2496, "October 28, 2024", {"Fix Overhang Save button error"}))
        List.Add(VersionRelease(2495, "October 28, 2024", {"Fix C&C Database Saving", "MWFRS Graphics for elevated building was not working."}))
        ' This array holds nine strings, the most of any VersionRelease call. Every line inside it
        ' ends with a comma except the last, which closes with "}))". The brace ends the array,
        ' the first parenthesis ends VersionRelease and the second ends List.Add.
        List.Add(VersionRelease(2494, "October 24, 2024", {"Major fix to speed issues. Program runs much smoother now",
                                                        "Fix to validation issues in Overhangs",
                                                        "Fix to cancel button deleting saved Overhang",
                                                        "Fix to arched building validation",
                                                        "Fix to Mansard Ridge Height data entry error",
                                                        "Fix to tab colors not reflecting errors correctly",
                                                        "C&C Zone handling improvement",
                                                        "C&C Tab Improvements and Fixes",
                                                        "Overhang improvements and fixes"}))
        ' The comma at the end of the first line lets the statement continue onto the next without
        ' a line-continuation character. The second string is the last element, so the closing
        ' braces follow it directly.
        List.Add(VersionRelease(2493, "October 17, 2024", {"Fix issue with Database on C&C tab causing a crash",
                                                        "General backend changes"}))
        ' Another single-string array. The date text here and in its neighbours is passed as
        ' written and is not checked against the build number.
        List.Add(VersionRelease(2492, "October 09, 2024", {"Fix file save/load key not being found for older being loaded"}))
        List.Add(VersionRelease(2491, "October 08, 2024", {"Fix window sizing for MWFRS and C&C window so that contents stay in window and the window can be resized as needed"}))
        ' The five strings span five source lines, but they form one statement. Only the last line
        ' carries the closers for the array and both calls.
        List.Add(VersionRelease(2490, "October 07, 2024", {"Fix and improve Transverse Frames",
                                                        "C&C Add ability to produce C&C summary for ASCE 7-05",
                                                        "C&C Clean up and consolidate many of the notes at the bottom of C&C Detailed and C&C Summary Tables",
                                                        "C&C Change functionality to use same logic for all detailed tables",
                                                        "C&C Fix many errors found in ASCE 7-05 calculations"}))
        ' This one-bullet entry sits between two multi-line calls. The source layout has no effect
        ' on page order, which follows statement order alone.
        List.Add(VersionRelease(2489, "September 27, 2024", {"Fix inputs missing from tables"}))
        ' The first string here ends with a period while the second does not. Each literal is
        ' passed exactly, so any punctuation a bullet should show must be typed into its string.
        List.Add(VersionRelease(2488, "September 25, 2024", {"Fix graphical issues with how roofs were generated on some enclosed building types which impacted our MWFRS reports.",
                                                        "Fixed issues with OverHangs on several enclosed roof types"}))
        List.Add(VersionRelease(2487, "September 16, 2024", {"Fix missing C&C Zones for Partially Open on Stepped Building"}))
        ' Three strings over three lines, following the same continuation pattern. Indenting the
        ' continued lines is only layout and changes none of the values.
        List.Add(VersionRelease(2486, "September 13, 2024", {"Fix Qh value returning incorrect units",
                                                        "Fix CC type changing during analysis",
                                                        "Fix solar exposed 29.4.4 and cleaned up notes"}))
        ' This date text uses a short month form while nearby entries spell the month out. The
        ' text is only displayed, so either form is accepted and appears as written.
        List.Add(VersionRelease(2485, "Aug 29, 2024", {"Improve Application Opening Speed", "Fixed Metric calculations for Enclosed buildings on stilts/elevated"}))
        ' The "Pmax", "Pmin" and "RHt-EHt" inside these strings are text. Nothing in this module
        ' evaluates the minus sign or the names.
        List.Add(VersionRelease(2484, "Aug 26, 2024", {"Fix issues with Tornado pressures that were not always correct", "C&C Changed designation from Pmax and Pmin to Puplift and Pdown to be a little more descriptive over what they represent", "Parapet Ht validation warning was incorrectly comparing to RHt rather than RHt-EHt"}))
        ' Six strings over six lines. Adding a bullet means adding a new quoted line followed by a
        ' comma, or, if it goes last, moving the "}))" closers after it.
        List.Add(VersionRelease(2483, "Aug 13, 2024", {"ASCE 7-16 fix units for Solar Panel qz/qh that sometimes led to wrong value",
                                                        "Solar Panels fix validation so it refreshes on FileIO",
                                                        "Solar Roof move equation for W to tooltip because column too wide on form",
                                                        "MWFRS Roof Pressure Table Reformatted to separate regions based upon GCpi values. Also cleaned up table and notes to be clearer.",
                                                        "MWFRS Pressures on soffits not always handled correctly for roofs, the GCpi was 0 rather than using building value.",
                                                        "Hipped roof area calculation was not working correctly"}))
        ' One string here contains single quotes around a dotted name. Because they are inside the
        ' double quotes, they stay as text and do not start a comment.
        List.Add(VersionRelease(2482, "July 29, 2024", {"Fix HtMan not being able to change value from 0 for Solar Roof Structure Type", "Fix validation issues for IsCol", "Fix output showing 'ValretroLibrary.RefEntry' when it was supposed to show which figure was being referenced", "Setup building dimensions to show for Solar Roof Structure types"}))
        ' The "=" and ">" characters are inside the literals, so they are not comparisons. The
        ' strings reach VersionRelease as plain text.
        List.Add(VersionRelease(2481, "July 3, 2024", {"A716 Ch 28 Pt 2 the pressures at V = 200 mph were not right", "A716 Ch 28 Pt 2 needs to give warning when V > 200 mph indicating results are extrapolated.", "Solid signs shows both Case B and C, even if only Case C is required"}))
        ' A single-bullet entry between two multi-bullet ones. The array still needs its braces to
        ' match the array form used by every VersionRelease call here.
        List.Add(VersionRelease(2480, "July 1, 2024", {"Fixed UCUIDG object reference error."}))
        ' Two strings in this array contain the "≤" sign. Like the bullet glyph, it is a literal
        ' character, so it depends on the source file's encoding as well.
        List.Add(VersionRelease(2479, "June 25, 2024", {"Fix 'DeferRefresh' is not allowed error",
                                                        "LShaped building had an issue on MWFRS Pressures on triangular corners of hipped roof that cause reactions to be off slightly",
                                                        "Revised some of the internal code that creates the MWFRS Graphics to be more efficient",
                                                        "ASCE 7-16 Ch 30 Pt 4 has language allowing it to be used for h ≤ 60 ft, so this was added.",
                                                        "ASCE 7-22 Ch 30 Pt 2 has language allowing it to be used for h ≤ 60 ft, so this was added; however, the standard provides not figures for roof type of Mansard.",
                                                        "Open roof with columns added the ability specify an offset of columns in each direction"}))
        ' Two strings over two lines, and both open with the same words. Each is still its own
        ' element, so the page shows both bullets in this order.
        List.Add(VersionRelease(2478, "June 17, 2024", {"Open Buildings can now include consideration of Columns in wind loads",
                                                        "Open Buildings can now include consideration of a fascia in wind loads"}))
        ' The comma inside the first string, between "reversed" and "removed", is text within the
        ' quotes. The element boundary is the comma after its closing quote.
        List.Add(VersionRelease(2477, "June 03, 2024", {"ASCE 7-16/22 Solid Sign Rmin and Rmax reversed, removed B from equation for e since it was already accounted for in Dx",
                                                        "Fix application freezing or crash on MWFRS Graphics"}))
        ' This is the last and oldest VersionRelease call. Its eight strings close the first part
        ' of the page, and the hand-built entries added next begin straight after it.
        List.Add(VersionRelease(2476, "May 24, 2024", {"Add ability on Silo/Bin/Tank to specify surface roughness",
                                                        "ASCE 7-10 qh calculation for exposure B using Kz = 0.7 for MWFRS when it should only be for C&C",
                                                        "Fix error when running an analysis on ASCE 7-22 Ch 30 Pt 5",
                                                        "Add Ch 30 Part 2 special exception (60 to 90 ft) to C&C Report",
                                                        "Fix missing A722 C&C Ch30 Pt 2 Exception Report Elements",
                                                        "Fix missing A716 Ch 30 pt 7 C&C Diagram",
                                                        "Fix error when running analysis on A722 Ch30 pt 5",
                                                        "Improve performance"}))
        ' The hand-built Get functions start at build 2475, one below the oldest VersionRelease
        ' entry (2476). Nothing here removes duplicates or checks for gaps. A build listed in both
        ' forms would appear twice, and a number left out of both would simply be absent from the
        ' page.
        List.Add(Get2475())
        ' Counting from the top, Get2475 is the 55th Add, after the 54 VersionRelease calls, and
        ' this call is the 56th. The hand-built section adds 68 more in total, so
        ' GetVersionHistory makes 122 Add calls.
        List.Add(Get2474())
        ' Each builder is a separate Private function that reads nothing from the others. Removing
        ' one of these calls removes only that build's entry and leaves every other entry
        ' unchanged.
        List.Add(Get2473())
        List.Add(Get2472())
        List.Add(Get2471())
        List.Add(Get2470())
        ' A builder that is defined but never called here would never reach the page. Each Get
        ' function used on the page needs both its definition and its call in this list.
        List.Add(Get2469())
        List.Add(Get2468())
        List.Add(Get2467())
        List.Add(Get2466())
        ' The call list runs strictly downward by one, from Get2475 to Get2408. A new hand-built
        ' entry would be placed by where its call goes, not by where its function is written.
        List.Add(Get2465())
        List.Add(Get2464())
        List.Add(Get2463())
        List.Add(Get2462())
        List.Add(Get2461())
        List.Add(Get2460())
        List.Add(Get2459())
        ' Get2459 and Get2458 pass the same date text to AddHdr. This call order is all that puts
        ' 2459 above 2458.
        List.Add(Get2458())
        List.Add(Get2457())
        ' Get2456 makes only two calls, a header and one blank line. Its entry therefore shows a
        ' heading with no bullets, and no second blank is added before the next build.
        List.Add(Get2456())
        List.Add(Get2455())
        List.Add(Get2454())
        ' From Get2453 downward the call order and the definition order match again, so each
        ' builder below is defined in the same order it is called.
        List.Add(Get2453())
        List.Add(Get2452())
        List.Add(Get2451())
        List.Add(Get2450())
        List.Add(Get2449())
        List.Add(Get2448())
        ' Get2446 and Get2445 share date text, and both add the same help-related bullet string.
        ' Nothing merges repeated text between builds, so that line appears under each.
        List.Add(Get2447())
        List.Add(Get2446())
        List.Add(Get2445())
        List.Add(Get2444())
        ' Each call creates and returns a new collection. Calling GetVersionHistory twice
        ' therefore runs every builder twice and produces two separate but identical pages.
        List.Add(Get2443())
        List.Add(Get2442())
        List.Add(Get2441())
        List.Add(Get2440())
        List.Add(Get2439())
        ' Get2438 is one of the builders whose header still carries date text. The empty date
        ' strings begin further down the list.
        List.Add(Get2438())
        List.Add(Get2437())
        List.Add(Get2436())
        List.Add(Get2435())
        List.Add(Get2434())
        ' Get2433 differs from its neighbours because it adds a second header inside its own
        ' entry. That inner header is part of the collection Get2433 returns and is added together
        ' with it here.
        List.Add(Get2433())
        List.Add(Get2432())
        List.Add(Get2431())
        List.Add(Get2430())
        List.Add(Get2429())
        List.Add(Get2428())
        List.Add(Get2427())
        List.Add(Get2426())
        ' Get2425 and the builders after it each pass the same fixed header arguments apart from
        ' the number and title, so their headers look alike on the page.
        List.Add(Get2425())
        List.Add(Get2424())
        List.Add(Get2423())
        List.Add(Get2422())
        List.Add(Get2421())
        ' Get2421, Get2420 and Get2419 all contain the same bullet string about multi-span gabled
        ' modules. Each builder holds its own copy, so editing one leaves the others unchanged.
        List.Add(Get2420())
        List.Add(Get2419())
        List.Add(Get2418())
        ' Get2420 and Get2419 share four identical bullet strings and differ only in their first
        ' bullet. The page shows both full lists.
        List.Add(Get2417())
        List.Add(Get2416())
        List.Add(Get2415())
        List.Add(Get2414())
        List.Add(Get2413())
        List.Add(Get2412())
        ' Get2410, Get2409 and Get2408 are the last three builders. Together with Get2452 they are
        ' the only ones that call anything besides AddHdr, AddBlank and AddLineMulti.
        List.Add(Get2411())
        List.Add(Get2410())
        ' Get2409 and Get2410 each add a video, and both pass the same identifier to AddVideo.
        List.Add(Get2409())
        ' The last call is the oldest build, so it ends the page.
        List.Add(Get2408())
        ' Returns the assembled page with the newest build first.
        Return List
    End Function
    ''' <summary>
    ''' This is the newest hand-built release. Every builder below follows the same shape: header,
    ''' blank line, bullet lines, blank line, then return.
    ''' </summary>
    Private Function Get2475() As ClsOutput_Collection
        ' The name List is local to each builder, just as it is in GetVersionHistory. A builder
        ' fills only its own new collection, and the page receives it only when GetVersionHistory
        ' adds the returned value.
        Dim List As New ClsOutput_Collection
        ' Every hand-built build passes these header arguments: level 0, the bare build number,
        ' the "Version nnnn" title, the date text, then "NEUTRAL", centred, no colour, size 12,
        ' bold. Nothing here checks that the function name, the bare number and the title agree,
        ' so all three must be edited together.
        Call List.AddHdr(0, "2475", "Version 2475", "May 8, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        ' A blank line follows the header and another closes the release, with the bullets between
        ' them. This pair gives the spacing between one build and the next.
        Call List.AddBlank()
        ' The bullet glyph is written into each string rather than passed as an argument. Every
        ' bullet line in the file passes the same trailing arguments (no colour, left, size 12,
        ' normal, 105). A new line should copy them so it matches the rest of the page.
        Call List.AddLineMulti("• Fix missing A722 C&C Ch30 Pt 2 Exception", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' The apostrophe after 1 is inside the double quotes, so it is part of the zone name and
        ' does not start a Visual Basic comment. The same holds for the single quotes in other
        ' bullet strings.
        Call List.AddLineMulti("• Fix sort order of C&C Summary for A722 (1' prior to 1", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' This third bullet is the last before the closing blank. Get2475 therefore makes six
        ' calls in all: one header, two blanks and three bullet lines.
        Call List.AddLineMulti("• Fix memory leak", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' Every builder returns List.With() rather than List itself. A new builder should end the
        ' same way so its result matches what GetVersionHistory adds for the others.
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2474 has three bullets and so makes the same six calls as Get2475. Only the number,
    ''' title, date text and bullet strings differ.
    ''' </summary>
    Private Function Get2474() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        ' The number text and the title both carry 2474, matching the function name that
        ' GetVersionHistory calls. A mismatch among the three would not be caught anywhere in this
        ' module.
        Call List.AddHdr(0, "2474", "Version 2474", "April 23, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' Each AddLineMulti call is independent of the others. Moving a call moves its bullet,
        ' since bullets appear in the order the calls run.
        Call List.AddLineMulti("• ASCE 7-16 MWFRS Ch 28 Pt 2 was missing data for a high wind speeds", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Wind Wizard revise wording for ASD checkbox", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix C&C diagram not displaying", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2473 adds four bullets between its two blanks, making seven calls in total.
    ''' </summary>
    Private Function Get2473() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2473", "Version 2473", "April 22, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix CC Database Sorting issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix CC Database FileIO issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped building shouldn't have allowed Ch 28 Pt 1 to be selected", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' The "<" in this string is a character inside the literal, not a comparison, so it
        ' reaches AddLineMulti unchanged.
        Call List.AddLineMulti("• L-Shaped surfaces 10 and 11 didn't show MWFRS pressures when slope < 10 deg", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2472 follows the shared shape with two bullets, making five calls: header, blank, two
    ''' bullet lines, blank.
    ''' </summary>
    Private Function Get2472() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2472", "Version 2472", "April 5, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Gust factor calculations were not being displayed for other structures", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Metric input echo was sometimes converted twice resulting in very high values", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Even with a single bullet, Get2471 still brackets it with two blanks, giving four calls:
    ''' header, blank, bullet, blank.
    ''' </summary>
    Private Function Get2471() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2471", "Version 2471", "Mar 28, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix missing Base Elevation when opening existing files", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2470 has two bullets. The second one mentions an earlier build, which the comment inside
    ''' this function describes.
    ''' </summary>
    Private Function Get2470() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2470", "Version 2470", "Mar 22, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Monoslope roof wasn't showing MWFRS pressures for Wind Normal to Eave", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' v2464 in this text refers to the entry built by Get2464 by wording only.
        Call List.AddLineMulti("• Solar Equalization Factor (Fig 29.4-8) was not being calculated correct, this was introduced in v2464", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2469 adds four bullets, and one of them contains a zone name with an apostrophe inside
    ''' the quotes.
    ''' </summary>
    Private Function Get2469() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2469", "Version 2469", "Mar 20, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix validation issue for Components and Cladding", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix so Zone 1' comes before 1 in C&C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix C&C Output for FBC 20 and FBC23 for Other Structures (Canopy, etc..)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Change demo defaults to Risk Category IV so that Tornado can be used in demo", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

        ' The empty source line above adds nothing to the page. Only AddBlank calls put blank
        ' lines into the collection, so the spacing here is the same as in the other builders.
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2468 is a one-bullet builder with the same four-call shape as Get2471.
    ''' </summary>
    Private Function Get2468() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2468", "Version 2468", "Mar 11, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Elevated building floor was not being calculated", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2467 has one bullet and makes four calls, like Get2468 above it.
    ''' </summary>
    Private Function Get2467() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2467", "Version 2467", "Mar 7, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Internal changes to address a potential issue with losing calculated values", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2466 also makes four calls: a header, one bullet line and the two surrounding blanks.
    ''' </summary>
    Private Function Get2466() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2466", "Version 2466", "Feb 29, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Laptop Ult license issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2465() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2465", "Version 2465", "Feb 23, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' The ">=" and "1000" inside this string are display text. No value is compared here.
        Call List.AddLineMulti("• Fix input value errors on values >= 1000 getting reset", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2464 adds three bullets. The other builders' texts refer back to it only in wording,
    ''' never through a call.
    ''' </summary>
    Private Function Get2464() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2464", "Version 2464", "Feb 21, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Building Inputs were unintentionally being shown for all Other structures, when it should only have been Solar Roof", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solar Roof calculations cleaned up to be more organized and professional (Subscript, greek letters, etc..)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' These constants appear only in the note text. Nothing in this module calculates with
        ' them.
        Call List.AddLineMulti("• ASCE 7-05 when metric selected the constant was still displaying at 0.00256 instead of 0.613", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2463() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2463", "Version 2463", "Feb 09, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' The "+/-" and "&" in this string are literal characters, passed unchanged along with the
        ' rest of the text.
        Call List.AddLineMulti("• MWFRS Roof Pressures revised to provide all pressures for +/-GCPi & CpMax & Cpmin", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• MWFRS Roof Pressures corrected minimum pressure to reflect that it's only on vertical plane normal to wind direction", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improve FBC header references to refer back to ASCE 7 when applicable", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2462 is another single-bullet builder with four calls.
    ''' </summary>
    Private Function Get2462() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2462", "Version 2462", "Jan 25, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• FBC 23 Parapet wasn't calculating C&C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2461() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2461", "Version 2461", "Jan 24, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' The "<" and "°" here are part of the literal. The degree sign is one of the non-ASCII
        ' characters that depend on the file's encoding.
        Call List.AddLineMulti("• A722 & A716 when Monoslope and Slope < 3° the Overhangs were included in C&C Summary", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• A722 When Elevated building with floor used, it changed building dims after analysis.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2460 adds six bullets, so its list runs from the first blank to the last with no other
    ''' kind of line between them.
    ''' </summary>
    Private Function Get2460() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2460", "Version 2460", "Jan 11, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Ch 30 Pt 1 should have been allowed for domed roof (A710,A716,A722)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Sign Solid did not utilize Thickness in 3D graphic", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• FBC 23 Figures, Equation & Section references didn't always show correctly", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Hipped Roof allow user to enter End slope and have Hipped Length auto calculated", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Print Preview of 3D Model Error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Add option to manually override Minimum Pressure, primarily created to handle Florida Residential Code", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2459 has one bullet. Its date text is the same as Get2458's, so the build number is the
    ''' only thing in the header that differs.
    ''' </summary>
    Private Function Get2459() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2459", "Version 2459", "Jan 04, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Manual Elevs should not pre-populate with Top of Parapet and Top of Building Heights Error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2458() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        ' Because this header repeats Get2459's date text, a reader sees two entries with the same
        ' date, told apart only by their numbers.
        Call List.AddHdr(0, "2458", "Version 2458", "Jan 04, 2024", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Table Width too wide on PDF", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Video's working in Help", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Prevent app crash on anyalysis for Ch30pt4 with Parapet and C&C Summary", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Installation on ARM Platforms", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2457 adds three bullets, one of which contains a "&lt;" and a degree sign as text.
    ''' </summary>
    Private Function Get2457() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2457", "Version 2457", "Dec 7, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Kz conversion error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Speed improvements for New File, Save File, and Load File", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-22 Monoslope Roof < 3° didn't account for Partially Open on C&C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2456() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        ' This header is followed by one blank and then the return. No bullet lines and no closing
        ' blank are added, so this entry consists of just two calls.
        Call List.AddHdr(0, "2456", "Version 2456", "Dec 05, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2454 is defined above Get2455, but page order comes only from the calls in
    ''' GetVersionHistory, where 2455 is called first. Moving these definitions changes nothing on
    ''' the page.
    ''' </summary>
    Private Function Get2454() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2454", "Version 2454", "Nov 28, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fixed Override Mean Roof Height error on Solar Panels on Roofs", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fixed Missing Override GCpi Value on Buildings", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2455 adds three bullets. It is defined after Get2454, but GetVersionHistory still calls
    ''' it first.
    ''' </summary>
    Private Function Get2455() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2455", "Version 2455", "Dec 04, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Performance Related issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Current Director issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix invalid ShowReacs Error Message", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2453 adds five bullets, giving eight calls including the header and both blanks.
    ''' </summary>
    Private Function Get2453() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2453", "Version 2453", "Nov 12, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix issues with printing models", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Base Distance adjustments not always retained", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Overhang C&C pressures not populating if just C&C summary is selected", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix equation displayed for Q, the calculation was correct and the displayed formula was the only issue.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Make some headers bold that were regular font", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2452 makes thirteen calls: header, blank, four bullets, one link line, five more bullets,
    ''' and the closing blank.
    ''' </summary>
    Private Function Get2452() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2452", "Version 2452", "Nov 6, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Add ability to manually specify the GCpi value", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Allow user to Manually Override GCPi value", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix multiple issues with Overhangs in Different C&C Methods & Roof types", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Wind Parallel to Ridge on Hipped end was fixed to match recommendation by ASCE 7 Wind Subcommittee", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' The link comes straight after the hipped-end bullet it supports. Its label starts with
        ' four spaces and has no bullet, so it reads as part of that item. AddURL takes the label,
        ' the address and the link text, then colour, alignment, size and style like a bullet
        ' line, but no trailing width value.
        Call List.AddURL("    Link to Article on Hipped End:", "https://support.example/a/solutions/articles/43000715289", "Knowledge Based Article on Hipped End", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        ' Bullets resume after the link, so the link line sits between the fourth and fifth
        ' bullets of this build rather than at its end.
        Call List.AddLineMulti("• ASCE 7-05 fixed MWFRS criteria for Low rise to remove requirement for Least Horizontal Dimension check", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped fix wind arrows to show up in the right place", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped update wind directions on MWFRS to be +X, -Y, -X and +Y rather than A, B, C and D", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped Fix missing wall from MWFRS graphic", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Open Monoslope MWFRS Graphics show minimum pressure from both 0z ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2451 has three bullets in the standard shape.
    ''' </summary>
    Private Function Get2451() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2451", "Version 2451", "Oct 18, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Florida Building Code 2023 8th Edition was Added", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Building validation being checked even if structure was not a building", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Bin/Tank/Silo fixed bug where sometimes MWFRS wind on cylinder wall not calculated", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2450 has three bullets, and the middle one contains "&lt;=" as text inside the literal.
    ''' </summary>
    Private Function Get2450() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2450", "Version 2450", "Oct 12, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Natural frequency Requirements for Ch 27 Pt 2", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix A705 CC Low-Rise removed criteria requiring least-horizontal criteria be followed because ASCE 7-05 indicates AND buildings <= 60 ft.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improve performance and visual elements.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2449 opens with the same bullet string as Get2448. Each builder adds its own copy, so the
    ''' line appears under both builds.
    ''' </summary>
    Private Function Get2449() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2449", "Version 2449", "Sept 26, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix NullReferenceException errors", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Endless refreshing of Solid Signs and other models", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Loading time improved", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix OpenRoof saving issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix C&C Ch30pt6 including building criteria issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Validation for EHt > 60 ft for stepped roofs", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2448 adds three bullets, and its first one matches the first bullet of Get2449.
    ''' </summary>
    Private Function Get2448() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2448", "Version 2448", "Sept 13, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix NullReferenceException errors", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Analysis Settings missing Validation errors and warnings", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improved Report Buttons Layout", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2447 has a single bullet. The dotted name inside it is plain text.
    ''' </summary>
    Private Function Get2447() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2447", "Version 2447", "Sept 05, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix CefSettings.BrowserSubprocessPath not found errors", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2446 has one bullet, which is the same string as the last bullet of Get2445.
    ''' </summary>
    Private Function Get2446() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2446", "Version 2446", "Aug 29, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Help TOS Issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2445 adds three bullets, and its last string matches the one in Get2446.
    ''' </summary>
    Private Function Get2445() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2445", "Version 2445", "Aug 29, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Solar Panels on Roof to allow C&C method to be selected", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improvements made to Chimney calculations", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Help TOS Issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2444 has five bullets. The degree sign in the third one sits after a space, and the
    ''' literal keeps that space.
    ''' </summary>
    Private Function Get2444() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2444", "Version 2444", "Aug 24, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Analysis Table Note Errors", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Canopy fix Kh to display correct value and remove GCpi which are not needed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Open building remove 180 ° directions from pitched and troughed, since not needed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Open buildings fix some of the references that were showing wrong info", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Add videos to improve help throughout applications", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2443 adds ten bullets, making thirteen calls with the header and both blanks.
    ''' </summary>
    Private Function Get2443() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2443", "Version 2443", "Aug 21, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Solar on Roof correct reference 39.4.4 to be 29.4.4 and expand on help", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solid sign fix help and tooltips as well as validation", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Open sign fix validation for solidity ratio", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Chimney tapered option was very slow", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Tower add logic to force top entry to match bot entry from above", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Parapet improve height tooltip to indicate it's measured from lowest point.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-16 Ch 30 Part 2 should have only applied to Enclosed buildings", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solar Panels on Roof shouldn't have been allowing selection of Ch 30 Part 1", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-22 Roof Pavers wasn't showing a C&C Diagram", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-22 Solar on Ground did not have a valid selection for MWFRS method (Ch 29). Clean up validation.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2442 adds five bullets, and each string ends with a period as typed.
    ''' </summary>
    Private Function Get2442() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2442", "Version 2442", "Aug 20, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix selecting Dome Building Error.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Overhang & Soffit selection issue.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Populate C&C for Custom Overhangs.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Report settings improvements to add and remove a header/footer.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix C&C diagram when Elevated building floor is selected.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2441 adds seven bullets in the standard shape.
    ''' </summary>
    Private Function Get2441() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2441", "Version 2441", "August 17, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Improve Report Output for C&C Summary.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Missing UniqueAreas Button on C&C Tab.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Missing Overhang summary for Soffit.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix error on Standard Menu when using wizard first.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improve Report Settings.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Custom C&C Database not saving correctly.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Analysis errors on Bin when Hd < 0.5.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2440 has three bullets. The date text on this header uses a spelled-out month, like its
    ''' neighbours.
    ''' </summary>
    Private Function Get2440() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2440", "Version 2440", "August 04, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Add Advanced Print Preview Capabilities.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix errors when changing standards in Wizard.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix issues with missing report info for Freestanding Walls Attached to a Wall missing pressures.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2439 adds two bullets in the standard shape.
    ''' </summary>
    Private Function Get2439() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2439", "Version 2439", "July 17, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Updated Open building C&C Figures which weren't being shown.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Update graphics library (Eyeshot 2023)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2438 adds three bullets between its two blanks.
    ''' </summary>
    Private Function Get2438() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2438", "Version 2438", "July 10, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix export report tables to Excel error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix unit type not updating on loading a file", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix unit type not updating for solar structures on unit type change", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2437 adds six bullets.
    ''' </summary>
    Private Function Get2437() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2437", "Version 2437", "July 6, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix performance related issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Object reference not set to an instance of an object on Analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix MWFRS 3D issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improve report output for SolidSign", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix invalid C&C part for Solid Sign issue", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improve Parapet Height Entry and Validation", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2436 adds eight bullets, making eleven calls.
    ''' </summary>
    Private Function Get2436() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2436", "Version 2436", "June 26, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• ASCE 7-10/16 MWFRS Ch 28 Pt 2, Figure 28.6-1 was corrected on Load Case B", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Corrected Elevation on 3D Graphic for Elevated building", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Report a Bug unable to send error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Various Report formatting issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Scientific Notation Data Entry issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Update Analysis Window", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix PDF Report formatting issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Missing C&C image missing object error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2435 adds two bullets.
    ''' </summary>
    Private Function Get2435() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2435", "Version 2435", "June 12, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix missing Zone on ASCE 2016 and 2022 Partially Open buildings", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Sequence contains no elements on Analysis Error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2434 adds two bullets. The first names another build in its text only.
    ''' </summary>
    Private Function Get2434() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2434", "Version 2434", "June 7, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' Build numbers named inside bullet text, such as v2433 here, are plain text. Nothing
        ' links them to the builder they mention, so renumbering a build does not update them.
        Call List.AddLineMulti("• v2433 changed some parapet calculations, and now C&C summary wasn't working for Parapet", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Bug where a building without Overhang was indicating as if it had an Overhang with Soffit", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2433 makes seventeen calls: header, blank, four bullets, blank, a level-1 subheader,
    ''' eight bullets and a closing blank.
    ''' </summary>
    Private Function Get2433() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2433", "Version 2433", "June 6, 2023", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix invalid slope warning", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix A716 Ch 30 Pt 6 Parapet considering the 2' and 3' when applicable", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Parapet revised to show all applicable roof zones", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix Overhang with Parapet applying special criteria for OHS", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' This blank separates the first four bullets from the subsection heading that follows.
        Call List.AddBlank()
        ' This is the only header in the file not at level 0. It is left-aligned, passes no date
        ' text and uses the same text for both the number and title arguments, so it sits under
        ' build 2433 as a subsection rather than as another build. The bullets after it have no
        ' blank line before them, so they stay directly under this heading.
        Call List.AddHdr(1, "New Report Functionality", "New Report Functionality", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        ' These eight bullets belong under the subsection heading. They use the same bullet
        ' arguments as the rest of the build.
        Call List.AddLineMulti("• Export Tables to Excel", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Custom Report Header", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Custom Report Footer", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improved Formatting", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Reduced File Sizes", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improved performance and responsiveness", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Copy to Clipboard Capabilities", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Single window preview", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' This final blank ends the whole build, subsection included, so the next build starts one
        ' blank below the last subsection bullet.
        Call List.AddBlank()
        Return List.With()
    End Function
    Private Function Get2432() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        ' From build 2432 down to 2408 the date argument is empty. Only the builds above this
        ' point carry release date text.
        Call List.AddHdr(0, "2432", "Version 2432", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' The "<" and the zone names with apostrophes in this string are literal text.
        Call List.AddLineMulti("• Gabled Overhang with slope < 7 deg incorrectly showing 2' and 3'", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Gabled Overhang not showing pressures on MWFRS Graphics for sides", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2431 adds three bullets in the standard shape, and its header carries an empty date
    ''' string.
    ''' </summary>
    Private Function Get2431() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2431", "Version 2431", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Overhang issue where it wasn't recognizing Overhang with and without soffit", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Overhang GCpi was always displaying 0 in table", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Overhang for Monoslope A716 and A722 revised to use Fig 30.3-5a and 30.3-5b for the Top surface and wall for the bottom surface.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2430 adds two bullets.
    ''' </summary>
    Private Function Get2430() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2430", "Version 2430", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Overhang table wasn't always displaying for C&C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• MWFRS for transverse frames (Open buildings) not including Kb and Ks", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2429 adds three bullets.
    ''' </summary>
    Private Function Get2429() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2429", "Version 2429", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Solar Ch 29.4.4 added C&C Image", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-16 Ch 30 Pt 2 fixed missing C&C Image and a parameter", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Clean up issues found with calculation reports", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2428 adds two bullets.
    ''' </summary>
    Private Function Get2428() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2428", "Version 2428", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fixed various report formatting issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix viewing issues on alternate window themes", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2427 has two bullets. Both end with a zone name containing an apostrophe, which stays
    ''' inside the quotes.
    ''' </summary>
    Private Function Get2427() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2427", "Version 2427", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• ASCE 7-16 Fig 30.3-3 for Stepped, had incorrectly applied special note for Zones 2 & 3 and removed 1 instead of 1'", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-2 Fig 30.3-3 for Stepped, removed 1 instead of 1'", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2426 adds seven bullets, and one of them contains the "≤" sign.
    ''' </summary>
    Private Function Get2426() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2426", "Version 2426", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• When ASCE 7-05 selected hide C&C Summary option since it's not functional", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix issue with C&C Populate screen not updating Effective Area", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix issue with C&C entries not always updating Area, after a populate executed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Hipped Roof Cp for Hipped ends parallel to ridge should have been using Parallel to ridge criteria", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Arched roof wasn't including IsElevated Option", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' The ≤, °, and • characters are literal in the source, so the file must be saved in an
        ' encoding that holds them or they will not display as written.
        Call List.AddLineMulti("• Include C&C Method validation to check that canopy is ≤ 60 ft", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Change header color for Kd override to be pink, because Red was confused with validation error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2425 adds five bullets. One contains two spaces after a period, which the literal keeps.
    ''' </summary>
    Private Function Get2425() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2425", "Version 2425", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Add advanced options checkbox on general tab to hide/show options that are not typically utilized", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-16 doesn't have any C&C methods for Partially Open.  Followed ASCE 7-22 which has Ch 30 Pt 1 stated as being applicable for Partially Open", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix issue with elevation break in the middle of a parapet not showing MWFRS pressures", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix bug restricting use of ASCE 7-10 for ultimate only, it should be applicable for all versions", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• C&C Populate, add option to include Roof zones, wall zones or both", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2424 adds three bullets.
    ''' </summary>
    Private Function Get2424() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2424", "Version 2424", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Rolled back CEFSharp to 109.1.110 so that Windows 7 and some versions of Windows 8 would be compatible", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• For ASCE 7-16 Fig 30.3-2a made zone 1' the first one that is populated", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fixed problem where Partially Enclosed and Partially Open didn't automatically update screen and graphics", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2423 adds fifteen bullets, the most of any builder, giving eighteen calls with the header
    ''' and both blanks.
    ''' </summary>
    Private Function Get2423() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2423", "Version 2423", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• MWFRS 3D graphics, add toolbar to allow control of graphics", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix problems with opening old files with open buildings", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix sign problem with Proof calculation for max case", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Refactor G calculation that sped up calculation", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix incorrect reference for ASCE 7-22 Ch 28 Pt1 and 2 (Since 1 and 2 no longer applicable)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-16 Ch 30 Pt 3 and ASCE 7-22 Ch 30 Pt 2 add Elevation to second table for C&C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped buildings fix validation issues", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-22 Parapet needed refactored to include Kd in pressure calculation", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• LShaped Fix End2 Overhang C&C that was using End1 data", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Tornado corrections", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Cleaned up some Input Echo for Ch 26 that wasn't applicable for C&C and Parapet", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• C&C add 'a' parameter to input screen for reference", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• L-Shaped fix graphics for gabled ends", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• ASCE 7-22 Ch 28 with Parapet had a bug causing error", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Domed roof allow a cylinder height to be zero without messing up Cp_C values", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2422 adds five bullets.
    ''' </summary>
    Private Function Get2422() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2422", "Version 2422", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix Arched roof entries and model update", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Removed Perform analysis from top menu since validation not tied to it.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix open building validation issues with Trans Frames", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Improved Report a Bug option to display more info", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix problem with selecting TOC items and not showing up in printed/saved report", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2421 adds seven bullets. Its fourth bullet string also appears in Get2420 and Get2419.
    ''' </summary>
    Private Function Get2421() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2421", "Version 2421", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix validation problem with Freestanding Wall that required h>s instead of h ≥ s", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solid Sign Cf was calculating as 0 for B/s > 4 for case C", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solid Sign changed Rlr to interpolate for B/s between 4 and 5, for 0 to s.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Multi-span gabled improved to allow for multiple gabled modules to be considered in analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fixed A716 Ch 28 Pt 1 the 'Light frame' option had description and tooltip same as flexible diaphragm ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Ch 30 Pt 6 for canopy the table wasn't being included in the printed output.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• For building display the mean roof height even when override not selected", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2420 adds five bullets, four of which match strings in Get2419.
    ''' </summary>
    Private Function Get2420() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2420", "Version 2420", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Attempting to fix random 'DeferRefresh' errors occurring", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Automatic update of Slope,Pitch and RidgeHt was not working consistently", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solid sign validation fixed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Multi-span gabled improved to allow for multiple gabled modules to be considered in analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Sawtooth improved to allow for multiple monoslope modules to be considered in analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2419 adds five bullets. Only its first string differs from Get2420's list.
    ''' </summary>
    Private Function Get2419() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2419", "Version 2419", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Correction to Solar calculation to consider Ge in pressure uplift", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Automatic update of Slope,Pitch and RidgeHt was not working consistently", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Solid sign validation fixed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Multi-span gabled improved to allow for multiple gabled modules to be considered in analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Sawtooth improved to allow for multiple monoslope modules to be considered in analysis", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2418 adds two bullets.
    ''' </summary>
    Private Function Get2418() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2418", "Version 2418", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Roof Slope, pitch and ht not automatically updating on change, also not updating graphic (Enclosed Gabled)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Add tapered option on Chimney menu", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2417 adds four bullets.
    ''' </summary>
    Private Function Get2417() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2417", "Version 2417", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix issue when C&C Method is set to None", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Wizard was not working", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Tower and Chimney set up to pre-populate with starting entries", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Open building graphic not refreshing upon FileIO", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2416 adds four bullets. The "*.wnd" in the first is text, and the asterisk has no special
    ''' meaning inside a literal.
    ''' </summary>
    Private Function Get2416() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2416", "Version 2416", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix when file with *.wnd double clicked it launches application and opens file", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' 2415 in this text refers to Get2415 by wording only.
        Call List.AddLineMulti("• Fix bug introduced in 2415 that would not clear C&C entry data when new file initiated", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Hipped validation errors not being cleared", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Enclosure Type wasn't always setting correctly, indicated Open when Enclosed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2415 adds six bullets.
    ''' </summary>
    Private Function Get2415() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2415", "Version 2415", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Add lines to all tables in output to improve the format", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Add option to Populate C&C by either Overwrite or Append existing data, and also be able to specify a custom description.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• When C&C Elevations require, add option to allow it to be entered locally or globally.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix bug that allowed C&C elevation entry even for methods not utilizing it", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Show C&C Figure even if Summary selected, and no C&C entries made manually", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix various other issues encountered", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2414 adds four bullets.
    ''' </summary>
    Private Function Get2414() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2414", "Version 2414", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix some issues with Stepped roof zones and figure not being correct", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• C&C figure was not updating when dependent values changed.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Add validation check to make sure at least MWFRS or C&C method has been selected", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix MWFRS pressure on hipped ends to use Cp for normal to wind when wind is parallel to ridge.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2413 adds two bullets. The single quotes in the first are text within the literal.
    ''' </summary>
    Private Function Get2413() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2413", "Version 2413", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Remove 'Beta' designation and make it the live production version.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Security updates for new product model", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2412 adds four bullets.
    ''' </summary>
    Private Function Get2412() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2412", "Version 2412", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fix issues with Demo", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix tornado option to show up for other structures (Tower, Chimney, Open Sign)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix validation issue where error wouldn't clear for Chimney and Tower", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Correct issue with Tornado Checks to see if valid", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2411 adds three bullets.
    ''' </summary>
    Private Function Get2411() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2411", "Version 2411", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Fixed security issue when there is no license present for a new user.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix problem with C&C when changing from Ch 30 Pt 4 to Ch 30 Pt 3", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Fix bug with Solid Sign", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2410 makes nine calls: header, blank, bullet, blank, bullet, blank, lead-in bullet, video
    ''' and closing blank.
    ''' </summary>
    Private Function Get2410() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2410", "Version 2410", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' This bullet is one long literal. No split happens in this call, so any wrapping is left
        ' to whatever renders the collection.
        Call List.AddLineMulti("• Tornado loads added. This will be an option that is only available in the Ultimate version of ZalsaFen (Which is in the process of being set up), but for a limited time all licensed users will have access to the Tornado option.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' Blank lines between bullets in this build split its notes into three separate groups.
        Call List.AddLineMulti("• Fix other bugs found during testing", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' The lead-in ends with a colon because the video is added directly after it.
        Call List.AddLineMulti("• New users can get an overview of the software by watching this video:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' AddVideo takes only an identifier string. Get2409 passes the same identifier, so
        ' changing the video means updating both builders.
        Call List.AddVideo("UV6VZxsA2uw")
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2409 makes eight calls: header, blank, bullet, blank, lead-in bullet, blank, video and
    ''' closing blank.
    ''' </summary>
    Private Function Get2409() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2409", "Version 2409", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        Call List.AddLineMulti("• Ch 30 Part 3 (All standards) add Area column to C&C table with Pressure", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        Call List.AddLineMulti("• Added a video to give an overview of how to user application:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' Here a blank line separates the lead-in from the video, while Get2410 adds the video
        ' directly after its lead-in.
        Call List.AddVideo("UV6VZxsA2uw")
        Call List.AddBlank()
        Return List.With()
    End Function
    ''' <summary>
    ''' Get2408, the last and oldest entry, mixes five kinds of call: AddHdr, AddBlank,
    ''' AddLineMulti, AddLine and AddImage.
    ''' </summary>
    Private Function Get2408() As ClsOutput_Collection
        Dim List As New ClsOutput_Collection
        Call List.AddHdr(0, "2408", "Version 2408", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call List.AddBlank()
        ' This opening paragraph has no bullet glyph, so it stands apart from the feature list
        ' that follows.
        Call List.AddLineMulti("This version represents a major re-writing of the entire application on a new platform that will give a more stable, professional and reliable application.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' This lead-in bullet ends with a colon, but no video call follows in this builder. A
        ' blank and the red AddLine come next.
        Call List.AddLineMulti("• Added a video to give an overview of how to user application:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddBlank()
        ' This is the only coloured line in the file and the reason System.Windows.Media is
        ' imported. It uses AddLine, which takes no trailing width value, unlike the AddLineMulti
        ' bullet lines.
        Call List.AddLine("Video is still in editing and not ready to be released at this time.", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        ' This blank separates the red notice from the bullet list that follows.
        Call List.AddBlank()
        ' The first bullet of the feature list comes right before the first AddImage, so that
        ' image appears directly under it.
        Call List.AddLineMulti("• The new application is laid out very similar to previous versions.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' Each image is placed directly after the bullet it illustrates. AddImage takes an image
        ' name, a size and an alignment. Three images use 600 and Pavers uses 350, all centred.
        Call List.AddImage("OldVsNew", 600, HorizontalAlignment.Center)
        ' These six bullet calls run back to back. The next AddImage follows the last of them, not
        ' each one.
        Call List.AddLineMulti("• New security/licensing menu that is more intuitive and reliable", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Output report formatting improved to look more professional", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• The output formats (PDF, etc..) is more reliable", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• The help manual has been rewritten and targeted help dispersed throughout the application", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• New application should look better on a wider variety of screen sizes and resolutions", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• Visually the software has improved to utilize more help and images to improve the user experience.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' Like the other images except the last, this one passes 600 and centre alignment.
        Call List.AddImage("StructureType", 600, HorizontalAlignment.Center)
        ' The words "Red" and "Yellow" here are only text. This call passes Nothing for colour
        ' like the other bullet lines, so no colour is applied.
        Call List.AddLineMulti("• A new validation system has been implemented that is Red when there is an error and Yellow for warnings, this is intended to give users instant feedback when there is a problem.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' This bullet and the next run together before the third image, which follows the second
        ' of the pair.
        Call List.AddLineMulti("• Wind provisions from ASCE 7-22 Chapters 26 through 30 have been included.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddLineMulti("• The new Elevated building option in ASCE 7-22 has been included", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Call List.AddImage("ElevatedBuilding", 600, HorizontalAlignment.Center)
        Call List.AddLineMulti("• Added option for Roof Pavers and Ground Solar Panels that were added in ASCE 7-22", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        ' The last image passes 350 instead of 600. It comes directly after the bullet above it
        ' and just before the closing blank.
        Call List.AddImage("Pavers", 350, HorizontalAlignment.Center)
        ' This closing blank is the last item added to the page, since Get2408 is the final call
        ' in GetVersionHistory.
        Call List.AddBlank()
        Return List.With()
    End Function
End Module
