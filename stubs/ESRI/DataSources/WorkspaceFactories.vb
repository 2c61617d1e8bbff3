' Stand-in for the host's ESRI.ArcGIS.DataSourcesFile and ESRI.ArcGIS.DataSourcesGDB workspace factories: each opens a folder of shapefiles.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Opens a folder, found whatever the case of its path, as a workspace of shapefiles.</summary>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            fileName = ShapefileFeatureClass.FindPath(fileName)
            If Not Directory.Exists(fileName) Then Throw New DirectoryNotFoundException("Cannot open workspace " & fileName)
            Return New FolderWorkspace(fileName)
        End Function
    End Class
    Public Class ShapefileWorkspaceFactoryClass : Inherits ShapefileWorkspaceFactory
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Opens a *.gdb folder, which holds shapefiles here, as a workspace.</summary>
    Public Class FileGDBWorkspaceFactory
        Inherits DataSourcesFile.ShapefileWorkspaceFactory
    End Class
    Public Class FileGDBWorkspaceFactoryClass : Inherits FileGDBWorkspaceFactory
    End Class

End Namespace
