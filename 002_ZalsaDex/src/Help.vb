' Builds the application's help manual as ClsOutput_Collection documents, one public function per
' topic, with System.Windows.Media imported for the Colors.Blue used on entry headings. Each
' function creates a new collection, appends headings, paragraphs, blank spacers, images, video
' identifiers and links in reading order, and returns Output.[With](). Heading depth comes from
' the TOClevel argument: a builder puts its own title at TOClevel and its entries at TOClevel + 1.
' Composite builders splice other builders' results in with Output.Add, one level deeper. Some
' sections are added only when AppInfo.Name matches certain names, so one module yields different
' manuals for different products. The structures at the end hold the same wording again as
' constants, kept apart from the literals used in the builders.
Imports System.Windows.Media

''' <summary>
''' As a Module, every function here is implicitly Shared and is called without an instance. No
''' field holds state between calls, so each call starts from an empty collection and two calls
''' never share content.
''' </summary>
Public Module Help
#Region "Help Example"
    ''' <summary>
    ''' Top-level page of the manual. It has no TOClevel parameter, so its depths are fixed: the
    ''' title at level 0 and the resource headings at level 1. The title text is built from
    ''' AppInfo.Name, so if Name were "Demo" the heading would read "Demo Help" and the second text
    ''' "Demo Help Manual".
    ''' </summary>
    Public Function HelpApplication() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        ' The two empty argument positions skip AddHdr's optional parameters, so the alignment
        ' value lands in the sixth slot. Entry headings elsewhere pass a color in the seventh slot
        ' instead.
        Output.AddHdr(0, Valretro_ApplicationInfo.AppInfo.Name & " Help", Valretro_ApplicationInfo.AppInfo.Name & " Help Manual", , , Windows.HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("This is the help documentation for the application.  The help content is available in multiple places within the application.")

        Output.AddBlank()
        Output.AddLineMulti("1) This document represents a comprehensive help file that contains all help within the software.  The user can access topics by choosing the desired topic in the table Of contents window To the left, Or the user can search for specific keywords using the find icon (magnifying glass) at the bottom right hand corner for this form.")
        Output.AddBlank()
        ' AddVideo receives a bare identifier string rather than a path. The call sits between the
        ' introduction paragraph and the navigation screenshot, so the video appears first.
        Output.AddVideo("F8bXcicdH-M")
        ' AddImage takes a resource key and a numeric size. This module uses 350 for screenshots,
        ' 100 to 600 for toolbar strips and 16 for button icons. The key is a plain string, so
        ' renaming an image resource means renaming it here too.
        Output.AddImage("HelpNavigate", 350)
        Output.AddBlank()

        Output.AddLineMulti("2) Most screens that the user accesses within this application will have a 'Help' button.  Clicking the help button on a individual window will show the help that is relevant to that specific set of inputs. ")
        Output.AddBlank()
        Output.AddImage("HelpWindow", 350)
        Output.AddBlank()

        Output.AddLineMulti("3) When in a individual window hover the mouse over any cell And a help window wil pop up that provides additional help information for that specific cell.  ")
        Output.AddBlank()
        Output.AddImage("HelpTooltip", 350)
        Output.AddBlank()

        ' This paragraph has no AddBlank before it, so it follows the tooltip screenshot's
        ' trailing blank directly. The red and yellow paragraphs after it are each followed by
        ' their own screenshot.
        Output.AddLineMulti("When entering data the user will most likely encounter times where the cell goes either red Or yellow.  This Is providing the user with feedback on the value that they have specified And indicating a problem")

        Output.AddBlank()
        Output.AddLineMulti("Red - When red it indicates that the value Is Not acceptable And there Is an error.  A red error MUST be cleared before the application will allow  you to save the data And leave that particular field.  To get insight over what value Is acceptable, please hover your cursor over the red triangle In the upper right corner Of the cell, And a message pops up that indicates why the cell has an Error.  In some instances, the Error can be cleared by changing other cells As well due To the relationship between two Or more values.")
        Output.AddBlank()
        Output.AddImage("HelpError", 350)
        Output.AddBlank()

        Output.AddLineMulti("Yellow - When the cell Is yellow it indicates a warning.  You can save the data And leave the form When a warning occurs, it does Not restrict you As an Error would.  Typically warnings are indicating To the user that the value does Not look To be correct, And they might re-evaluate And make sure that it was entered as indended.  Hovering the cursor over the yellow triangle in the upper right corner will provide an information box that indicates what value(s) were expected.")
        Output.AddBlank()
        Output.AddImage("HelpWarning", 350)
        Output.AddBlank()

        ' This heading and the three after it are all level 1, so they are siblings under the
        ' level-0 title rather than nested inside one another.
        Output.AddHdr(1, "Other Help Resources", "Other Help Resources")

        Output.AddBlank()
        Output.AddLineMulti("In addition to the help resources provided here and in the application itself, there are some other external resources that may be helpful to the user:")
        Output.AddBlank()

        Output.AddHdr(1, "White Papers", "White Paper Articles")
        ' AddURL is called throughout this module with the label, the target address and the text
        ' shown for the link, in that order.
        Output.AddURL("Technical Articles Published by Valretro:", "https://www.vendor.example/articles/", "Click to View Articles")
        Output.AddBlank()

        Output.AddHdr(1, "Knowledge Base", "Knowledge Base")
        Output.AddURL("Knowledge Base for the Application:", "https://helpdesk.vendor.example/a/solutions/", "Click to View Knowledge Base")
        Output.AddBlank()

        Output.AddHdr(1, "Software Downloads", "Software Download")
        Output.AddURL("The Latest version of the software is always available here:", "https://www.vendor.example/software-downloads/", "Click to Download Software & Revision Logs")
        Output.AddBlank()

        ' The brackets escape With, a Visual Basic keyword, so it can be used as a method name.
        ' The collection this call returns is what every caller receives.
        Return Output.[With]()
    End Function
#End Region
#Region "File Menu"
    ''' <summary>
    ''' File-menu section. TOClevel defaults to 0. For example, HelpFileMenu(2) puts "File Menu" at
    ''' level 2 and each entry such as "New" at level 3.
    ''' </summary>
    Public Function HelpFileMenu(Optional TOClevel As Integer = 0) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "File Menu", "File Menu", , , Windows.HorizontalAlignment.Center)
        Output.AddLineMulti("The file menu contains all of the normal file operations that might be found in typical windows program (i.e. Microsoft Word, Excel, etc..)")
        Output.AddBlank()
        Output.AddVideo("PZ5dIsVqFOk")
        Output.AddBlank()

        ' Entry headings pass Colors.Blue in the seventh argument slot, while section titles leave
        ' it out. This is how the code tells entries and titles apart.
        Output.AddHdr(TOClevel + 1, "New", "New", , , , Colors.Blue)
        Output.AddLineMulti("Create a New file, which will erase the current data.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Open", "Open", , , , Colors.Blue)
        Output.AddLineMulti("Open an existing input file on your computer Or network.  You will need to navigate to the current folder on your commputer in order to find the file.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save", "Save", , , , Colors.Blue)
        Output.AddLineMulti("Save the current data to a file.  This will save using the current file name And file location, And if no file name has been defined then the user will be prompted to specify the file location And file name.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save As", "Save As", , , , Colors.Blue)
        Output.AddLineMulti("Save the current data to a file, And the user will be prompted to specify the file location And file name.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save Current File as Default", "Save Current File as Default", , , , Colors.Blue)
        Output.AddLineMulti("This will save the current file as the default file.  This means that when the application Is launched, then this default file will be opened when the application Is started.")
        Output.AddVideo("-WV1sS3f4ys")
        Output.AddBlank()

        ' Lowercasing Name before matching lets the two listed names match in any casing. The
        ' empty Case Else adds nothing for other names, so "Recent Files" follows the default-file
        ' video's blank line directly.
        Select Case Valretro_ApplicationInfo.AppInfo.Name.ToLower
            Case "mecastack"
                Output.AddURL("Article Link:", "https://www.vendor.example/mecastack-default-file/", "It's Not my Default")
                Output.AddBlank()
            Case "zalsafen"
                Output.AddURL("Article Link:", "https://www.vendor.example/its-not-my-default/", "It's Not my Default")
                Output.AddBlank()
            Case Else

        End Select

        Output.AddHdr(TOClevel + 1, "Recent Files", "Recent Files:", , , , Colors.Blue)
        Output.AddLineMulti("Provides a list of a few of the most recent files that have been accessed by the software.  This makes it convenient to access recent files which the user has utilized.  Please note that if those recent files or folders and deleted, renamed or moved, then the applicaiton won't be able to find this file when selected and a warning would be provided to the user indicating that the file is no longer available.")
        Output.AddBlank()

        ' Output.Add embeds the whole collection returned by the company-information Help method,
        ' at TOClevel + 1 with centered alignment. It therefore sits at the same depth as the menu
        ' entries. The video on the next line comes after that embedded section.
        Output.Add(MiscInfo.CompanyInfo.Help(TOClevel + 1, Windows.HorizontalAlignment.Center))
        Output.AddVideo("0X1Njzreomk")
        Output.AddBlank()

        ' The project-information and user-settings sections are embedded the same way and in this
        ' order. Moving these Add calls reorders the manual.
        Output.Add(MiscInfo.ProjectInfo.Help(TOClevel + 1, Windows.HorizontalAlignment.Center))
        Output.Add(MasterUserSettings.UserSettings.Help(TOClevel + 1, Windows.HorizontalAlignment.Center))

        ' No AddBlank follows this video, so the next heading (a print entry or "Exit") comes
        ' directly after it.
        Output.AddVideo("wCuc0wSM_HQ")

        ' The three print entries are added only when Name is one of the two strings in this
        ' array. The guy-wire and baseplate entries below need the first of those names only, so
        ' that name gets all five print entries, the second name gets three, and any other name
        ' gets none.
        If Extensions.InAny(Valretro_ApplicationInfo.AppInfo.Name, New String() {"ValretroStack", "QualaTia"}) = True Then
            Output.AddHdr(TOClevel + 1, "Print", "Print:", , , , Colors.Blue)
            Output.AddLineMulti("Print menu that shows various options to print different windows and/or graphics that may be useful in presenting calculations to a 3rd party.")
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Print Drawing", "Print Drawing:", , , , Colors.Blue)
            Output.AddLineMulti("Prints a 3D drawing of the overall stack, which will be the current 3D model that is displayed.")
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Print Window", "Print Window:", , , , Colors.Blue)
            Output.AddLineMulti("Prints the entire application window that includes all of the menu items, toolbars and graphics.")
            Output.AddBlank()
        End If

        If Extensions.InAny(Valretro_ApplicationInfo.AppInfo.Name, New String() {"ValretroStack"}) = True Then
            Output.AddHdr(TOClevel + 1, "Print Guy Wire", "Print Guy Wire:", , , , Colors.Blue)
            Output.AddLineMulti("Prints the guy wire hardware, which is a single page that contains all of the cable lengths and hardware details needed to convey the guy wire construction to a 3rd party.")
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Print Baseplate", "Print Baseplate:", , , , Colors.Blue)
            Output.AddLineMulti("Prints the Baseplate model which shows a 3D representation of the baseplate and the critical dimensions and bolting details.")
            Output.AddBlank()
        End If

        ' "Exit" is added after the conditional blocks for every name, so it always ends the
        ' file-menu section.
        Output.AddHdr(TOClevel + 1, "Exit", "Exit:", , , , Colors.Blue)
        Output.AddLineMulti("Closes the application.  The user will be prompted to ask if they would like to save any changes made to the file.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Help Menu"
    ''' <summary>
    ''' Help-menu section. Unlike the file-menu title, this title passes no alignment argument.
    ''' Entries sit at TOClevel + 1, so the default 0 gives a level-0 title and level-1 entries.
    ''' </summary>
    Public Function HelpMenu(Optional TOClevel As Integer = 0) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "Help Menu", "Help Menu")
        Output.AddBlank()
        Output.AddLineMulti("The Help menu is the menu that contains basic help and information about the application.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Help Manual", "Help Manual", , , , Colors.Blue)
        Output.AddLineMulti("Click this option to launch the comprehensive help for the application, which is this content.")
        Output.AddBlank()
        Output.AddVideo("yFM-034vfL8")
        Output.AddBlank()

        ' The entry's paragraph ends with a colon, and the download link added two lines down is
        ' the text it leads into.
        Output.AddHdr(TOClevel + 1, "Check for Updates", "Check for Updates", , , , Colors.Blue)
        Output.AddLineMulti("Clicking this will check to see if an update is available.  Please note that this may not always correctly indicate if an update is available.  During periods of heavy revisions to the software, we do not want to bother the client with frequent notifications that a new version is available.  For this reason we try to be selective on when we turn the 'flag' on our server indicating that a new version is available.  For this reason we recommend downloading the latest version from our website:")
        Output.AddBlank()
        Output.AddURL("Download Latest Software:", "https://www.vendor.example/software-downloads/", "Click to Go to Website")
        Output.AddBlank()
        Output.AddVideo("DMaLDi0ftXk")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Version History", "Version History", , , , Colors.Blue)
        Output.AddLineMulti("View the version history for the software.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "License", "License", , , , Colors.Blue)
        Output.AddLineMulti("This is where the user can manage all aspects of their software license. It will provide information about the users license (License number, password etc..), the ability to activate the license or deactivate it.  Here are some common license situations that may be needed: ")
        Output.AddBlank()
        Output.AddURL("Licensing and Activation", "https://helpdesk.vendor.example/a/solutions/categories/43000173030/folders/43000582342", "Link to Knowledge Base")
        Output.AddBlank()
        ' The two license videos are added back to back with no blank between them, then one blank
        ' closes the entry.
        Output.AddVideo("wGxRh0Bxpvg")
        Output.AddVideo("sR6w_FhTpP8")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "About", "About", , , , Colors.Blue)
        Output.AddLineMulti("This provides the name, copyright and version of the application.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Report a Bug", "Report a Bug", , , , Colors.Blue)
        Output.AddLineMulti("This is how the user can easily submit an email to Valretro advising of a potential problem or bug.  It is sent using the clients default email application, and it has the benefit of automatically attaching the current input file to the email (which is always required for a support request).  Please note that this option may not work with certain email applications.")
        Output.AddBlank()
        Output.AddVideo("t9zrhTMjoQM")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Teamviewer", "Teamviewer", , , , Colors.Blue)
        Output.AddLineMulti("When a client has a problem with the application it is sometimes most efficient for the Valretro Support staff to connect to their computer so that they can see the computer screen first-hand and diagnose the problem.  When this is needed, this link will download the software.  After downloading you may launch the Teamviewer application.  The user can then use the Message box to determine if a Valretro Support person is available.")
        Output.AddBlank()
        Output.AddVideo("vLgqHW1cEaQ")

        ' This trailing blank after the final video is the section's last item, so the caller's
        ' next content starts after a gap.
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Tool Bar"
    ''' <summary>
    ''' Toolbar overview that composes six toolbox builders. Each one is passed TOClevel + 1, so
    ''' HelpToolBoxAll(0) gives "Toolbar" at level 0, "File Toolbox" at level 1 and "New Button" at
    ''' level 2.
    ''' </summary>
    Public Function HelpToolBoxAll(Optional TOClevel As Integer = 0) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "Toolbar", "Toolbar", , , Windows.HorizontalAlignment.Center)
        ' Unlike most sections, the toolbar image is added before the describing paragraph, so the
        ' picture appears directly under the title.
        Output.AddImage("ToolBar", 600)
        Output.AddLineMulti("The toolbar is directly under the menu bar and is used to provide quick buttons that are useful to the user to perform common functions")
        Output.AddBlank()
        Output.AddVideo("shjLOGLq0Ec")
        Output.AddBlank()

        ' Each child gets its level passed in explicitly, so its own default does not matter here.
        ' The defaults apply only when a child is called on its own: 0 for the file and projection
        ' builders and 1 for the other four.
        Output.Add(HelpFileToolBox(TOClevel + 1))
        Output.AddBlank()

        Output.Add(HelpGraphicsToolBox(TOClevel + 1))
        Output.AddBlank()

        Output.Add(HelpPrintToolBox(TOClevel + 1))
        Output.AddBlank()

        Output.Add(HelpViewToolBox(TOClevel + 1))
        Output.AddBlank()

        Output.Add(HelpViewTypeToolBox(TOClevel + 1))
        Output.AddBlank()

        ' The order of these Add calls is the order of the toolbox sections in the manual. A blank
        ' line follows each one.
        Output.Add(HelpViewProjectionToolBox(TOClevel + 1))
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "File ToolBox"
    ''' <summary>
    ''' File toolbox section, defaulting to level 0. Its New, Open and Save paragraphs repeat the
    ''' file-menu wording as separate literals, so changing one copy leaves the others unchanged.
    ''' </summary>
    Public Function HelpFileToolBox(Optional TOClevel As Integer = 0) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "File Toolbox", "File Toolbox")
        Output.AddImage("ToolBarFile", 100)
        Output.AddLineMulti("The basic file operations: New, open and Save.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "New Buttom", "New Button", , , , Colors.Blue)
        ' Each button entry shows its icon at size 16 before the paragraph, matching the 16x
        ' images these keys name.
        Output.AddImage("NewFile_16x", 16)
        Output.AddLineMulti("Create a New file, which will erase the current data.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Open Button", "Open Button", , , , Colors.Blue)
        Output.AddImage("OpenFolder_16x", 16)
        Output.AddLineMulti("Open an existing input file on your computer Or network.  You will need to navigate to the current folder on your commputer in order to find the file.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save Button", "Save Button", , , , Colors.Blue)
        Output.AddImage("Save_16x", 16)
        Output.AddLineMulti("Save the current data to a file.  This will save using the current file name And file location, And if no file name has been defined then the user will be prompted to specify the file location And file name.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Graphics Toolbox"
    ''' <summary>
    ''' Graphics toolbox section, defaulting to level 1. It follows the same title, strip image,
    ''' summary and icon-entry pattern as the other toolbox builders.
    ''' </summary>
    Public Function HelpGraphicsToolBox(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "Graphics Toolbox", "Graphics Toolbox")
        Output.AddImage("ToolBarGraphics", 100)
        Output.AddLineMulti("Graphics options to assist user in utilizing the 3D image.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Copy", "Copy", , , , Colors.Blue)
        Output.AddImage("CopyItem_16x", 16)
        Output.AddLineMulti("Copy the 3D model to the clipboard, so that it may be pasted to another application such as Microsoft Word or any application that allows images to be pasted.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save Drawing", "Save Drawing", , , , Colors.Blue)
        Output.AddImage("CordovaMultidevice_16x", 16)
        ' The listed image formats exist only in this text. Nothing in this module checks them, so
        ' the wording must be kept in line with whatever the save feature supports.
        Output.AddLineMulti("Save an image of the graphics to a file using one of the supported image formats (bmp, png, wmf or emf).")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Save Model", "Save Model", , , , Colors.Blue)
        Output.AddImage("ThreeDScene_16x", 16)
        Output.AddLineMulti("Save a 3D model to a file using one of the supported 3D model formats (obj, stl, html, step or iges)")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Print ToolBox"
    ''' <summary>
    ''' Print toolbox section, defaulting to level 1. It has two entries, one for the graphic and
    ''' one for the whole window.
    ''' </summary>
    Public Function HelpPrintToolBox(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "Print Toolbox", "Print Toolbox")
        Output.AddImage("ToolBarPrint", 100)
        Output.AddLineMulti("Toolbar to either print the 3D Graphics or Window to a printer.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Print Graphic Button", "Print Graphic Button", , , , Colors.Blue)
        Output.AddImage("Graphics3D_16x", 16)
        Output.AddLineMulti("Print the current graphic to a printer.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Print Window Button", "Print Window Button", , , , Colors.Blue)
        Output.AddImage("Print_16x", 16)
        Output.AddLineMulti("Print the entire window (Menu, Toolbar, Graphics, etc..) to a printer.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "View Toolbox"
    ''' <summary>
    ''' View toolbox section, defaulting to level 1. Its strip image is 150 wide because it covers
    ''' eight view buttons.
    ''' </summary>
    Public Function HelpViewToolBox(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "View Toolbox", "View Toolbox")
        Output.AddImage("ToolBarViews", 150)
        Output.AddLineMulti("Toolbox allows you to quickly select different views of the model that allow better viewing of certain details. ")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Home View", "Home View", , , , Colors.Blue)
        Output.AddImage("Home_16x", 16)
        Output.AddLineMulti("Default 'Home' view which shows a similar view to the Isometric, except that it has a bit better perspective of the model.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Iso View", "Iso View", , , , Colors.Blue)
        Output.AddImage("TbIso_Image", 16)
        Output.AddLineMulti("Isometric 3D view that gives a good overall view of the model.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Bottom View", "Bottom View", , , , Colors.Blue)
        Output.AddImage("TbBottom_Image", 16)
        ' The axis directions come in opposite pairs: Bottom +Y and Top -Y, Right -X and Left +X,
        ' Back +Z and Front -Z. The same texts appear in the view-toolbox constants, so a change
        ' in axis convention must be made in both places.
        Output.AddLineMulti("View looking up from the bottom of the part (Looking in the +Y Direction)")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Top View", "Top View", , , , Colors.Blue)
        Output.AddImage("TbTop_Image", 16)
        Output.AddLineMulti("View looking down from the top of the part (Looking in the -Y Direction)")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Right View", "Right View", , , , Colors.Blue)
        Output.AddImage("TbRight_Image", 16)
        Output.AddLineMulti("View looking up from the right side of the part (Looking in the -X Direction)")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Left View", "Left View", , , , Colors.Blue)
        Output.AddImage("TbLeft_Image", 16)
        Output.AddLineMulti("View looking up from the left side of the part (Looking in the +X Direction)")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Back View", "Back View", , , , Colors.Blue)
        Output.AddImage("TbBack_Image", 16)
        Output.AddLineMulti("View looking up from the back side of the part (Looking in the +Z Direction)")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Front View", "Front View", , , , Colors.Blue)
        Output.AddImage("TbFront_Image", 16)
        Output.AddLineMulti("View looking up from the front side of the part (Looking in the -Z Direction).  This is the view the gives the best view of the dimensions and elevations.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "View Type Toolbox"
    ''' <summary>
    ''' View-type section, defaulting to level 1. It lists five render styles, each with a 16-size
    ''' icon.
    ''' </summary>
    Public Function HelpViewTypeToolBox(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "View Type Toolbox", "View Type Toolbox")
        Output.AddImage("ToolBarViewType", 150)
        Output.AddLineMulti("The view type is the style that is used to render the 3D image.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Wire Frame", "Wire Frame", , , , Colors.Blue)
        Output.AddImage("EyeShotTypeSolidWireFrame", 16)
        Output.AddLineMulti("A Wire Frame model where you can see through the parts.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Hidden Line", "Hidden Line", , , , Colors.Blue)
        Output.AddImage("EyeShotTypeHiddenLines", 16)
        Output.AddLineMulti("A Hidden Line Black and White rendering where you can't see through the part.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Flat", "Flat", , , , Colors.Blue)
        Output.AddImage("EyeShotTypeFlat", 16)
        Output.AddLineMulti("A Flat View which is 3D but has more of a flat texture.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Shaded", "Shaded", , , , Colors.Blue)
        Output.AddImage("EyeShotTypeShaded", 16)
        Output.AddLineMulti("A Shaded view that has a wire frame defining the surface with shaded surfaces.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Rendered", "Rendered", , , , Colors.Blue)
        Output.AddImage("EyeShotTypeRendered", 16)
        Output.AddLineMulti("A Rendered view that gives the most realistic 3D rendering of the object without wire frame lines being visible.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "View Projection Toolbox"
    ''' <summary>
    ''' Projection section. It defaults to level 0, unlike the graphics, print, view and view-type
    ''' builders, which default to 1, so a direct call with no argument places it one level higher
    ''' than they would be.
    ''' </summary>
    Public Function HelpViewProjectionToolBox(Optional TOClevel As Integer = 0) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "View Projection Toolbox", "View Projection Toolbox")
        Output.AddImage("ToolBarViewProjection", 125)
        Output.AddLineMulti("The projection of the model defines the perspective used for the model.")
        Output.AddBlank()

        ' The two texts passed to AddHdr keep the spelling used in the paragraph and in the
        ' matching constant. They must be changed together for the manual to stay consistent.
        Output.AddHdr(TOClevel + 1, "Orthoginal", "Orthoginal", , , , Colors.Blue)
        Output.AddImage("TbParallel_Image", 16)
        Output.AddLineMulti("The model is shown with Orthoginal lines so that the 3D image is not distorted in any way.  For example, looking at a cylinder from the end would show a perfect circle.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Perspective", "Perspective", , , , Colors.Blue)
        Output.AddImage("TbPerspective_Image", 16)
        Output.AddLineMulti("The model is modified to show perspective so that the objects that are closest appear larger.  For example, looking at a cylinder from the end would show somewhat of a telescoping cylinder.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Rebuild", "Rebuild", , , , Colors.Blue)
        Output.AddImage("EyeShotRebuild", 16)
        Output.AddLineMulti("Re-build entire 3D model and refresh graphics window.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Eyeshot Layer Panel"
    ''' <summary>
    ''' Layer-panel section, defaulting to level 1. Besides being callable on its own, it is
    ''' embedded by the 3D-graphic builder below.
    ''' </summary>
    Public Function HelpEyeshotLayerPanel(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "Layer Panel", "Layer Panel", , , Windows.HorizontalAlignment.Center)
        Output.AddBlank()

        ' The "Layers" heading passes no color, unlike the three entries after it. It works as an
        ' introduction at the same depth as those entries.
        Output.AddHdr(TOClevel + 1, "Layers", "Layers")
        Output.AddLineMulti("Entities are assigned to layers so they are grouped together with other like components.  You can use the layers by making a layer either visible (Checked) or invisible (Unchecked).  The color assigned to the layer can also be changed by clicking the color box next to the layer name.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Layer Checkbox", "Layer Checkbox", , , , Colors.Blue)
        Output.AddLineMulti("Check a layer to make it visible or uncheck to hide the layer.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Layer Name", "Layer Name", , , , Colors.Blue)
        Output.AddLineMulti("The name of the layer indicates what types of entities are contained on that layer.  The layer names are pre-defined and not not be altered by the user.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Layer Color", "Layer Color", , , , Colors.Blue)
        Output.AddLineMulti("Change the layer color by clicking the color box.")
        Output.AddBlank()

        Return Output.[With]()
    End Function
#End Region
#Region "Eyeshot Stack Panel"
    ''' <summary>
    ''' 3D-graphic section, defaulting to level 1. With TOClevel 1, the title is at level 1, the
    ''' embedded layer panel's title is at level 2 beside "Background Color", and the layer entries
    ''' fall to level 3.
    ''' </summary>
    Public Function HelpEyeshotStackPanel(Optional TOClevel As Integer = 1) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(TOClevel, "3D Graphic", "3D Graphic", , , Windows.HorizontalAlignment.Center)
        Output.AddBlank()

        Output.AddLineMulti("There is a 3D graphic of the image shown to help the user visualize the data that is entered.  As the user alters the inputs the graphic is automatically updated (as applicable).  This gives the user instant visual feedback so that they know that the entries are as intended.  There is some functionality built into the 3D graphics that may be of use:")
        Output.AddBlank()

        ' No AddBlank follows this embedded section. The layer builder ends with its own blank, so
        ' "Background Color" is still separated from it.
        Output.Add(HelpEyeshotLayerPanel(TOClevel + 1))

        Output.AddHdr(TOClevel + 1, "Background Color", "Background Color", , , , Colors.Blue)
        Output.AddLineMulti("Change the color(s) being used for the background of the 3D graphic.  The user may select a single color or a gradient of 2 to 3 colors.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Reset to Defaults", "Reset to Defaults", , , , Colors.Blue)
        Output.AddLineMulti("The 3D graphics can be manually altered by changing text, colors or placement of text.  The reset removes all changes that have been made by the user and reverts all settings back to the original default settings.")
        Output.AddBlank()

        ' The three label-placement slider entries are added only when Name is the single string
        ' in this array. The font and arrow sliders after the block are added for every name.
        If Extensions.InAny(Valretro_ApplicationInfo.AppInfo.Name, New String() {"ValretroStack"}) = True Then
            Output.AddHdr(TOClevel + 1, "Elevation Slider", "Elevation Slider", , , , Colors.Blue)
            Output.AddLineMulti("The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user.")
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Thickness Slider", "Thickness Slider", , , , Colors.Blue)
            Output.AddLineMulti("The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user.")
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Material Slider", "Material Slider", , , , Colors.Blue)
            Output.AddLineMulti("The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user.")
            Output.AddBlank()

        End If

        Output.AddHdr(TOClevel + 1, "Font Size Slider", "Font Size Slider", , , , Colors.Blue)
        Output.AddLineMulti("The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left).")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Arrow Size Slider", "Arrow Size Slider", , , , Colors.Blue)
        Output.AddLineMulti("The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left).")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Perform Analysis Button", "Perform Analysis Button", , , , Colors.Blue)
        Output.AddLineMulti("Perform an analysis of the model that is currently entered into the application.")
        Output.AddBlank()

        ' The three mouse-action entries are centered and carry no color, unlike the blue entries
        ' above them. Their second text is longer than the first, adding the mouse action in
        ' parentheses.
        Output.AddHdr(TOClevel + 1, "Move Dimensions", "Move Dimensions or Text (Left Mouse Click)", , , Windows.HorizontalAlignment.Center)
        Output.AddLineMulti("The graphic will have default settings, and we attempt to size text and place it so that the image is clean; however, due to the complexity of the image inevitably there will still be some text that is not in a good location.  The user can use their cursor to left click on the dimension/text and then continue to hold down on the left mouse button and drag the dimension to the desired location.  This can be repeatedly to 'Clean' up the model and make it easier to read. Clicking 'Reset to Defaults' will undo any changes.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Hide Entity", "Hide an Entity (Right Mouse Click)", , , Windows.HorizontalAlignment.Center)
        Output.AddLineMulti("If there is text, dimensions or even a 3D part that you wish to hide in the display, right click on that object and select Hide. Clicking 'Reset to Defaults' will undo any changes.")
        Output.AddBlank()

        Output.AddHdr(TOClevel + 1, "Change Text", "Change Text (Right Mouse Click)", , , Windows.HorizontalAlignment.Center)
        ' This is the section's final paragraph and no AddBlank follows it, so whatever the caller
        ' appends next comes directly after it.
        Output.AddLineMulti("If there is text or dimension that you wish to alter, right click the mouse button on that entity and then select 'Change Text'.  Then change the text to the desired text. Clicking 'Reset to Defaults' will undo any changes.")

        Return Output.[With]()
    End Function
#End Region

    ''' <summary>
    ''' File-menu texts as constants. Consts are shared, so they are read through the type name, for
    ''' example HelpFileMenuItems.Save, without an instance. Most values repeat the literals in
    ''' HelpFileMenu, but File is worded differently from that section's introduction, and
    ''' CompanyInfo and ProjectInfo describe sections that are built by other classes' Help methods.
    ''' </summary>
    Public Structure HelpFileMenuItems
        Const File As String = "The File menu contains the basic file operations such as Opening, Saving and Printing."
        ''' <summary>
        ''' New and Exit are Visual Basic keywords, so they are bracketed here. After a dot the
        ''' brackets are not needed, so HelpFileMenuItems.New reads the same value.
        ''' </summary>
        Const [New] As String = "Create a New file, which will erase the current data."
        Const [Open] As String = "Open an existing input file on your computer Or network.  You will need to navigate to the current folder on your commputer in order to find the file."
        Const Save As String = "Save the current data to a file.  This will save using the current file name And file location, And if no file name has been defined then the user will be prompted to specify the file location And file name."
        Const SaveAs As String = "Save the current data to a file, And the user will be prompted to specify the file location And file name."
        Const SaveCurrent As String = "This will save the current file as the default file.  This means that when the application Is launched, then this default file will be opened when the application Is started."
        Const Recent As String = "Provides a list of a few of the most recent files that have been accessed by the software.  This makes it convenient to access recent files which the user has utilized.  Please note that if those recent files or folders and deleted, renamed or moved, then the applicaiton won't be able to find this file when selected and a warning would be provided to the user indicating that the file is no longer available."
        Const [Exit] As String = "Closes the application.  The user will be prompted to ask if they would like to save any changes made to the file."
        Const CompanyInfo As String = "Enter the information for the company performing the calculations.  This is saved globally and will be used each time the software is opened.  If this data is changed, it will be changed for all subsequent calculations.  It is included in the header of the output report. "
        Const ProjectInfo As String = "The project information is shown on the header of the output report."
        Const Print As String = "Print menu that shows various options to print different windows and/or graphics that may be useful in presenting calculations to a 3rd party."
        Const PrintDrawing As String = "Prints a 3D drawing of the overall stack, which will be the current 3D model that is displayed."
        Const PrintWindow As String = "Prints the entire application window that includes all of the menu items, toolbars and graphics."
        Const PrintGuyWire As String = "Prints the guy wire hardware, which is a single page that contains all of the cable lengths and hardware details needed to convey the guy wire construction to a 3rd party."
        Const PrintBaseplate As String = "Prints the Baseplate model which shows a 3D representation of the baseplate and the critical dimensions and bolting details."
    End Structure
    ''' <summary>
    ''' Holds only the file-toolbox summary, whose text equals the paragraph under "File Toolbox".
    ''' The three button texts exist only as literals in HelpFileToolBox and HelpFileMenuItems.
    ''' </summary>
    Public Structure HelpFileToolBoxItems
        Const File As String = "The basic file operations: New, open and Save."

    End Structure
    ''' <summary>
    ''' The values match, in order, the summary and the three entries of HelpGraphicsToolBox.
    ''' </summary>
    Public Structure HelpGraphicsToolBoxItems
        Const Graphics As String = "Graphics options to assist user in utilizing the 3D image."
        Const Copy As String = "Copy the 3D model to the clipboard, so that it may be pasted to another application such as Microsoft Word or any application that allows images to be pasted."
        Const SaveDrawing As String = "Save an image of the graphics to a file using one of the supported image formats (bmp, png, wmf or emf)."
        Const SaveModel As String = "Save a 3D model to a file using one of the supported 3D model formats (obj, stl, html, step or iges)"
    End Structure
    ''' <summary>
    ''' PrintDrawing holds the text of the entry headed "Print Graphic Button", and PrintWindow
    ''' holds the text of the "Print Window Button" entry.
    ''' </summary>
    Public Structure HelpPrintToolBoxItems
        Const Print As String = "Toolbar to either print the 3D Graphics or Window to a printer."
        Const PrintDrawing As String = "Print the current graphic to a printer."
        Const PrintWindow As String = "Print the entire window (Menu, Toolbar, Graphics, etc..) to a printer."

    End Structure
    ''' <summary>
    ''' Constant names follow the projection entries. The spelling of Orthoginal matches the
    ''' heading, so a rename must reach both.
    ''' </summary>
    Public Structure HelpViewProjectionToolBoxItems
        Const ViewProjection As String = "The projection of the model defines the perspective used for the model."
        Const Orthoginal As String = "The model is shown with Orthoginal lines so that the 3D image is not distorted in any way.  For example, looking at a cylinder from the end would show a perfect circle."
        Const Perspective As String = "The model is modified to show perspective so that the objects that are closest appear larger.  For example, looking at a cylinder from the end would show somewhat of a telescoping cylinder."
        Const Rebuild As String = "Re-build entire 3D model and refresh graphics window."
    End Structure
    ''' <summary>
    ''' The values match the view-toolbox paragraphs one for one, including the axis pairs, so both
    ''' copies must change together.
    ''' </summary>
    Public Structure HelpViewToolBoxItems
        Const Views As String = "Toolbox allows you to quickly select different views of the model that allow better viewing of certain details. "
        Const Home As String = "Default 'Home' view which shows a similar view to the Isometric, except that it has a bit better perspective of the model."
        Const ISO As String = "Isometric 3D view that gives a good overall view of the model."
        Const Bottom As String = "View looking up from the bottom of the part (Looking in the +Y Direction)"
        Const Top As String = "View looking down from the top of the part (Looking in the -Y Direction)"
        Const Right As String = "View looking up from the right side of the part (Looking in the -X Direction)"
        Const Left As String = "View looking up from the left side of the part (Looking in the +X Direction)"
        Const Back As String = "View looking up from the back side of the part (Looking in the +Z Direction)"
        Const Front As String = "View looking up from the front side of the part (Looking in the -Z Direction).  This is the view the gives the best view of the dimensions and elevations."
    End Structure
    ''' <summary>
    ''' The values match the five view-type entries and the section summary in HelpViewTypeToolBox.
    ''' </summary>
    Public Structure HelpViewTypeToolBoxItems
        Const ViewType As String = "The view type is the style that is used to render the 3D image."
        Const WireFrame As String = "A Wire Frame model where you can see through the parts."
        Const HiddenLine As String = "A Hidden Line Black and White rendering where you can't see through the part."
        Const Flat As String = "A Flat View which is 3D but has more of a flat texture."
        Const Shaded As String = "A Shaded view that has a wire frame defining the surface with shaded surfaces."
        Const Rendered As String = "A Rendered view that gives the most realistic 3D rendering of the object without wire frame lines being visible."
    End Structure

    ''' <summary>
    ''' This structure gathers the texts of both the layer panel and the 3D-graphic panel into one
    ''' type. Its values repeat the literals those two builders use, so an edit in one place leaves
    ''' the other unchanged.
    ''' </summary>
    Public Structure HelpEyeshotPanelItems
        Const Layers As String = "Entities are assigned to layers so they are grouped together with other like components.  You can use the layers by making a layer either visible (Checked) or invisible (Unchecked).  The color assigned to the layer can also be changed by clicking the color box next to the layer name."
        Const LayerName As String = "The name of the layer indicates what types of entities are contained on that layer.  The layer names are pre-defined and not not be altered by the user."
        Const LayerCheckbox As String = "Check a layer to make it visible or uncheck to hide the layer."
        Const LayerColor As String = "Change the layer color by clicking the color box."
        Const BackgroundColor As String = "Change the color(s) being used for the background of the 3D graphic.  The user may select a single color or a gradient of 2 to 3 colors."
        Const ResetDefaults As String = "The 3D graphics can be manually altered by changing text, colors or placement of text.  The reset removes all changes that have been made by the user and reverts all settings back to the original default settings."
        Const Elevations As String = "The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user."
        Const Thickness As String = "The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user."
        Const Material As String = "The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user."
        Const Dimensions As String = "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user."
        Const Font As String = "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left)."
        Const Arrows As String = "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left)."
        Const PerformAnalysis As String = "Perform an analysis of the model that is currently entered into the application."
    End Structure


End Module
