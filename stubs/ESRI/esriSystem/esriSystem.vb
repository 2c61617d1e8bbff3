' Stand-in for the host's ESRI.ArcGIS.esriSystem namespace: arrays, UIDs, names, clone, cancel tracking, progressors, zip archives.
Imports System.IO
Imports System.IO.Compression

Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>An ordered list of objects.</summary>
    Public Interface IArray
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
        Sub Add(unk As Object)
    End Interface

    ''' <summary>Array co-class: a plain list.</summary>
    Public Class Array
        Implements IArray
        Private ReadOnly _items As New List(Of Object)
        Public ReadOnly Property Count As Integer Implements IArray.Count
            Get
                Return _items.Count
            End Get
        End Property
        Public ReadOnly Property Element(index As Integer) As Object Implements IArray.Element
            Get
                Return _items(index)
            End Get
        End Property
        Public Sub Add(unk As Object) Implements IArray.Add
            _items.Add(unk)
        End Sub
    End Class
    Public Class ArrayClass : Inherits Array
    End Class

    ''' <summary>A unique identifier (GUID or ProgID text).</summary>
    Public Interface IUID
        Property Value As Object
    End Interface

    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class
    Public Class UIDClass : Inherits UID
    End Class

    ''' <summary>A name object that opens what it names.</summary>
    Public Interface IName
        Property NameString As String
        Function Open() As Object
    End Interface

    ''' <summary>Copies an object.</summary>
    Public Interface IClone
        Function Clone() As IClone
        Sub Assign(src As IClone)
        Function IsEqual(other As IClone) As Boolean
        Function IsIdentical(other As IClone) As Boolean
    End Interface

    ''' <summary>A progressor that moves in steps.</summary>
    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Position As Integer
        Property Message As String
        Sub [Step]()
        Sub Hide()
    End Interface

    ''' <summary>Lets a long operation be cancelled and report progress.</summary>
    Public Interface ITrackCancel
        Property CheckTime As Integer
        Function [Continue]() As Boolean
    End Interface

    ''' <summary>Enumerates strings.</summary>
    Public Interface IEnumBSTR
        Function [Next]() As String
    End Interface

    ''' <summary>Reads and writes a zip archive.</summary>
    Public Interface IZipArchive
        Sub CreateArchive(archiveName As String)
        Sub OpenArchive(archiveName As String)
        Sub AddFile(file As String)
        Sub ExtractFile(file As String, destinationFolder As String)
        Function GetFileNames() As IEnumBSTR
        Sub CloseArchive()
    End Interface

    ''' <summary>ZipArchive co-class: reads through an extracted copy and writes the added files on close (System.IO.Compression's ZipFile).</summary>
    Public Class ZipArchive
        Implements IZipArchive
        Private _name As String, _folder As String, _creating As Boolean
        Private ReadOnly _added As New List(Of String)

        Public Sub CreateArchive(archiveName As String) Implements IZipArchive.CreateArchive
            CloseArchive()
            _name = archiveName : _creating = True
        End Sub
        Public Sub OpenArchive(archiveName As String) Implements IZipArchive.OpenArchive
            CloseArchive()
            _name = archiveName : _creating = False
            _folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
            ZipFile.ExtractToDirectory(archiveName, _folder)
        End Sub
        ''' <summary>Adds a file under its own name (no folder) when the archive is closed.</summary>
        Public Sub AddFile(file As String) Implements IZipArchive.AddFile
            _added.Add(file)
        End Sub
        ''' <summary>Writes the entry into the folder under the entry's name.</summary>
        Public Sub ExtractFile(file As String, destinationFolder As String) Implements IZipArchive.ExtractFile
            Dim target = Path.Combine(destinationFolder, file)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            System.IO.File.Copy(Path.Combine(_folder, file), target, True)
        End Sub
        Public Function GetFileNames() As IEnumBSTR Implements IZipArchive.GetFileNames
            Return New EnumBSTR(Directory.GetFiles(_folder, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(_folder.Length + 1).Replace("\"c, "/"c)))
        End Function
        Public Sub CloseArchive() Implements IZipArchive.CloseArchive
            If _creating AndAlso _name IsNot Nothing Then
                Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(folder)
                For Each f In _added : System.IO.File.Copy(f, Path.Combine(folder, Path.GetFileName(f)), True) : Next
                If System.IO.File.Exists(_name) Then System.IO.File.Delete(_name)
                ZipFile.CreateFromDirectory(folder, _name)
                Directory.Delete(folder, True)
            ElseIf _folder IsNot Nothing AndAlso Directory.Exists(_folder) Then
                Directory.Delete(_folder, True)
            End If
            _name = Nothing : _folder = Nothing : _creating = False : _added.Clear()
        End Sub
    End Class
    Public Class ZipArchiveClass : Inherits ZipArchive
    End Class

    ''' <summary>A string enumeration; Next gives Nothing at the end.</summary>
    Friend Class EnumBSTR
        Implements IEnumBSTR
        Private ReadOnly _items As List(Of String)
        Private _i As Integer
        Friend Sub New(items As IEnumerable(Of String))
            _items = items.ToList()
        End Sub
        Public Function [Next]() As String Implements IEnumBSTR.Next
            If _i >= _items.Count Then Return Nothing
            _i += 1
            Return _items(_i - 1)
        End Function
    End Class

End Namespace
