' Collects the hook objects the add-in host hands to each entry point into one shared list, owned
' by the first instance whose Initialize runs. Later instances only add their hook to that list,
' and GetHook searches it by type, which is how My.ArcMap reaches the application and editor.
' Shutdown on any instance drops the shared owner, after which GetHook returns Nothing.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Desktop.AddIns
Namespace My.Internal
   ''' <summary>
   ''' A utility class to support AddIn hook between add-in host and other AddIn project in this solution.
   ''' </summary>
   ''' <remarks></remarks>
   <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
   <StartupObjectAttribute()> _
   Public Class AddInStartupObject
      Inherits ESRI.ArcGIS.Desktop.AddIns.AddInEntryPoint
      Private m_addinHooks As List(Of Object)
      Private Shared _sAddInHostManager As AddInStartupObject
      Public Sub New()
      End Sub


      <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
      Protected Overrides Function Initialize(ByVal hook As Object) As Boolean
         ' True only while no owner is registered, and the same value is returned, so only the
         ' first instance reports True.
         Dim isHookInitializer As Boolean = (_sAddInHostManager Is Nothing)

         If isHookInitializer Then
            _sAddInHostManager = Me
            m_addinHooks = New List(Of Object)
            m_addinHooks.Add(hook)
         Else
            ' Add configuration singleton hook to the collection if it does not already exist.
            If Not _sAddInHostManager.m_addinHooks.Contains(hook) Then
               _sAddInHostManager.m_addinHooks.Add(hook)
            End If
         End If
         Return isHookInitializer
      End Function


      <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
      Protected Overrides Sub Shutdown()
         _sAddInHostManager = Nothing
         m_addinHooks = Nothing
      End Sub


      <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
      Friend Shared Function GetHook(Of T As Class)() As T
         If _sAddInHostManager IsNot Nothing Then
            ' Returns the first hook in insertion order that is a T, so when two hooks match, the
            ' earlier one wins.
            For Each o As Object In _sAddInHostManager.m_addinHooks
               If TypeOf o Is T Then
                  Return DirectCast(o, T)
               End If
            Next
         End If
         Return Nothing
      End Function

      Public Shared Function GetThis() As AddInStartupObject
         Return _sAddInHostManager
      End Function
   End Class
End Namespace
