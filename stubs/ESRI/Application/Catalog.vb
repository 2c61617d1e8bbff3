' Stand-in for the host's ESRI.ArcGIS.Catalog and ESRI.ArcGIS.CatalogUI: catalog objects, the browse dialog (GxDialog, a Windows Forms file or folder dialog) and the spatial reference dialog.
Imports System.IO

Namespace ESRI.ArcGIS.Catalog

    ''' <summary>An item of the catalog: a file or folder path.</summary>
    Public Interface IGxObject
        ReadOnly Property Name As String
        ReadOnly Property FullName As String
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    ''' <summary>Which items a browse dialog offers: a file filter ("Shapefile|*.shp"), or folders when Nothing.</summary>
    Public Interface IGxObjectFilter
        ReadOnly Property Name As String
        ReadOnly Property FileFilter As String
    End Interface

    Public Class GxObject
        Implements IGxObject
        Public Sub New(fullName As String)
            Me.FullName = fullName
        End Sub
        Public ReadOnly Property FullName As String Implements IGxObject.FullName
        Public ReadOnly Property Name As String Implements IGxObject.Name
            Get
                Return Path.GetFileName(FullName.TrimEnd(Path.DirectorySeparatorChar))
            End Get
        End Property
    End Class

    Friend Class EnumGxObject
        Implements IEnumGxObject
        Private ReadOnly _items As List(Of IGxObject)
        Private _i As Integer
        Friend Sub New(items As IEnumerable(Of IGxObject))
            _items = items.ToList()
        End Sub
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If _i >= _items.Count Then Return Nothing
            _i += 1
            Return _items(_i - 1)
        End Function
        Public Sub Reset() Implements IEnumGxObject.Reset
            _i = 0
        End Sub
    End Class

    ''' <summary>Offers shapefiles.</summary>
    Public Class GxFilterShapefiles
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "Shapefiles" Implements IGxObjectFilter.Name
        Public ReadOnly Property FileFilter As String = "Shapefile (*.shp)|*.shp" Implements IGxObjectFilter.FileFilter
    End Class
    Public Class GxFilterShapefilesClass : Inherits GxFilterShapefiles
    End Class

    ''' <summary>Offers folders (workspaces).</summary>
    Public Class GxFilterContainers
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "Folders" Implements IGxObjectFilter.Name
        Public ReadOnly Property FileFilter As String = Nothing Implements IGxObjectFilter.FileFilter
    End Class
    Public Class GxFilterContainersClass : Inherits GxFilterContainers
    End Class

