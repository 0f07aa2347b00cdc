Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts

Friend Class RunETS
    Inherits [Module]

    ''' <summary>
    ''' Held as Object and cast back to RunETS on each read.
    ''' </summary>
    Private Shared Property _this As Object

    ''' <summary>
    ''' Retrieve the singleton instance to this module here
    ''' </summary>
    Public Shared ReadOnly Property Current() As RunETS
        Get
            If _this Is Nothing Then
                ' Looked up by module id on first use; if not found, the lookup repeats on the
                ' next call.
                _this = CType(FrameworkApplication.FindModule("FenlaNiaForPro_Module"), RunETS)
            End If
            Return CType(_this, RunETS)
        End Get
    End Property

    ''' <summary>
    ''' Called by Framework when ArcGIS Pro is closing
    ''' </summary>
    ''' <returns>False to prevent Pro from closing, otherwise True</returns>
    Protected Overrides Function CanUnload() As Boolean
        'return false to ~cancel~ Application close
        Return True
    End Function

End Class
