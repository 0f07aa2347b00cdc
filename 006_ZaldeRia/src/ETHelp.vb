Imports System.Runtime.InteropServices

Module ETHelp
    ' INTERFACE FOR WINHELP
    Private sHelpFile As String
    Private hwndHelp As Integer

    ' API CONSTANTS

    Private Const HH_DISPLAY_TOPIC As Integer = &H0
    Private Const HH_SET_WIN_TYPE As Integer = &H4
    Private Const HH_GET_WIN_TYPE As Integer = &H5
    Private Const HH_GET_WIN_HANDLE As Integer = &H6
    Private Const HH_DISPLAY_TEXT_POPUP As Integer = &HE
    Private Const HH_HELP_CONTEXT As Integer = &HF
    Private Const HH_TP_HELP_CONTEXTMENU As Integer = &H10
    Private Const HH_TP_HELP_WM_HELP As Integer = &H11

    ' OPTIONAL PARAMETERS FOR COMMAND CALLS (APPENDED TO FILENAME)
    ' -----------------------------------------------------------

    ' TOPIC COMMAND
    '"<filename.chm>::/pathandfilename.htm" e.g. "MapObjects2.chm::/overviews/mapobjects_overview.htm"
    '"<filename.chm>::/pathandfilename.htm>windowName" e.g. "MapObjects2.chm::/overviews/mapobjects_overview.htm>Main"

    ' CONTEXT COMMAND
    '"<filename.chm>::/pathandfilename.htm>windowName#ContextNumber" e.g. "MapObjects2.chm::/overviews/mapobjects_overview.htm>Main#10

    ' DISPLAY HELP
    Private Declare Function HTMLHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

End Module
