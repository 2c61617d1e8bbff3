' Stand-in for the host's TIN dataset (ESRI.ArcGIS.Geodatabase Tin co-class: ITin, IDataset, IGeoDataset).
' In the host a TIN is a folder; here it is a folder in the layout the extension's TIN engine reads
' (Tin.LoadWithProgress: tinn.adf or tinn.ade, tinx.adf, tinz.adf, tript.adf, trie.adf, tinmsx.adf,
' tinmsk.adf, hull.adf). As in the host, its workspace is the folder that holds it and its name and
' browse name are the folder's name. Only TinClass is written: the name Tin is the engine's own class
' (JalneVik.Tin), which files importing this namespace call by that name.
Imports System.IO
Imports Path = System.IO.Path
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>The TIN in a folder.</summary>
    Public Class TinClass
        Implements ITin, IDataset, IGeoDataset
        Private _path As String

        Public Sub New(folder As String)
            _path = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        End Sub

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Path.GetFileName(_path)
            End Get
        End Property
        ''' <summary>The folder's name without its location, as the host names a dataset for browsing.</summary>
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(Path.GetDirectoryName(_path))
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Directory.Delete(_path, True)
        End Sub
        Public Sub Rename(newName As String) Implements IDataset.Rename
            Dim target = Path.Combine(Path.GetDirectoryName(_path), newName)
            Directory.Move(_path, target)
            _path = target
        End Sub

        ''' <summary>Unknown: the engine's files hold no coordinate system.</summary>
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return New UnknownCoordinateSystem
            End Get
        End Property
        ''' <summary>The extent the header (tinn.adf) holds: four big-endian doubles from byte 40.</summary>
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim header = File.ReadAllBytes(Path.Combine(_path, "tinn.adf"))
                Dim c = Enumerable.Range(0, 4).Select(Function(i) BitConverter.ToDouble(header.Skip(40 + 8 * i).Take(8).Reverse().ToArray(), 0)).ToArray()
                Dim env As New Envelope
                env.PutCoords(c(0), c(1), c(2), c(3))
                Return env
            End Get
        End Property
    End Class

End Namespace
