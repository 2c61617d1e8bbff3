' Stand-in for the host's file workspaces (ESRI.ArcGIS.Geodatabase IWorkspace, IFeatureWorkspace): a folder of shapefiles (a *.gdb folder as well).
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports Path = System.IO.Path

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A folder whose shapefiles are its feature classes.</summary>
    Friend Class FolderWorkspace
        Implements IWorkspace2, IFeatureWorkspace
        Private ReadOnly _path As String

        Friend Sub New(folder As String)
            _path = Path.GetFullPath(folder)
        End Sub

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return _path
            End Get
        End Property
        ''' <summary>
        ''' This stub ignores datasetType and checks only for a shapefile of that name, whereas the
        ''' host looks for a dataset of the given type.
        ''' </summary>
        Public ReadOnly Property NameExists(datasetType As esriDatasetType, name As String) As Boolean Implements IWorkspace2.NameExists
            Get
                Return File.Exists(ShapefileFeatureClass.ShapePath(_path, name))
            End Get
        End Property

        Public Function OpenFeatureClass(name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Return ShapefileFeatureClass.Open(ShapefileFeatureClass.ShapePath(_path, name))
        End Function
        Public Function CreateFeatureClass(name As String, fields As IFields, CLSID As UID, EXTCLSID As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return ShapefileFeatureClass.Create(ShapefileFeatureClass.ShapePath(_path, name), fields)
        End Function
    End Class

End Namespace
