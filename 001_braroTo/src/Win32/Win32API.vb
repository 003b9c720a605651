Namespace Win32

#Region "Win32 Enumerations/Structures"
    'Define a new WindowStyles Enumeration
    Public Enum WindowStyles
        wsActiveCaption = &H1 'WS_ACTIVECAPTION = The window header is active.
        wsBorder = &H800000 'WS_BORDER = A thin-line border.
        wsCaption = &HC00000 'WS_CAPTION = WS_BORDER Or WS_DLGFRAME.
        wsChild = &H40000000 'WS_CHILD = A window that is a child window.
        wsClipChildren = &H2000000 'WS_CLIPCHILDREN = Excludes the area occupied by child windows when drawing occurs within the parent window.
        wsClipSiblings = &H4000000 'WS_CLIPSIBLINGS = Clips child windows relative to each other.
        wsDisabled = &H8000000 'WS_DISABLED = A window that is initially disabled.
        wsDialogFrame = &H400000 'WS_DLGFRAME = A window with a double border but no title.
        ''' <summary>
        ''' wsGroup and wsMinimizeBox share &amp;H20000. The meaning depends on whether the window
        ''' is a control or has a title bar.
        ''' </summary>
        wsGroup = &H20000 'WS_GROUP = The first control of a group of controls.
        ''' <summary>
        ''' Evaluates to &amp;H30000.
        ''' </summary>
        wsGT = WindowStyles.wsGroup Or WindowStyles.wsTabStop  'WS_GT = WS_GROUP or WS_TABSTOP.
        wsHScroll = &H100000 'WS_HSCROLL = Has a horizontal scroll bar.
        wsMaximize = &H1000000 'WS_MAXIMIZE = Is initially maximized.
        wsMaximizeBox = &H10000 'WS_MAXIMIZEBOX = Has a maximize button.
        wsMinimize = &H20000000 'WS_MINIMIZE = Is initially minimized.
        ''' <summary>
        ''' Duplicate values in an enum make ToString return either of the names that share the
        ''' value.
        ''' </summary>
        wsMinimizeBox = &H20000 'WS_MINIMIZEBOX = Has a minimize button.
        ''' <summary>
        ''' Zero-valued members cannot be tested as flags, because (style And 0) is always 0 and
        ''' HasFlag(0) is always True.
        ''' </summary>
        wsOverLapped = &H0 'WS_OVERLAPPED = An overlapping window with a title bar and a border.
        ''' <summary>
        ''' Enum members may refer to members declared later. The result is &amp;HC00000 Or
        ''' &amp;H80000 Or &amp;H40000 Or &amp;H20000 Or &amp;H10000 = &amp;HCF0000.
        ''' </summary>
        wsOverLappedWindow = wsOverLapped Or wsCaption Or wsSysMenu Or wsThickFrame Or wsMinimizeBox Or wsMaximizeBox  'WS_OVERLAPPEDWINDOW = wsOverLapped.
        ''' <summary>
        ''' In VB, &amp;H80000000 is an Integer literal equal to -2147483648, so this member and any
        ''' combination containing it are negative.
        ''' </summary>
        wsPopUp = &H80000000 'WS_POPUP = An overlapping window with pop-up style.
        ''' <summary>
        ''' Evaluates to &amp;H80880000.
        ''' </summary>
        wsPopUpWindow = wsPopUp Or wsBorder Or wsSysMenu  'WS_POPUPWINDOW = wsPopUp Or wsBorder Or wsSysMenu.
        wsSizeBox = &H40000 'WS_SIZEBOX = A window with sizing borders.
        wsSysMenu = &H80000 'WS_SYSMENU = A window with a window menu on the Title Bar.
        ''' <summary>
        ''' wsTabStop and wsMaximizeBox share &amp;H10000, in the same way as wsGroup and
        ''' wsMinimizeBox.
        ''' </summary>
        wsTabStop = &H10000 'WS_TABSTOP = Allows a control window to be the first in a set of controls. In the set, the user can move sequentially from one control to the next (TAB key) or in the inverse direction (SHIFT+TAB).
        ''' <summary>
        ''' wsThickFrame and wsSizeBox both equal &amp;H40000.
        ''' </summary>
        wsThickFrame = &H40000 'WS_THICKFRAME = Same as wsSizeBox.
        wsTiled = &H0 'WS_TILED = Same as wsOverLapped.
        ''' <summary>
        ''' Evaluates to &amp;HCF0000.
        ''' </summary>
        wsTiledWindow = wsOverLappedWindow  'WS_TILEDWINDOW = SameAs_wsOverLappedWindow.
        wsVisible = &H10000000 'WS_VISIBLE = A window that is initially visible.
        wsVScroll = &H200000 'WS_VSCROLL = Has a vertical scroll bar.
    End Enum
    'Define a new WindowStylesEx Enumeration
    Public Enum WindowStylesEx
        wsDialogModalFrame = &H1 'WS_EX_DLGMODALFRAME = The window has a double border.
        wsNoParentNotify = &H4 'WS_EX_NOPARENTNOTIFY = The child window created with this style does not send the WM_PARENTNOTIFY message to its parent window when it is created or destroyed.
        wsTopMost = &H8 'WS_EX_TOPMOST = The window should be placed above all nontopmost windows and should stay above them, even when the window is deactivated.
        wsAcceptFiles = &H10 'WS_EX_ACCEPTFILES = The window accepts drag-drop files.
        wsTransparent = &H20 'WS_EX_TRANSPARENT = The window is not painted until all windows beneath it have been painted. 
        wsMDIChild = &H40 'WS_EX_MDICHILD = Is MDI child window.
        wsToolWindow = &H80 'WS_EX_TOOLWINDOW = The window is intended to be used as a floating toolbar. A tool window has a title bar that is shorter than a normal title bar, and the window title is drawn using a smaller font. A tool window does not appear in the taskbar or in the dialog box that appears when the user presses ALT+TAB.
        wsWindowEdge = &H100 'WS_EX_WINDOWEDGE = The window has a border with a raised edge. 
        wsClientEdge = &H200 'WS_EX_CLIENTEDGE = The window has a border with a sunken edge.
        wsContextHelp = &H400 'WS_EX_CONTEXTHELP = Includes a question mark in the title bar of the window. When the user clicks the question mark, the cursor changes to a question mark with a pointer. If the user then clicks a child window, the child receives a WM_HELP message. The child window should pass the message to its parent window procedure, whichshould call the WinHelp function using the HELP_WM_HELP command. The Help application displays a pop-up window that typically contains help for the child window.  
        wsRight = &H1000 'WS_EX_RIGHT = The window has generic "right-aligned" properties. This depends on the window class. This style has an effect only if the shell language is Hebrew, Arabic, or another language that supports reading order alignment; otherwise, the style is ignored. Using the WS_EX_RIGHT style for static or edit controls has the same effect as using the SS_RIGHT or ES_RIGHT style, respectively. Using this style with button controls has the same effect as using BS_RIGHT and BS_RIGHTBUTTON styles. 
        ''' <summary>
        ''' wsLeft, wsLTRReading and wsScrollbarRight are all 0. They describe the default state and
        ''' add nothing when Or'ed in.
        ''' </summary>
        wsLeft = &H0 'WS_EX_LEFT = The window has generic "left-aligned" properties. This is the default. 
        wsRTLReading = &H2000 'WS_EX_RTLREADING = If the shell language is Hebrew, Arabic, or another language that supports reading order alignment, the window text is displayed using right-to-left reading order properties. For other languages, the style is ignored.
        wsLTRReading = &H0 'WS_EX_LTRREADING = The window text is displayed using left-to-right reading-order properties. This is the default. 
        wsScrollbarLeft = &H4000 'WS_EX_LEFTSCROLLBAR = If the shell language is Hebrew, Arabic, or another language that supports reading order alignment, the vertical scroll bar (if present) is to the left of the client area. For other languages, the style is ignored. 
        wsScrollbarRight = &H0 'WS_EX_RIGHTSCROLLBAR = The vertical scroll bar (if present) is to the right of the client area. This is the default.
        wsControlParent = &H10000  'WS_EX_CONTROLPARENT = The window itself contains child windows that should take part in dialog box navigation. If this style is specified, the dialog manager recurses into children of this window when performing navigation operations such as handling the TAB key, an arrow key, or a keyboard mnemonic.
        wsStaticEdge = &H20000 'WS_EX_STATICEDGE = The window has a three-dimensional border style intended to be used for nonmodifiable controls. 
        wsAppWindow = &H40000 'WS_EX_APPWINDOW = Forces a top-level window onto the taskbar when the window is visible.
        ''' <summary>
        ''' Evaluates to &amp;H300.
        ''' </summary>
        wsOverlappedWindow = wsWindowEdge Or wsClientEdge  'WS_EX_OVERLAPPEDWINDOW = wsWindowEdge Or wsClientEdge. 
        ''' <summary>
        ''' Evaluates to &amp;H188.
        ''' </summary>
        wsPaletteWindow = wsWindowEdge Or wsToolWindow Or wsTopMost  'WS_EX_PALETTEWINDOW = wsWindowEdge Or wsToolWindow Or wsTopMost.
        ''' <summary>
        ''' WS_EX_LAYERED.
        ''' </summary>
        wsLayered = &H80000
        'To make a window a layered window, specify wsLayered in the CreateWindowEx function. 

        'WS_EX_NOINHERITLAYOUT = &H100000  
        'Disable inheritance of mirroring by children. This extended style disables inheritance of the window layout in situations where a parent has WS_EX_LAYOUTRTL but a child window should 
        'have the default layout orientation, left-to-right (LTR). This would be the ideal approach for child windows that contain text. An example of such a window is an edit control in a dialog box. 

        'WS_EX_APPWINDOW = &H40000  
        'Forces a top-level window onto the taskbar when the window is visible. 

        'WS_EX_CLIENTEDGE = &H200  
        'Specifies that a window has a border with a sunken edge. 

        'WS_EX_COMPOSITED = &H2000000  
        'Paints all descendants of a window in bottom-to-top painting order using double-buffering. 
        'Bottom-to-top painting order allows a descendent window to have translucency (alpha) and transparency (color-key) effects, but only if the 
        'descendent window also has the WS_EX_TRANSPARENT bit set. Double-buffering allows the window and its descendents to be painted without flicker. 

        'WS_EX_CONTEXTHELP = &H400  
        'Includes a question mark in the title bar of the window. When the user clicks the question mark, the cursor changes to a question mark with a pointer.
        'If the user then clicks a child window, the child receives a WM_HELP message. The child window should pass the message to the parent window procedure, 
        'which should call the WinHelp function using the HELP_WM_HELP command. The Help application displays a pop-up window that typically contains help 
        'for the child window. WS_EX_CONTEXTHELP cannot be used with the WS_MAXIMIZEBOX or WS_MINIMIZEBOX styles. 

        'WS_EX_CONTROLPARENT = &H10000  
        'The window itself contains child windows that should take part in dialog box navigation. If this style is specified, the dialog manager 
        'recurses into children of this window when performing navigation operations such as handling the TAB key, an arrow key, or a keyboard mnemonic.

        'WS_EX_DLGMODALFRAME = &H1  
        'The window has a modal dialog box border. 

        'WS_EX_LAYERED = &H80000  
        'Specifies that a window is a layered window. This cannot be used for child windows or if the window has a class style of either CS_OWNDC or 
        'CS_CLASSDC. Windows 8: The WS_EX_LAYERED style is supported for top-level windows and child windows. Previous Windows versions support WS_EX_LAYERED 
        'only for top-level windows. 

        'WS_EX_LAYOUTRTL = &H400000  
        'If the shell language is Hebrew, Arabic, or another language that supports reading-order alignment, the horizontal origin of the window is on the right edge.
        'Increasing horizontal values advance to the left. 

        'WS_EX_LEFT = &H0  
        'The window has generic left-aligned properties. This is the default. 

        'WS_EX_LEFTSCROLLBAR = &H4000  
        'If the shell language is Hebrew, Arabic, or another language that supports reading-order alignment, the vertical scroll bar (if present) is to the 
        'left of the client area. For other languages, the style is ignored. 

        'WS_EX_LTRREADING = &H0  
        'The window text is displayed using left-to-right reading-order properties. This is the default. 

        'WS_EX_MDICHILD = &H40  
        'The window is a MDI child window. 

        'WS_EX_NOACTIVATE = &H8000000
        'The window does not become the foreground window when the user clicks it. The system does not bring this window to the foreground when the user minimizes or closes the foreground window.

        'WS_EX_OVERLAPPEDWINDOW = (WS_EX_WINDOWEDGE | WS_EX_CLIENTEDGE)
        'Combines the WS_EX_WINDOWEDGE and WS_EX_CLIENTEDGE styles.

        'WS_EX_PALETTEWINDOW = (WS_EX_WINDOWEDGE | WS_EX_TOOLWINDOW | WS_EX_TOPMOST)
        'Combines the WS_EX_WINDOWEDGE, WS_EX_TOOLWINDOW, and WS_EX_TOPMOST styles.

        'WS_EX_RIGHT = &H1000  
        'The window has generic "right-aligned" properties. This depends on the window class. This style has an effect only if the shell language is Hebrew,
        'Arabic, or another language that supports reading-order alignment; otherwise, the style is ignored. 
        'Using the WS_EX_RIGHT style for static or edit controls has the same effect as using the SS_RIGHT or ES_RIGHT style, respectively.
        'Using this style with button controls has the same effect as using BS_RIGHT and BS_RIGHTBUTTON styles. 

        'WS_EX_RIGHTSCROLLBAR = &H0  
        'The vertical scroll bar (if present) is to the right of the client area. This is the default. 

        'WS_EX_RTLREADING = &H2000  
        'If the shell language is Hebrew, Arabic, or another language that supports reading-order alignment, the window text is displayed using right-to-left reading-order properties. For other languages, the style is ignored. 

        'WS_EX_STATICEDGE = &H20000  
        'The window has a three-dimensional border style intended to be used for items that do not accept user input. 

        'WS_EX_TOOLWINDOW = &H80  
        'The window is intended to be used as a floating toolbar. A tool window has a title bar that is shorter than a normal title bar, and the window 
        'title is drawn using a smaller font. A tool window does not appear in the taskbar or in the dialog box that appears when the user presses ALT+TAB.
        'If a tool window has a system menu, its icon is not displayed on the title bar. However, you can display the system menu by right-clicking or by 
        'typing ALT+SPACE. 

        'WS_EX_TOPMOST = &H8  
        'The window should be placed above all non-topmost windows and should stay above them, even when the window is deactivated.
        'To add or remove this style, use the SetWindowPos function. 

        'WS_EX_TRANSPARENT = &H20  
        'The window should not be painted until siblings beneath the window (that were created by the same thread) have been painted. The window
        'appears transparent because the bits of underlying sibling windows have already been painted. To achieve transparency without these restrictions, 
        'use the SetWindowRgn function. 

        'WS_EX_WINDOWEDGE = &H100  
        'The window has a border with a raised edge. 

    End Enum
    'Define a new WindowsPositions Enumeration
    Public Enum WindowPositionModes
        ''' <summary>
        ''' These are hWndInsertAfter handle values for SetWindowPos and must be passed as IntPtr.
        ''' New IntPtr(-1) keeps the sign, so topmost and non-topmost still work on 64-bit.
        ''' </summary>
        hwndBottom = 1 '  Places the window at the bottom of the Z order. If the hWnd parameter identifies a topmost window, the window loses its topmost status and is placed at the bottom of all other windows.
        hwndNoTopMost = -2 'Places the window above all non-topmost windows (that is, behind all topmost windows). This flag has no effect if the window is already a non-topmost window.
        hwndTop = 0 'Places the window at the top of the Z order.
        hwndTopMost = -1 'Places the window above all non-topmost windows. The window maintains its topmost position even when it is deactivated.
    End Enum
    'Define a new WindowsPositionsFlags Enumeration
    Public Enum ShowWindowPosition
        ''' <summary>
        ''' Bit flags for the SetWindowPos uFlags argument, combined with Or.
        ''' </summary>
        swpNoSize = &H1 '  Retains the current size (ignores the cx and cy parameters).
        swpNoMove = &H2 ' Retains the current position (ignores X and Y parameters).
        swpNoZOrder = &H4 ' Retains the current Z order (ignores the hWndInsertAfter parameter).
        swpNoRedraw = &H8 ' Does not redraw changes. If this flag is set, no repainting of any kind occurs. This applies to the client area, the nonclient area (including the title bar and scroll bars), and any part of the parent window uncovered as a result of moving a child window.
        swpNoActivate = &H10 ' Does not activate the window.
        'If SWP_NOACTIVATE is not set, the window is activated and moved to the top of either the topmost or non-topmost group. For more information, see hWndInsertAfter parameter.
        swpFrameChanged = &H20 ' Sends a WM_NCCALCSIZE message to the window, even if the window's size is not changing.
        swpShowWindow = &H40 '  Displays the window.
        swpHideWindow = &H80 ' Hides the window.
        swpNoCopyBits = &H100 ' Discards the entire contents of the client area.
        swpNoOwnerZOrder = &H200 ' Does not change the owner window's position in the Z order.
        ''' <summary>
        ''' 32 is &amp;H20, the same bit as swpFrameChanged.
        ''' </summary>
        swpDrawFrame = 32 ' Draws the frame defined in the window's class description around the window. Same as the swpFrameChanged flag.
        ''' <summary>
        ''' 512 is &amp;H200, the same bit as swpNoOwnerZOrder.
        ''' </summary>
        swpNoReposition = 512 ' Does not change the owner window's position in the Z order. Same as the swpNoOwnerZOrder flag.
    End Enum
    'Define a new ShowWindowState Enumeration
    Public Enum ShowWindow
        ''' <summary>
        ''' nCmdShow values for ShowWindow. These are plain values, not bits, so combining them with
        ''' Or produces a different command.
        ''' </summary>
        swHide = 0 'Hides the window and activates another window.
        ''' <summary>
        ''' swMaximize and swShowMaximized are both 3.
        ''' </summary>
        swMaximize = 3 'Maximizes the specified window.
        swMinimize = 6 'Minimizes the specified window and activates the next top-level window in the Z order.
        swRestore = 9 'Activates and displays the window. If the window is minimized or maximized, the system restores it to its original size and position. An application should specify this flag when restoring a minimized window.
        swShow = 5 'Activates the window and displays it in its current size and position.
        swShowDefault = 10 'Sets the show state based on the SW_* value specified in the STARTUPINFO structure passed to the CreateProcess function by the program that started the application.
        swShowMaximized = 3 'Activates the window and displays it as a maximized window.
        swShowMinimized = 2 'Activates the window and displays it as a minimized window.
        swShowMinNoActive = 7 'Displays the window as a minimized window. The active window remains active.
        swShowNA = 8 'Displays the window in its current state. The active window remains active.
        swShowNoActivate = 4 'Displays a window in its most recent size and position. The active window remains active.
        swShowNormal = 1 'Activates and displays a window. If the window is minimized or maximized, the system restores it to its original size and position. An application should specify this flag when displaying the window for the first time.
    End Enum
    ''' <summary>
    ''' Return values for WM_MOUSEACTIVATE. The "AndEat" variants also discard the mouse message
    ''' that caused the activation. These are plain values, not flags.
    ''' </summary>
    Public Enum MouseActivations
        maActivate = 1
        maActivateAndEat = 2
        maNoActivate = 3
        maNoActivateAndEat = 4
    End Enum
    ''' <summary>
    ''' uFlags for SHGetFileInfo, combined with Or. SHGFI_LARGEICON is 0, so a large icon is
    ''' returned whenever SHGFI_SMALLICON is absent.
    ''' </summary>
    Public Enum ShellFileInfoFlags
        SHGFI_ICON = &H100
        SHGFI_DISPLAYNAME = &H200
        SHGFI_TYPENAME = &H400
        SHGFI_ATTRIBUTES = &H800
        SHGFI_ICONLOCATION = &H1000
        SHGFI_EXETYPE = &H2000
        SHGFI_SYSICONINDEX = &H4000
        ''' <summary>
        ''' SHGFI_LINKOVERLAY, SHGFI_SELECTED, SHGFI_OPENICON and SHGFI_SHELLICONSIZE only modify
        ''' which icon is returned. They go together with SHGFI_ICON or SHGFI_SYSICONINDEX.
        ''' </summary>
        SHGFI_LINKOVERLAY = &H8000
        SHGFI_SELECTED = &H10000
        SHGFI_ATTR_SPECIFIED = &H20000
        SHGFI_LARGEICON = &H0
        SHGFI_SMALLICON = &H1
        SHGFI_OPENICON = &H2
        SHGFI_SHELLICONSIZE = &H4
        SHGFI_PIDL = &H8
        ''' <summary>
        ''' With this flag the path need not exist, because the file attributes passed in are used
        ''' instead of the file system.
        ''' </summary>
        SHGFI_USEFILEATTRIBUTES = &H10
    End Enum
    ''' <summary>
    ''' Field order and sizes must match the native SHFILEINFO, and cbFileInfo should be
    ''' Marshal.SizeOf of this structure. CharSet.Auto marshals as Unicode on Windows NT, so the
    ''' SHGetFileInfo declaration has to use the same character set.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Structure shFileInfo
        ''' <summary>
        ''' When SHGFI_ICON is requested, the caller owns this icon handle and must release it with
        ''' DestroyIcon.
        ''' </summary>
        Public hIcon As IntPtr
        ''' <summary>
        ''' Index into the system image list, filled when SHGFI_SYSICONINDEX or SHGFI_ICON is
        ''' requested.
        ''' </summary>
        Public iIcon As Integer
        ''' <summary>
        ''' Output attributes for SHGFI_ATTRIBUTES. With SHGFI_ATTR_SPECIFIED it is also read on
        ''' input as the set of attributes to retrieve. Declared as Integer, so a value with the top
        ''' bit set reads as negative.
        ''' </summary>
        Public dwAttributes As Integer
        ''' <summary>
        ''' 260 characters including the terminator, so a longer name comes back truncated.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        ''' <summary>
        ''' Fixed buffer of 80 characters including the terminator.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

#End Region

End Namespace
