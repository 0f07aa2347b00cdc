Imports System.Xml.Serialization

Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts

Friend Class RunETS
  Inherits [Module]


#Region "Module Management"

  ''' <summary>
  '''  Retrieve the singleton instance to this module here. If pressent do not create a new instance!
  ''' </summary>
  ''' <remarks></remarks>
  Private Shared Property _this As Object
  ''' <summary>
  ''' Looks up the module once and caches it. While the lookup returns Nothing, it is repeated on
  ''' the next call.
  ''' </summary>
  Public Shared ReadOnly Property Current() As RunETS
    Get
      If _this Is Nothing Then
        _this = DirectCast(FrameworkApplication.FindModule("FenlaNiaForPro_Module"), RunETS)
      End If

      Return DirectCast(_this, RunETS)
    End Get
  End Property

  ''' <summary>
  ''' Returning True lets the framework unload this module whenever it asks.
  ''' </summary>
  Protected Overrides Function CanUnload() As Boolean

    Return True

  End Function

#End Region

End Class