End Namespace

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property Title As String
        Property ButtonCaption As String
        Property AllowMultiSelect As Boolean
        Property ObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Property StartingLocation As Object
        Property Name As String
        ReadOnly Property FinalLocation As ESRI.ArcGIS.Catalog.IGxObject
        Function DoModalOpen(parentWindow As Integer, ByRef selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean
        Function DoModalSave(parentWindow As Integer) As Boolean
    End Interface

    ''' <summary>The browse dialog: a Windows Forms folder dialog when the filter offers folders (or none is set), else a file dialog.</summary>
    Public Class GxDialog
        Implements IGxDialog

        Public Property Title As String = "" Implements IGxDialog.Title
        ''' <summary>
        ''' Stored here but never used by either dialog, unlike ArcObjects, where it sets the
        ''' caption of the dialog's accept button.
        ''' </summary>
        Public Property ButtonCaption As String = "" Implements IGxDialog.ButtonCaption
        Public Property AllowMultiSelect As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        ''' <summary>The folder the dialog opens in (a path).</summary>
        Public Property StartingLocation As Object Implements IGxDialog.StartingLocation
        ''' <summary>The file name picked by DoModalSave.</summary>
        Public Property Name As String = "" Implements IGxDialog.Name
        Private _final As ESRI.ArcGIS.Catalog.IGxObject
        ''' <summary>The folder of the last pick.</summary>
        Public ReadOnly Property FinalLocation As ESRI.ArcGIS.Catalog.IGxObject Implements IGxDialog.FinalLocation
            Get
                Return _final
            End Get
        End Property

        Private ReadOnly Property FileFilter As String
            Get
                Return If(ObjectFilter Is Nothing, Nothing, ObjectFilter.FileFilter)
            End Get
        End Property

        ''' <summary>Shows the dialog; True with the picked items in selection, False when cancelled.</summary>
        Public Function DoModalOpen(parentWindow As Integer, ByRef selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            ' The parentWindow handle is ignored here, so the Windows Forms dialog has no set
            ' owner, unlike ArcObjects, where the dialog opens as a child of that window.
            Dim picked As String()
            If FileFilter Is Nothing Then
                Using dlg As New FolderBrowserDialog With {.Description = Title, .SelectedPath = CStr(If(StartingLocation, ""))}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return False
                    picked = {dlg.SelectedPath}
                End Using
            Else
                Using dlg As New OpenFileDialog With {.Title = Title, .Filter = FileFilter, .Multiselect = AllowMultiSelect, .InitialDirectory = CStr(If(StartingLocation, ""))}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return False
                    picked = dlg.FileNames
                End Using
            End If
            selection = New ESRI.ArcGIS.Catalog.EnumGxObject(picked.Select(Function(f) CType(New ESRI.ArcGIS.Catalog.GxObject(f), ESRI.ArcGIS.Catalog.IGxObject)))
            _final = New ESRI.ArcGIS.Catalog.GxObject(If(FileFilter Is Nothing, picked(0), System.IO.Path.GetDirectoryName(picked(0))))
            Return True
        End Function

        ''' <summary>Shows a save dialog; True with Name and FinalLocation set, False when cancelled.</summary>
        Public Function DoModalSave(parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            ' The parentWindow handle is ignored here, unlike ArcObjects, where the save dialog is
            ' owned by that window.
            Using dlg As New SaveFileDialog With {.Title = Title, .Filter = If(FileFilter, ""), .FileName = Name, .InitialDirectory = CStr(If(StartingLocation, ""))}
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                Name = System.IO.Path.GetFileName(dlg.FileName)
                _final = New ESRI.ArcGIS.Catalog.GxObject(System.IO.Path.GetDirectoryName(dlg.FileName))
            End Using
            Return True
        End Function
    End Class
    Public Class GxDialogClass : Inherits GxDialog
    End Class

    Public Interface ISpatialReferenceDialog
        Function DoModalEdit(spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, editXY As Boolean, editZ As Boolean, editM As Boolean, editXYResolution As Boolean, editZMResolution As Boolean, hParent As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    ''' <summary>
    ''' The spatial reference dialog: shows the reference's name and imports one from a .prj file, typed in its box
    ''' or picked with Import... (read as a layer's .prj is); OK gives the shown reference back, Cancel gives Nothing.
    ''' </summary>
    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog
        Public Function DoModalEdit(spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, editXY As Boolean, editZ As Boolean, editM As Boolean, editXYResolution As Boolean, editZMResolution As Boolean, hParent As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference Implements ISpatialReferenceDialog.DoModalEdit
            ' The edit flags and hParent are ignored here, so every reference is handled the same
            ' way and the form has no set owner, unlike ArcObjects, where these flags choose which
            ' properties the dialog lets the user edit.
            Using form As New Form With {.Text = "Spatial Reference Properties", .ClientSize = New Drawing.Size(400, 100), .FormBorderStyle = FormBorderStyle.FixedDialog}
                Dim shown As New Label With {.Text = If(spatialReference Is Nothing, "Unknown", spatialReference.Name), .Bounds = New Drawing.Rectangle(10, 10, 380, 20)}
                Dim prj As New TextBox With {.Bounds = New Drawing.Rectangle(10, 38, 290, 22)}, import As New Button With {.Text = "Import...", .Bounds = New Drawing.Rectangle(310, 36, 80, 24)}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Drawing.Rectangle(220, 68, 80, 24)}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Drawing.Rectangle(310, 68, 80, 24)}
                AddHandler prj.TextChanged, Sub()
                                                If Not prj.Text.EndsWith(".prj", StringComparison.OrdinalIgnoreCase) OrElse Not File.Exists(prj.Text) Then Return
                                                spatialReference = ESRI.ArcGIS.Geodatabase.ShapefileFeatureClass.ReadPrj(File.ReadAllText(prj.Text))
                                                shown.Text = spatialReference.Name
                                            End Sub
                AddHandler import.Click, Sub()
                                             Using dlg As New OpenFileDialog With {.Title = "Import", .Filter = "Projection files (*.prj)|*.prj"}
                                                 If dlg.ShowDialog(form) = DialogResult.OK Then prj.Text = dlg.FileName
                                             End Using
                                         End Sub
                form.Controls.AddRange({shown, prj, import, ok, cancel})
                form.AcceptButton = ok : form.CancelButton = cancel
                If form.ShowDialog() <> DialogResult.OK Then Return Nothing
            End Using
            Return spatialReference
        End Function
    End Class
    Public Class SpatialReferenceDialogClass : Inherits SpatialReferenceDialog
    End Class

End Namespace
