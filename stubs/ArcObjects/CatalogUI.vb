' Stand-in for the host's ESRI.ArcGIS.CatalogUI library, written from this project's calls; not the real library.
' The catalog dialog is a WinForms file (or folder) dialog; Answers lets a test answer it without a window.
Imports ESRI.ArcGIS.Catalog
Imports WF = System.Windows.Forms

Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
        Property AllowMultiSelect As Boolean
        Function DoModalOpen(p1 As Object, ByRef p2 As IEnumGxObject) As Boolean
        Function DoModalSave(p1 As Object) As Boolean
        ReadOnly Property FinalLocation As IGxObject
        ReadOnly Property InternalCatalog As Object
        ReadOnly Property Name As String
        Property ObjectFilter As IGxObjectFilter
        Property Title As String
    End Interface

    ''' <summary>A file or folder. ClassID tells folders ({A58934AD-...}) from geodatabases (.gdb/.mdb, {BDBBB40D-...}); Category names the kind.</summary>
    Public Class GxObject
        Implements IGxObject
        Public Const FolderClassID = "{A58934AD-0EC4-4B18-9AE3-DE3A7221302B}", GeodatabaseClassID = "{BDBBB40D-D0B2-11D1-AED9-080009EC734B}"
        Public ReadOnly Property FullName As String Implements IGxObject.FullName
        Public Sub New(path As String)
            FullName = path.TrimEnd("\"c, "/"c)
        End Sub
        Private ReadOnly Property Ext As String
            Get
                Return IO.Path.GetExtension(FullName).ToLowerInvariant()
            End Get
        End Property
        Public ReadOnly Property Category As String Implements IGxObject.Category
            Get
                ' Any other path that is not an existing folder, shapefiles included, is reported
                ' as "File", whereas real catalog objects give categories for their own kind, such
                ' as "Shapefile".
                Return If(Ext = ".gdb", "File Geodatabase", If(Ext = ".mdb", "Personal Geodatabase", If(IO.Directory.Exists(FullName), "Folder", "File")))
            End Get
        End Property
        Public ReadOnly Property ClassID As esriSystem.UID Implements IGxObject.ClassID
            Get
                ' Every path that does not end in .gdb or .mdb gets the folder ClassID here, plain
                ' files included, whereas real catalog objects carry the class ID of their own Gx
                ' object type.
                Return New esriSystem.UID With {.Value = If(Ext = ".gdb" OrElse Ext = ".mdb", GeodatabaseClassID, FolderClassID)}
            End Get
        End Property
        ''' <summary>
        ''' Always Nothing in this stub, whereas a real catalog object returns the IName of the
        ''' dataset or workspace it represents.
        ''' </summary>
        Public ReadOnly Property InternalObjectName As esriSystem.IName Implements IGxObject.InternalObjectName
        Public ReadOnly Property IsValid As Boolean Implements IGxObject.IsValid
            Get
                Return IO.File.Exists(FullName) OrElse IO.Directory.Exists(FullName)
            End Get
        End Property
    End Class

    Public Class EnumGxObject
        Inherits esriSystem.ListWalker(Of IGxObject)
        Implements IEnumGxObject
        Public Sub New(items As IEnumerable(Of IGxObject))
            MyBase.New(items)
        End Sub
        Public ReadOnly Property [Next] As IGxObject Implements IEnumGxObject.Next
            Get
                Return NextItem()
            End Get
        End Property
        Public Sub Reset() Implements IEnumGxObject.Reset
            Restart()
        End Sub
    End Class

    ''' <summary>What InternalCatalog returns: the chosen object.</summary>
    Public Class GxCatalog
        Public Property SelectedObject As IGxObject
    End Class

    Public Class GxDialogClass
        Implements IGxDialog, IGxObjectFilterCollection
        ''' <summary>Paths that answer the next dialogs in turn instead of a window ("" cancels).</summary>
        Public Shared ReadOnly Answers As New Queue(Of String)
        Private ReadOnly m_filters As New List(Of IGxObjectFilter)
        Private ReadOnly m_catalog As New GxCatalog
        Public Property AllowMultiSelect As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property Title As String = "" Implements IGxDialog.Title
        Public Property FinalLocation As IGxObject Implements IGxDialog.FinalLocation
        Public Property Name As String = "" Implements IGxDialog.Name
        Public Property ObjectFilter As IGxObjectFilter Implements IGxDialog.ObjectFilter
            Get
                Return m_filters.FirstOrDefault()
            End Get
            Set(value As IGxObjectFilter)
                m_filters.Clear()
                m_filters.Add(value)
            End Set
        End Property
        Public ReadOnly Property InternalCatalog As Object Implements IGxDialog.InternalCatalog
            Get
                Return m_catalog
            End Get
        End Property
        Public Sub AddFilter(filter As IGxObjectFilter, isDefault As Boolean) Implements IGxObjectFilterCollection.AddFilter
            If isDefault Then m_filters.Insert(0, filter) Else m_filters.Add(filter)
        End Sub
        Private Function FilterText() As String
            Dim parts = m_filters.Select(Function(f)
                                             Select Case f.GetType().Name
                                                 Case NameOf(GxFilterRasterDatasetsClass) : Return "Raster datasets|*.tif;*.tiff;*.img;*.asc;*.flt;*.bil"
                                                 Case NameOf(GxFilterFeatureClassesClass) : Return "Shapefiles (*.shp)|*.shp"
                                                 Case NameOf(GxFilterdBASEFilesClass) : Return "dBASE files (*.dbf)|*.dbf"
                                                 Case NameOf(GxFilterTextFilesClass) : Return "Text files|*.txt;*.csv;*.asc"
                                                 Case Else : Return "All files|*.*"
                                             End Select
                                         End Function).Distinct().ToList()
            If Not parts.Contains("All files|*.*") Then parts.Add("All files|*.*")
            Return String.Join("|", parts)
        End Function
        Private Function Ask(save As Boolean) As String
            If Answers.Count > 0 Then Return Answers.Dequeue()
            If Not save AndAlso m_filters.Any(Function(f) TypeOf f Is GxFilterWorkspacesClass) Then
                Using d As New WF.FolderBrowserDialog With {.Description = Title}
                    Return If(d.ShowDialog() = WF.DialogResult.OK, d.SelectedPath, "")
                End Using
            End If
            Using d As WF.FileDialog = If(save, CType(New WF.SaveFileDialog With {.OverwritePrompt = False}, WF.FileDialog), New WF.OpenFileDialog)
                d.Title = Title : d.Filter = FilterText() : d.AddExtension = False
                Return If(d.ShowDialog() = WF.DialogResult.OK, d.FileName, "")
            End Using
        End Function
        ''' <summary>Sets FinalLocation to the folder and Name to the name typed (as typed, with any extension).</summary>
        Public Function DoModalSave(hWnd As Object) As Boolean Implements IGxDialog.DoModalSave
            Dim path = Ask(True)
            If path = "" Then Return False
            FinalLocation = New GxObject(IO.Path.GetDirectoryName(path))
            Name = IO.Path.GetFileName(path)
            m_catalog.SelectedObject = FinalLocation
            Return True
        End Function
        Public Function DoModalOpen(hWnd As Object, ByRef selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Dim path = Ask(False)
            If path = "" Then Return False
            Dim chosen As New GxObject(path)
            FinalLocation = New GxObject(IO.Path.GetDirectoryName(chosen.FullName))
            Name = IO.Path.GetFileName(chosen.FullName)
            m_catalog.SelectedObject = chosen
            ' Only one object is ever returned, even with AllowMultiSelect set, whereas the real
            ' dialog can return several selected items.
            selection = New EnumGxObject({chosen})
            Return True
        End Function
    End Class
End Namespace
