Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Geometry

Module ETSDeclarations
    ''' <summary>
    ''' With nIndex set to GWL_HWNDPARENT (-8), SetWindowLong sets the owner of a window. This
    ''' declaration binds the ANSI entry point.
    ''' </summary>
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal wNewLong As Integer) As Long 'APIs declarations
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Long 'APIs declarations
    Public Const GWL_HWNDPARENT As Integer = (-8)
    Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Field order Left, Top, Right, Bottom matches the Win32 RECT layout that GetWindowRect fills
    ''' in screen coordinates. Reordering the fields would scramble the values.
    ''' </summary>
    Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public formCombos As New frmETS_LayerCombo
    Public chartForm As frmETS_Profile  'Used to hold the frmETS_Profile from the RunChart button or TinToRaster command
    Public animStop As Boolean = False
    Public rotStop As Boolean = False
    Public sVisibilitySurface As String     ' Surface Name
    Public pVisibilityObserver As IPoint ' IPoint added for the Visibility - Line of Sight Tool
    Public pVisibilityTarget As IPoint ' IPoint added for the Visibility - Line of Sight Tool

    'Variables and Constants used by IdentifyCells
    Public Const dNoData As Double = -1000000000.0
    Public routePolyline As IPolyline
    Public routeCrossSecLength As Double
    Public routeCrossSecStep As Double
    Public routePosition As Double

    'Option setting constants for ET listviews
    Public Const colorBlack As Integer = &H0&
    ''' <summary>
    ''' Values are written as RRGGBB, with red in the high byte and blue in the low byte.
    ''' </summary>
    Public Const colorWhite As Integer = &HFFFFFF
    Public Const colorRed As Integer = &HFF0000
    Public Const colorGreen As Integer = &HFF00&
    Public Const colorBlue As Integer = &HFF

    Public rlCount As Integer 'Used by DepthOverVolume UDT in ChartDepthOverVolume method

    Public formCellInspector As frmETS_CellInspector

    ''' <summary>
    ''' Command values for the HTML Help API, passed to HTMLHelp as uCommand.
    ''' </summary>
    Private Const HH_DISPLAY_TOPIC As Integer = &H0%       ' Display help topic specified by ID number, default
    Private Const HH_SET_WIN_TYPE As Integer = &H4%
    Private Const HH_GET_WIN_TYPE As Integer = &H5%
    Private Const HH_GET_WIN_HANDLE As Integer = &H6%
    Private Const HH_DISPLAY_TEXT_POPUP As Integer = &HE%  ' Display string in a popup window
    Private Const HH_HELP_CONTEXT As Integer = &HF%    ' Display topic in drill-down popup (for VB only, use HH_DISPLAY_TEXT_POPUP for C)
    Private Const HH_TP_HELP_CONTEXTMENU As Integer = &H10%
    Private Const HH_TP_HELP_WM_HELP As Integer = &H11%

    Private Declare Function HTMLHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

    Private sHelpFile As String
    Private hwndHelp As Integer

End Module
