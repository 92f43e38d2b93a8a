''' <summary>
''' Holds the citation strings the program shows for each supported code edition, as read-only
''' shared properties grouped by chapter into nested structures and reached by paths such as
''' Ref.Ch27.Pt1.Equation. Most citations are built by interpolating the prefix properties at the
''' top (E:, T:, F: and the section sign) in front of a number, and each RefEntry receives its
''' strings in the same order as the edition labels listed in Standard. Shared initializers run in
''' declaration order within each type, so members that read other members depend on those being
''' declared above them or in another type, which initializes on first access. No instance of any
''' structure is created here; the structures only group the shared members.
''' </summary>
Public Class Ref

    ''' <summary>
    ''' Legend text for the four prefixes defined below; keep it in step with them if a prefix
    ''' changes.
    ''' </summary>
    Public Shared ReadOnly Property Abbreviations As String = "Reference Abbreviations: T: Table, F: Figure, E: Equation, §: Section"
    ''' <summary>
    ''' Equation prefix; the colon is part of the prefix, so $"{Eqn}6-15" yields "E:6-15" and
    ''' entries append only the number.
    ''' </summary>
    Public Shared ReadOnly Property Eqn As String = "E:"
    Public Shared ReadOnly Property Tbl As String = "T:"
    Public Shared ReadOnly Property Fig As String = "F:"
    ''' <summary>
    ''' ChrW(&amp;HA7) is the Unicode section sign, so $"{Sec}26.2" produces "§26.2"; unlike the
    ''' other three prefixes it carries no colon.
    ''' </summary>
    Public Shared ReadOnly Property Sec As String = ChrW(&HA7) ' §
    ''' <summary>
    ''' Seven edition labels. Only this entry, WindSpeed and FBC.RigidTileEquation pass seven
    ''' strings; every other entry passes four, in the order of the first four labels here.
    ''' </summary>
    Public Shared ReadOnly Property Standard As New RefEntry("ASCE 7-05", "ASCE 7-10", "ASCE 7-16", "ASCE 7-22", "FBC 2017", "FBC 2020", "FBC 2023")


    ''' <summary>
    ''' Chapter 26 entries; the first position mostly carries chapter-6 numbering, for example Qz
    ''' reads "E:6-15" first and "E:26.10-1" in the last two positions.
    ''' </summary>
    Public Structure Ch26


        ''' <summary>
        ''' Read by the three GCPi tooltip texts below, so it must stay declared above them; moved
        ''' lower, it would still be Nothing when they are built.
        ''' </summary>
        Public Shared ReadOnly Property Definitions As New RefEntry($"{Sec}6.2", $"{Sec}26.2", $"{Sec}26.2", $"{Sec}26.2")
        Public Shared ReadOnly Property Qz As New RefEntry($"{Eqn}6-15", $"{Eqn}27.3-1", $"{Eqn}26.10-1", $"{Eqn}26.10-1")
        Public Shared ReadOnly Property Kd As New RefEntry($"{Tbl}6-4", $"{Tbl}26.6-1", $"{Tbl}26.6-1", $"{Tbl}26.6-1")
        ''' <summary>
        ''' The first two positions are empty strings, so only the last two carry a table citation.
        ''' </summary>
        Public Shared ReadOnly Property Ke As New RefEntry("", "", $"{Tbl}26.9-1", $"{Tbl}26.10-1")
        Public Shared ReadOnly Property Kz As New RefEntry($"{Tbl}6-3", "", $"{Tbl}26.10-1", $"{Tbl}26.10-1")
        Public Shared ReadOnly Property G2 As New RefEntry($"{Eqn}6-4", $"{Eqn}26.9-6", $"{Eqn}26.11-6", $"{Eqn}26.11-6")
        Public Shared ReadOnly Property G3 As New RefEntry($"{Eqn}6-8", $"{Eqn}26.9-10", $"{Eqn}26.11-10", $"{Eqn}26.11-10")
        Public Shared ReadOnly Property Gr As New RefEntry($"{Eqn}6-9", $"{Eqn}26.9-11", $"{Eqn}26.11-11", $"{Eqn}26.11-11")
        Public Shared ReadOnly Property R As New RefEntry($"{Eqn}6-10", $"{Eqn}26.9-12", $"{Eqn}26.11-12", $"{Eqn}26.11-12")
        Public Shared ReadOnly Property Rn As New RefEntry($"{Eqn}6-11", $"{Eqn}26.9-13", $"{Eqn}26.11-13", $"{Eqn}26.11-13")
        Public Shared ReadOnly Property Izm As New RefEntry($"{Eqn}6-5", $"{Eqn}26.9-7", $"{Eqn}26.11-7", $"{Eqn}26.11-7")
        Public Shared ReadOnly Property Lzm As New RefEntry($"{Eqn}6-7", $"{Eqn}26.9-9", $"{Eqn}26.11-9", $"{Eqn}26.11-9")
        Public Shared ReadOnly Property Q As New RefEntry($"{Eqn}6-6", $"{Eqn}26.9-8", $"{Eqn}26.11-8", $"{Eqn}26.11-8")
        Public Shared ReadOnly Property Vzm As New RefEntry($"{Eqn}6-14", $"{Eqn}26.9-16", $"{Eqn}26.11-16", $"{Eqn}26.11-16")
        Public Shared ReadOnly Property N1 As New RefEntry($"{Eqn}6-12", $"{Eqn}26.9-14", $"{Eqn}26.11-14", $"{Eqn}26.11-14")

        Public Shared ReadOnly Property ExpConst As New RefEntry($"{Tbl}6-2", $"{Tbl}26.9-1", $"{Tbl}26.11-1", $"{Tbl}26.11-1")
        Public Shared ReadOnly Property MinPress As New RefEntry($"{Sec}6.1.4.1", $"{Sec}27.4.7", $"{Sec}27.1.5", $"{Sec}27.1.5")
        Public Shared ReadOnly Property GCPi As New RefEntry($"{Tbl}6-5", $"{Tbl}26.11-1", $"{Tbl}26.13-1", $"{Tbl}26.13-1")

        ''' <summary>
        ''' Tooltip texts that differ in the enclosure classes they list: four classes plus the open
        ''' and partially enclosed rule here, four classes in GCPiTT16 and three in GCPiTT10. Each
        ''' interpolates Definitions, so the text shows whatever that RefEntry's string conversion
        ''' returns, and calls Html.Subscript for the coefficient symbol. These are plain shared
        ''' read-only fields, not properties.
        ''' </summary>
        Public Shared ReadOnly GCpiTT22 As String = $"For the purpose of determining internal pressure coefficients, buildings and other structures for which internal pressure coefficients ({Html.Subscript("GC", "pi")}) apply shall be classified as enclosed, partially enclosed, partially open or " &
                                                    $"open, as defined in {Definitions}. If a building or other structure satisfies both 'open' and 'partially enclosed' enclosure classification definitions, it shall be classified as " &
                                                    $"a 'partially open' building or other structure."
        Public Shared ReadOnly GCPiTT16 As String = $"For the purpose of determining internal pressure coefficients, buildings and other structures for which internal pressure coefficients ({Html.Subscript("GC", "pi")}) apply shall be classified as enclosed, partially enclosed, partially open or " &
                                                    $"open, as defined in {Definitions}. "
        Public Shared ReadOnly GCPiTT10 As String = $"For the purpose of determining internal pressure coefficients, buildings and other structures for which internal pressure coefficients ({Html.Subscript("GC", "pi")}) apply shall be classified as enclosed, partially enclosed or " &
                                                    $"open, as defined in {Definitions}. "
        ''' <summary>
        ''' Declared after the three texts because shared initializers run top to bottom; above them
        ''' its arguments would be Nothing. GCPiTT10 fills the first two positions, so those two
        ''' editions show the same text.
        ''' </summary>
        Public Shared ReadOnly Property GCpiToolTip As New RefEntry(GCPiTT10, GCPiTT10, GCPiTT16, GCpiTT22)

        ''' <summary>
        ''' Passes seven labels in Standard's order, so the first three positions read "Wind Design
        ''' Speed" and the last four, ASCE 7-22 and the three FBC editions, read "Ultimate Wind
        ''' Design Speed".
        ''' </summary>
        Public Shared ReadOnly Property WindSpeed As New RefEntry("Wind Design Speed", "Wind Design Speed", "Wind Design Speed",
                                                                  "Ultimate Wind Design Speed", "Ultimate Wind Design Speed", "Ultimate Wind Design Speed", "Ultimate Wind Design Speed")

        ''' <summary>
        ''' Nested under Ch26 and reached as Ref.Ch26.Kzt.
        ''' </summary>
        Public Structure Kzt


            ''' <summary>
            ''' Inside Kzt the property named Fig hides the outer prefix, so the prefix must be
            ''' written Ref.Fig; an unqualified {Fig} here would name this property itself within
            ''' its own initializer.
            ''' </summary>
            Public Shared ReadOnly Property Fig As New RefEntry($"{Ref.Fig}6-1", $"{Ref.Fig}26.8-1", $"{Ref.Fig}26.8-1", $"{Ref.Fig}26.8-1")
            ''' <summary>
            ''' Qualified as Ref.Eqn in the same style as the line above, although Eqn is not hidden
            ''' inside Kzt.
            ''' </summary>
            Public Shared ReadOnly Property Equation As New RefEntry($"{Ref.Eqn}6-3", $"{Ref.Eqn}26.8-1", $"{Ref.Eqn}26.8-1", $"{Ref.Eqn}26.8-1")
        End Structure

    End Structure

    ''' <summary>
    ''' Kz citations per analysis chapter. Only the second position varies, taken from KzA10 by
    ''' chapter, while the other three are the same for all four entries.
    ''' </summary>
    Public Structure Kz10

        ''' <summary>
        ''' Indexed 0 to 3 for Ch27 to Ch30. It must stay declared above them so it is filled before
        ''' they read it, and an index beyond 3 would throw during type initialization, surfacing as
        ''' a TypeInitializationException on first use of Kz10.
        ''' </summary>
        Private Shared Property KzA10 As New List(Of String) From {$"{Tbl}27.3-1", $"{Tbl}28.3-1", $"{Tbl}29.3-1", $"{Tbl}30.3-1"}

        ''' <summary>
        ''' Traced: the entry receives "T:6-3", "T:27.3-1", "T:26.10-1", "T:26.10-1"; Ch28 differs
        ''' only in the second string, "T:28.3-1".
        ''' </summary>
        Public Shared ReadOnly Property Ch27 As New RefEntry($"{Tbl}6-3", KzA10(0), $"{Tbl}26.10-1", $"{Tbl}26.10-1")
        Public Shared ReadOnly Property Ch28 As New RefEntry($"{Tbl}6-3", KzA10(1), $"{Tbl}26.10-1", $"{Tbl}26.10-1")
        Public Shared ReadOnly Property Ch29 As New RefEntry($"{Tbl}6-3", KzA10(2), $"{Tbl}26.10-1", $"{Tbl}26.10-1")
        Public Shared ReadOnly Property Ch30 As New RefEntry($"{Tbl}6-3", KzA10(3), $"{Tbl}26.10-1", $"{Tbl}26.10-1")

    End Structure

    ''' <summary>
    ''' Chapter 27 entries, with parts and open-building figures split into nested structures.
    ''' </summary>
    Public Structure Ch27

        Public Shared ReadOnly Property Arched As New RefEntry($"{Fig}6-8", $"{Fig}27.4-3", $"{Fig}27.3-3", $"{Fig}27.3-3")

        Public Structure Pt1

            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-17", $"{Eqn}27.3-1", $"{Eqn}27.3-1", $"{Eqn}27.3-1")
            Public Shared ReadOnly Property ParapetEqn As New RefEntry($"{Eqn}6-20", $"{Eqn}27.4-4", $"{Eqn}27.3-3", $"{Eqn}27.3-3")
            Public Shared ReadOnly Property OpenBldgEqn As New RefEntry($"{Eqn}6-25", $"{Eqn}27.4-3", $"{Eqn}27.3-2", $"{Eqn}27.3-2")

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-6", $"{Fig}27.4-1", $"{Fig}27.3-1", $"{Fig}27.3-1")
            ''' <summary>
            ''' Only the fourth position is filled; the first three are empty strings.
            ''' </summary>
            Public Shared ReadOnly Property FloorWarning As New RefEntry("", "", "", $"{Sec}27.3.1.1")

            ''' <summary>
            ''' Holds method and part names rather than prefixed numbers. Because the property is
            ''' named Ref, inside Pt1 the name Ref means this property, so a qualified Ref.Fig
            ''' written here would not reach the outer prefix; the unqualified prefixes used in this
            ''' structure still resolve. The same holds in every structure below that declares a Ref
            ''' property.
            ''' </summary>
            Public Shared ReadOnly Property Ref As New RefEntry("Method 2", "Ch 27 Pt1", "Ch 27 Pt1", "Ch 27")
            Public Shared ReadOnly Property ElevatedRef As New RefEntry("", "", "", $"{Sec}27.3.1.1")

        End Structure

        Public Structure Pt2

            Public Shared ReadOnly Property Ref As New RefEntry($"{Fig}??", $"{Tbl}27.6-1", $"{Tbl}27.5-1", "N/A")

        End Structure

        Public Structure Open


            ''' <summary>
            ''' Holds the same four strings as Ch27.Pt1.OpenBldgEqn but as its own entry, so editing
            ''' one leaves the other unchanged.
            ''' </summary>
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-25", $"{Eqn}27.4-3", $"{Eqn}27.3-2", $"{Eqn}27.3-2")
            ''' <summary>
            ''' The four open-roof figures share one pattern: an A to D suffix in the first position
            ''' and figure numbers 4 to 7 after it.
            ''' </summary>
            Public Shared ReadOnly Property Monoslope As New RefEntry($"{Fig}6-18A", $"{Fig}27.4-4", $"{Fig}27.3-4", $"{Fig}27.3-4")
            Public Shared ReadOnly Property Pitched As New RefEntry($"{Fig}6-18B", $"{Fig}27.4-5", $"{Fig}27.3-5", $"{Fig}27.3-5")
            Public Shared ReadOnly Property Troughed As New RefEntry($"{Fig}6-18C", $"{Fig}27.4-6", $"{Fig}27.3-6", $"{Fig}27.3-6")
            Public Shared ReadOnly Property AlongRidge As New RefEntry($"{Fig}6-18D", $"{Fig}27.4-7", $"{Fig}27.3-7", $"{Fig}27.3-7")

        End Structure

    End Structure

    ''' <summary>
    ''' Chapter 28 entries; Pt1, Pt2 and TransverseFrames are reached as Ref.Ch28.Pt1 and so on.
    ''' </summary>
    Public Structure Ch28


        Public Shared ReadOnly Property Parapet As New RefEntry($"{Fig}??", $"{Sec}28.4.2", $"{Sec}28.3.2", $"{Sec}28.3.2")

        Public Structure Pt1

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-10", $"{Fig}28.4-1", $"{Fig}28.3-1", $"{Fig}28.3-1")
            ''' <summary>
            ''' The first position names the method, the others name the chapter and part.
            ''' </summary>
            Public Shared ReadOnly Property Ref As New RefEntry("Method 2 (Analytical Low-Rise)", "Ch 28 Pt 1", "Ch 28 Pt 1", "Ch 28")

            Public Shared ReadOnly Property WallsRoofEqn As New RefEntry($"{Eqn}6-18", $"{Eqn}28.4-1", $"{Eqn}28.3-1", $"{Eqn}28.3-1")
            Public Shared ReadOnly Property ParapetEqn As New RefEntry($"{Eqn}6-20", $"{Eqn}28.4-2", $"{Eqn}28.3-2", $"{Eqn}28.3-2")
            ''' <summary>
            ''' Same four strings as TransverseFrames.Equation below, kept as a separate entry.
            ''' </summary>
            Public Shared ReadOnly Property TransverseFramesEqn As New RefEntry("", "", $"{Eqn}28.3-3", $"{Eqn}28.3-3")

        End Structure

        Public Structure Pt2

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-2", $"{Fig}28.6-1", $"{Fig}28.5-1", "")
            Public Shared ReadOnly Property Ref As New RefEntry("Method 1 (Simplified)", "Ch 28 Pt 2", "Ch 28 Pt 2", "Ch 28")
            ''' <summary>
            ''' Holds plain identifiers rather than prefixed citations; the fourth position is
            ''' empty, as in Figure above.
            ''' </summary>
            Public Shared ReadOnly Property Image As New RefEntry("A705_Fig6_2", "A710_Fig28_6_1", "A710_Fig28_6_1", "")

        End Structure

        Public Structure TransverseFrames

            ''' <summary>
            ''' Ref and Section differ between the last two positions, while Equation below repeats
            ''' one value in both.
            ''' </summary>
            Public Shared ReadOnly Property Ref As New RefEntry("", "", $"{Fig}28.3-2", $"{Fig}28.3-3")
            Public Shared ReadOnly Property Equation As New RefEntry("", "", $"{Eqn}28.3-3", $"{Eqn}28.3-3")
            Public Shared ReadOnly Property Section As New RefEntry("", "", $"{Sec}28.3.5", $"{Sec}28.3.7")

        End Structure

    End Structure


    ''' <summary>
    ''' Chapter 30 entries, with nested structures per part and per structure type.
    ''' </summary>
    Public Structure Ch30

        ''' <summary>
        ''' Separate from Ch26.MinPress; the two cite different sections in every position.
        ''' </summary>
        Public Shared ReadOnly Property MinPress As New RefEntry($"{Sec}6.1.4.2", $"{Sec}30.2.2", $"{Sec}30.2.2", $"{Sec}30.2.2")
        Public Structure Part1

            Public Shared ReadOnly Property Walls As New RefEntry($"{Fig}6-11A", $"{Fig}30.4-1", $"{Fig}30.3-1", $"{Fig}30.3-1")
            Public Shared ReadOnly Property Gable0to7 As New RefEntry($"{Fig}6-11B", $"{Fig}30.4-2A", $"{Fig}30.3-2A", $"{Fig}30.3-2A")
            Public Shared ReadOnly Property Domed As New RefEntry($"{Fig}6-16", $"{Fig}30.4-7", $"{Fig}30.3-7", $"{Fig}30.3-7")

            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-22", $"{Eqn}30.4-1", $"{Eqn}30.3-1", $"{Eqn}30.3-1")

            ''' <summary>
            ''' Literal "N/A" fills the first two positions.
            ''' </summary>
            Public Shared ReadOnly Property LowRiseWallException As New RefEntry($"N/A", $"N/A", $"{Fig}30.3-1", $"{Fig}30.3-1")
        End Structure

        ''' <summary>
        ''' The fourth position of both entries is empty.
        ''' </summary>
        Public Structure Part2

            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-2", $"{Eqn}30.5-1", $"{Eqn}30.4-1", "")
            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-3", $"{Fig}30.5-1", $"{Fig}30.4-1", "")

        End Structure

        Public Structure Part3

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-17", $"{Fig}30.6-1", $"{Fig}30.5-1", $"{Fig}30.4-1")
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-23", $"{Eqn}30.6-1", $"{Eqn}30.5-1", $"{Eqn}30.4-1")

        End Structure

        Public Structure Part4

            Public Shared ReadOnly Property Section As New RefEntry("", $"{Sec}30.7.1.3", $"{Sec}30.6.1.3", "")
            Public Shared ReadOnly Property Table As New RefEntry($"{Tbl}Table ??", $"{Tbl}30.7-2", $"{Tbl}30.6-2", "")
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}??", $"{Eqn}30.7-1", $"{Eqn}30.6-1", "")
            ''' <summary>
            ''' Takes its value from Ch30.Part1.Walls rather than from its own strings, so changing
            ''' Walls' strings changes this entry's too. Reading it triggers Part1's initialization
            ''' first.
            ''' </summary>
            Public Shared ReadOnly Property Figure As RefEntry = Ch30.Part1.Walls

        End Structure

        ''' <summary>
        ''' Every entry here and in its nested structures fills only the last two positions.
        ''' </summary>
        Public Structure Bin
            Public Shared ReadOnly Property Equation As New RefEntry("", "", $"{Eqn}30.12-1", $"{Eqn}30.10-1")
            Public Shared ReadOnly Property Ref As New RefEntry("", "", "Ch 30 Pt 7", "Ch 30 Pt 5")
            Public Shared ReadOnly Property Floor As New RefEntry("", "", $"{Sec}30.12.5", $"{Sec}30.10.5")

            Public Shared ReadOnly Property Section As New RefEntry("", "", $"{Sec}30.12", $"{Sec}30.10")

            Public Structure Isolated

                Public Shared ReadOnly Property Wall As New RefEntry("", "", $"{Fig}30.12-1", $"{Fig}30.10-1")
                Public Shared ReadOnly Property Roof As New RefEntry("", "", $"{Fig}30.12-2", $"{Fig}30.10-2")

            End Structure

            ''' <summary>
            ''' Lists Roof before Wall, matching its figure numbers -3 and -4, whereas Isolated uses
            ''' -1 for Wall and -2 for Roof.
            ''' </summary>
            Public Structure Group

                Public Shared ReadOnly Property Roof As New RefEntry("", "", $"{Fig}30.12-3", $"{Fig}30.10-3")
                Public Shared ReadOnly Property Wall As New RefEntry("", "", $"{Fig}30.12-4", $"{Fig}30.10-4")

            End Structure

        End Structure

        Public Structure Canopy

            Public Shared ReadOnly Property Equation As New RefEntry("", "", $"{Eqn}30.11-1", $"{Eqn}30.9-1")

        End Structure

        Public Structure Overhang

            ''' <summary>
            ''' The first position is a section number, while the others name a chapter part.
            ''' </summary>
            Public Shared ReadOnly Property Ref As New RefEntry($"{Sec}6.5.11.4", "Ch 30 Pt 6", "Ch 30 Pt 6", "Ch 30 Pt 4")
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-17", $"{Eqn}30.10-1", $"{Eqn}30.9-1", $"{Eqn}30.7-1")
            Public Shared ReadOnly Property Section As New RefEntry($"{Sec}6.5.11.4.2", $"{Sec}30.10", $"{Sec}30.9", $"{Sec}30.7")

        End Structure

        Public Structure Parapet

            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-24", $"{Eqn}30.9-1", $"{Eqn}30.8-1", $"{Eqn}30.6-1")
            Public Shared ReadOnly Property Ref As New RefEntry($"{Sec}6.5.12.4.4", "Ch 30 Pt 6", "Ch 30 Pt 6", "Ch 30 Pt 4")
            ''' <summary>
            ''' Image identifiers, not citations; the first two positions share one identifier and
            ''' the last two share another.
            ''' </summary>
            Public Shared ReadOnly Property Image As New RefEntry("A710_Fig30_9_1", "A710_Fig30_9_1", "A716_Fig30_8_1", "A716_Fig30_8_1")

            ''' <summary>
            ''' Nested under Parapet; its Equation and Table hold the same middle two strings as
            ''' Part4.Equation and Part4.Table, kept as separate entries.
            ''' </summary>
            Public Structure Simplified

                Public Shared ReadOnly Property Ref As New RefEntry($"{Sec}6.5.12.4.4", "Ch 30 Pt 4", "Ch 30 Pt 4", "")
                Public Shared ReadOnly Property Equation As New RefEntry("", $"{Eqn}30.7-1", $"{Eqn}30.6-1", "")
                Public Shared ReadOnly Property Table As New RefEntry($"{Tbl}??", $"{Tbl}30.7-2", $"{Tbl}30.6-2", "")

            End Structure

        End Structure

        ''' <summary>
        ''' Open-building roof figures for components, parallel to Ch27.Open.
        ''' </summary>
        Public Structure Open

            Public Shared ReadOnly Property Monoslope As New RefEntry($"{Fig}6-19A", $"{Fig}30.8-1", $"{Fig}30.7-1", $"{Fig}30.5-1")
            Public Shared ReadOnly Property Pitched As New RefEntry($"{Fig}6-19B", $"{Fig}30.8-2", $"{Fig}30.7-2", $"{Fig}30.5-2")
            Public Shared ReadOnly Property Troughed As New RefEntry($"{Fig}6-19C", $"{Fig}30.8-3", $"{Fig}30.7-3", $"{Fig}30.5-3")

            Public Shared ReadOnly Property CCEqn As New RefEntry($"{Eqn}6-26", $"{Eqn}30.8-1", $"{Eqn}30.7-1", $"{Eqn}30.5-1")
            ''' <summary>
            ''' Mixes a section-sign citation in the first position with chapter-part names in the
            ''' others.
            ''' </summary>
            Public Shared ReadOnly Property Section As New RefEntry($"{Sec}6.5.13", "Ch 30 Pt 5", "Ch 30 Pt 5", "Ch 30 Pt 3")

        End Structure

        Public Structure RoofPavers

            ''' <summary>
            ''' Only the fourth position is filled.
            ''' </summary>
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}30.12-1")

        End Structure

    End Structure

    ''' <summary>
    ''' Every entry in Ch32 and its nested structures fills only the fourth position; the first
    ''' three are empty strings.
    ''' </summary>
    Public Structure Ch32

        Public Shared ReadOnly Property QzT As New RefEntry("", "", "", $"{Eqn}32.10-1")
        Public Shared ReadOnly Property Kdt As New RefEntry("", "", "", $"{Tbl}32.6-1")
        Public Shared ReadOnly Property Kvt As New RefEntry("", "", "", $"{Tbl}32.14-1")
        Public Shared ReadOnly Property KzTor As New RefEntry("", "", "", $"{Tbl}32.10-1")
        Public Shared ReadOnly Property GCPiT As New RefEntry("", "", "", $"{Tbl}32.6-1")

        Public Shared ReadOnly Property PressMWFRS As New RefEntry("", "", "", $"{Eqn}32.15-1")
        Public Shared ReadOnly Property ParapetEqn As New RefEntry("", "", "", $"{Eqn}32.15-3")
        Public Shared ReadOnly Property SolidSignEqn As New RefEntry("", "", "", $"{Eqn}32.16-1")
        Public Shared ReadOnly Property OtherStrucEqn As New RefEntry("", "", "", $"{Eqn}32.16-2")
        Public Shared ReadOnly Property BinEqn As New RefEntry("", "", "", $"{Eqn}32.16-5")
        Public Shared ReadOnly Property TowerRef As New RefEntry("", "", "", $"{Sec}32.16.3.1")

        ''' <summary>
        ''' A different structure from Ch29.RoofTopEquip, so callers must use the full path
        ''' Ref.Ch32.RoofTopEquip to get these strings.
        ''' </summary>
        Public Structure RoofTopEquip
            Public Shared ReadOnly Property LateralEqn As New RefEntry("", "", "", $"{Eqn}32.16-3")
            Public Shared ReadOnly Property UpliftEqn As New RefEntry("", "", "", $"{Eqn}32.16-4")

        End Structure

        Public Structure SolarRoof

            Public Shared ReadOnly Property Slope0to7Eqn As New RefEntry("", "", "", $"{Eqn}32.16-6")
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.16-7")

        End Structure

        Public Structure CCLowRise
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-1")
        End Structure

        Public Structure CCOverhang
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-5")

        End Structure

        Public Structure CCHiRise
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-2")

        End Structure

        Public Structure CCParapet
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-4")

        End Structure

        Public Structure CCCanopy
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-6")

        End Structure

        Public Structure CCBin
            Public Shared ReadOnly Property Equation As New RefEntry("", "", "", $"{Eqn}32.17-7")

        End Structure

    End Structure

    ''' <summary>
    ''' Entries for the FBC editions, the last three labels in Standard.
    ''' </summary>
    Public Structure FBC

        ''' <summary>
        ''' Passes seven strings: the four ASCE positions are empty and the three FBC positions read
        ''' "E:6-18", "E:6-34" and "E:6-18".
        ''' </summary>
        Public Shared ReadOnly Property RigidTileEquation As New RefEntry("", "", "", "", $"{Eqn}6-18", $"{Eqn}6-34", $"{Eqn}6-18")

    End Structure

    ''' <summary>
    ''' Chapter 29 entries for signs, chimneys, towers, rooftop equipment, bins and solar arrays.
    ''' </summary>
    Public Structure Ch29

        ''' <summary>
        ''' Chapter 29 references specific to bins
        ''' </summary>
        Public Structure Bin

            ''' <summary>
            ''' Both entries leave the first two positions empty and repeat one value in the last
            ''' two.
            ''' </summary>
            Public Shared ReadOnly Property Equation As New RefEntry("", "", $"{Eqn}29.4-4", $"{Eqn}29.4-4")
            Public Shared ReadOnly Property Floor As New RefEntry("", "", $"{Sec}29.4.2.3", $"{Sec}29.4.2.3")

            Public Structure Isolated

                Public Shared ReadOnly Property Ref As New RefEntry("", "", $"{Sec}29.4.2.2", $"{Sec}29.4.2.2")

            End Structure
        End Structure

        Public Structure Chimney

            ''' <summary>
            ''' Same numbering pattern as the other Chapter 29 figures: chapter 6 first, then 29.5,
            ''' then 29.4 twice.
            ''' </summary>
            Public Shared ReadOnly Property Ref As New RefEntry($"{Fig}6-21", $"{Fig}29.5-1", $"{Fig}29.4-1", $"{Fig}29.4-1")

        End Structure


        Public Structure OpenSign

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-22", $"{Fig}29.5-2", $"{Fig}29.4-2", $"{Fig}29.4-2")

        End Structure


        Public Structure Other

            ''' <summary>
            ''' The first position is an empty string, unlike Ref below, which cites a section
            ''' there.
            ''' </summary>
            Public Shared ReadOnly Property Equation As New RefEntry("", $"{Eqn}29.4-1", $"{Eqn}29.4-1", $"{Eqn}29.4-1")
            Public Shared ReadOnly Property Ref As New RefEntry($"{Sec}6.5.15", $"{Sec}29.5", $"{Sec}29.4", $"{Sec}29.4")

        End Structure


        Public Structure RoofTopEquip

            Public Shared ReadOnly Property LateralEqn As New RefEntry($"{Eqn}6-28", $"{Eqn}29.5-2", $"{Eqn}29.4-2", $"{Eqn}29.4-2")
            ''' <summary>
            ''' The literal "N/A" fills the first position, while LateralEqn above has a citation
            ''' there.
            ''' </summary>
            Public Shared ReadOnly Property UpliftEqn As New RefEntry($"N/A", $"{Eqn}29.5-3", $"{Eqn}29.4-3", $"{Eqn}29.4-3")
            Public Shared ReadOnly Property Ref As New RefEntry($"{Sec}6.5.15.1", $"{Sec}29.5.1", $"{Sec}29.4.1", $"{Sec}29.4.1")

        End Structure

        ''' <summary>
        ''' Its own entries fill the last two positions, while Ground below fills only the fourth.
        ''' </summary>
        Public Structure Solar

            Public Shared ReadOnly Property Slope0to7Ref As New RefEntry("", "", $"{Sec}29.4.3", $"{Sec}29.4.3")
            Public Shared ReadOnly Property Ref As New RefEntry("", "", $"{Sec}29.4.4", $"{Sec}29.4.4")
            Public Shared ReadOnly Property Slope0to7Fig As New RefEntry("", "", $"{Fig}29.4-7", $"{Fig}29.4-7")
            Public Shared ReadOnly Property EqualizationFig As New RefEntry("", "", $"{Fig}29.4-8", $"{Fig}29.4-8")
            Public Shared ReadOnly Property Slope0to7Eqn As New RefEntry("", "", $"{Eqn}29.4-5", $"{Eqn}29.4-5")
            Public Shared ReadOnly Property GCRnEqn As New RefEntry("", "", $"{Eqn}29.4-6", $"{Eqn}29.4-6")
            Public Shared ReadOnly Property Equation As New RefEntry("", "", $"{Eqn}29.4-7", $"{Eqn}29.4-7")

            ''' <summary>
            ''' Nested under Solar and reached as Ref.Ch29.Solar.Ground.
            ''' </summary>
            Public Structure Ground
                Public Shared ReadOnly Property Ref As New RefEntry("", "", "", $"{Sec}29.4.5")
                Public Shared ReadOnly Property Figure As New RefEntry("", "", "", $"{Fig}29.4-9")
                Public Shared ReadOnly Property FnEqn As New RefEntry("", "", "", $"{Eqn}29.4-8")
                Public Shared ReadOnly Property McEqn As New RefEntry("", "", "", $"{Eqn}29.4-9")
                Public Shared ReadOnly Property GCgnEqn As New RefEntry("", "", "", $"{Eqn}29.4-10")
                Public Shared ReadOnly Property ReducedFreqEqn As New RefEntry("", "", "", $"{Eqn}29.4-12")
                Public Shared ReadOnly Property StaticFig As New RefEntry("", "", "", $"{Fig}29.4-10")
                Public Shared ReadOnly Property DynFig As New RefEntry("", "", "", $"{Fig}29.4-11")
                Public Shared ReadOnly Property HorizForceRef As New RefEntry("", "", "", $"{Sec}29.4.5.3")

            End Structure

        End Structure

        Public Structure SolidSign

            Public Shared ReadOnly Property Ref As New RefEntry($"{Fig}6-20", $"{Fig}29.4-1", $"{Fig}29.3-1", $"{Fig}29.3-1")
            ''' <summary>
            ''' One identifier in all four positions; ImageWall below shares it only in the first
            ''' position.
            ''' </summary>
            Public Shared ReadOnly Property ImageNoWall As New RefEntry("A710_Fig29_4_1", "A710_Fig29_4_1", "A710_Fig29_4_1", "A710_Fig29_4_1")
            Public Shared ReadOnly Property ImageWall As New RefEntry("A710_Fig29_4_1", "A710_SolidSign", "A710_SolidSign", "A710_SolidSign")
            ''' <summary>
            ''' Plain text values rather than prefixed citations; the first two positions match and
            ''' the last two match.
            ''' </summary>
            Public Shared ReadOnly Property EText As New RefEntry("0.2", "0.2", "e", "e")
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}6-27", $"{Eqn}29.4-1", $"{Eqn}29.3-1", $"{Eqn}29.3-1")

            ''' <summary>
            ''' The first position is an empty string.
            ''' </summary>
            Public Shared ReadOnly Property RefAttachedWall As New RefEntry("", $"{Sec}29.4.2", $"{Sec}29.3.2", $"{Sec}29.3.2")

        End Structure

        ''' <summary>
        ''' Tower figures and equations, reached as Ref.Ch29.Tower.
        ''' </summary>
        Public Structure Tower

            Public Shared ReadOnly Property Figure As New RefEntry($"{Fig}6-23", $"{Fig}29.5-3", $"{Fig}29.4-3", $"{Fig}29.4-3")
            Public Shared ReadOnly Property Equation As New RefEntry($"{Eqn}", $"{Eqn}29.5-1", $"{Eqn}29.4-1", $"{Eqn}29.4-1")

        End Structure

    End Structure

End Class
