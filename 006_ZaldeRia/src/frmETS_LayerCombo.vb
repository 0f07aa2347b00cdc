''' <summary>
''' Never shown: holds the surface layer name of a loaded project (ETSDeclarations.formCombos).
''' The live choice is the toolbar surface combo, kept in ETSDeclarations.sVisibilitySurface.
''' </summary>
Public Class frmETS_LayerCombo
End Class
