' Stand-in for the host's stdole library (OLE font), written from this project's calls; not the real library.
Namespace stdole
    Public Interface IFontDisp
        Property Bold As Boolean
        Property Italic As Boolean
        Property Name As String
        Property Underline As Boolean
    End Interface
    Public Class StdFont
        Implements IFontDisp
        Public Property Bold As Boolean Implements IFontDisp.Bold
        Public Property Italic As Boolean Implements IFontDisp.Italic
        Public Property Name As String = "Arial" Implements IFontDisp.Name
        Public Property Underline As Boolean Implements IFontDisp.Underline
    End Class
End Namespace
