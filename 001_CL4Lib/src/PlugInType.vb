Imports System
Imports System.IO

''' <summary>
''' Stored as a Short. FileOpenMenu is 1, and each following member is one higher, up to
''' FileExportMenu at 12. No member is 0, so an unset value matches none of them. Inserting a member
''' shifts every later value.
''' </summary>
Public Enum PlugInType As Short

        ''' <summary>
        ''' File Open Plugin
        ''' </summary>
        FileOpenMenu = 1

        ''' <summary>
        ''' Segment Plugin
        ''' </summary>
        SegmentMenu

        ''' <summary>
        ''' X Section Plugin
        ''' </summary>
        XSectionMenu

        ''' <summary>
        ''' W-Section Plugin
        ''' </summary>
        WSectionMenu

        ''' <summary>
        ''' F Section Plugin
        ''' </summary>
        FSectionMenu

        ''' <summary>
        ''' TSO Section Plugin
        ''' </summary>
        TSOMenu

        ''' <summary>
        ''' TSD Section Plugin
        ''' </summary>
        TSDMenu

        ''' <summary>
        ''' Track settings
        ''' </summary>
        SettingMenu

        ''' <summary>
        ''' Track Ai
        ''' </summary>
        AIMenu

        ''' <summary>
        ''' Miscellaneous tools and other features that dont fit in other categories
        ''' </summary>
        ToolsMenu

        ''' <summary>
        ''' Graphics editing e.g. horizon, trackside shapes/sprites
        ''' </summary>
        GraphicsMenu

        ''' <summary>
        ''' File Export.
        ''' </summary>
        FileExportMenu
    End Enum
