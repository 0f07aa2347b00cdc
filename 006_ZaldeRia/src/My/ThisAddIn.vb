' Exposes the add-in's identity as fixed strings and turns identifier strings into UID objects.
' Every property returns a literal, so the values change only by editing this module, and nothing
' here reads them from the add-in's configuration. The nested IDs class lists one identifier per
' add-in component, and ToUID turns any such string into a UID of the kind the editor lookup in
' My.ArcMap builds by hand.
Imports ESRI.ArcGIS.esriSystem

Namespace My
Module ThisAddIn
    ''' <summary>
    ''' Returns the same text as the ZaldeRia namespace used by the add-in's classes.
    ''' </summary>
    Friend ReadOnly Property Name() As String
        Get
            ' Returned as a literal, so renaming the namespace does not update it.
            Return "ZaldeRia"
        End Get
    End Property

    Friend ReadOnly Property AddInID() As String
        Get
            ' A fixed identifier string in braced GUID form, returned verbatim and never
            ' generated.
            Return "{69867f0d-3af8-436a-82e9-2606e5dcbcc4}"
        End Get
    End Property

    Friend ReadOnly Property Company() As String
        Get
            Return "ET CyvoTor"
        End Get
    End Property

    Friend ReadOnly Property Version() As String
        Get
            ' Held as a String, not a numeric type.
            Return "7.0"
        End Get
    End Property

    Friend ReadOnly Property Description() As String
        Get
            Return "ET Surface 7.0 for ArcGIS Desktop"
        End Get
    End Property

    Friend ReadOnly Property Author() As String
        Get
            Return "ET CyvoTor"
        End Get
    End Property

    Friend ReadOnly Property [Date]() As String
        Get
            ' Kept as text rather than a DateTime, so a caller needing a date value must parse it.
            Return "2018/10/07"
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh UID on every call and sets its Value to id unchanged; for example
    ''' ToUID(IDs.ETS_FlowTrace) yields a UID whose Value is the string that property returns.
    ''' Nothing checks id here, so an empty or misspelled identifier still yields a UID.
    ''' </summary>
    Friend Function ToUID(ByVal id As String) As UID
        Dim uid As UID = New UIDClass()
        uid.Value = id
        Return uid
    End Function

    ''' <summary>
    ''' Each shared property returns the same string as its summary tag, built from a common prefix,
    ''' the add-in name and the member's own name joined by underscores, so the member names double
    ''' as the suffixes of the returned ids.
    ''' </summary>
    Friend Class IDs
        '''<summary>ET_CyvoTor_ZaldeRia_ZaldeRiaExtension</summary> 
        Friend Shared ReadOnly Property ZaldeRiaExtension() As String
            Get
                ' The extension entry, distinct from the editor extension id at the end of this
                ' list.
                Return "ET_CyvoTor_ZaldeRia_ZaldeRiaExtension"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_FenlaNiaMainDialog</summary> 
        Friend Shared ReadOnly Property FenlaNiaMainDialog() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_FenlaNiaMainDialog"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_DrawCrossSecLine</summary> 
        Friend Shared ReadOnly Property ETS_DrawCrossSecLine() As String
            Get
                ' Components whose names start with ETS_ keep that prefix inside the returned
                ' string, so this one ends in _ETS_DrawCrossSecLine.
                Return "ET_CyvoTor_ZaldeRia_ETS_DrawCrossSecLine"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_ProfileGraphic</summary> 
        Friend Shared ReadOnly Property ETS_ProfileGraphic() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_ProfileGraphic"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_SurfaceLayerCombo</summary> 
        Friend Shared ReadOnly Property ETS_SurfaceLayerCombo() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_SurfaceLayerCombo"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_ProfileFeature</summary> 
        Friend Shared ReadOnly Property ETS_ProfileFeature() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_ProfileFeature"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_DrawVisLine</summary> 
        Friend Shared ReadOnly Property ETS_DrawVisLine() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_DrawVisLine"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_DrawVisObserver</summary> 
        Friend Shared ReadOnly Property ETS_DrawVisObserver() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_DrawVisObserver"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_DrawVisTarget</summary> 
        Friend Shared ReadOnly Property ETS_DrawVisTarget() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_DrawVisTarget"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_PointOnSurface</summary> 
        Friend Shared ReadOnly Property ETS_PointOnSurface() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_PointOnSurface"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_PolylineOnSurface</summary> 
        Friend Shared ReadOnly Property ETS_PolylineOnSurface() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_PolylineOnSurface"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_PolygonOnSurface</summary> 
        Friend Shared ReadOnly Property ETS_PolygonOnSurface() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_PolygonOnSurface"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_SelectGraphics</summary> 
        Friend Shared ReadOnly Property ETS_SelectGraphics() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_SelectGraphics"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_RasterCellInspector</summary> 
        Friend Shared ReadOnly Property ETS_RasterCellInspector() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_RasterCellInspector"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_FlowTrace</summary> 
        Friend Shared ReadOnly Property ETS_FlowTrace() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_FlowTrace"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_ETS_PointWatershed</summary> 
        Friend Shared ReadOnly Property ETS_PointWatershed() As String
            Get
                Return "ET_CyvoTor_ZaldeRia_ETS_PointWatershed"
            End Get
        End Property
        '''<summary>ET_CyvoTor_ZaldeRia_AddInEditorExtension</summary> 
        Friend Shared ReadOnly Property AddInEditorExtension() As String
            Get
                ' Shares the class name AddInEditorExtension as its suffix; being only a string, a
                ' typo here would not be caught at compile time.
                Return "ET_CyvoTor_ZaldeRia_AddInEditorExtension"
            End Get
        End Property
    End Class

End Module
End Namespace
