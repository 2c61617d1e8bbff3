Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace App
''' <summary>
''' Creates, opens, copies and deletes feature classes and shapes their fields. An output name is
''' a path: "folder\name.shp" is a shapefile in a folder workspace, "folder\x.gdb\name" a class in
''' a geodatabase folder. The tools' validation steps call the same few checks under many names;
''' each name below the core region is one line calling the check it stands for.
''' </summary>
Friend Module FieldHelper

#Region "Paths and workspaces"
    ''' <summary>Splits an output name into its workspace folder and class name.</summary>
    Friend Sub SplitFCPath(ByVal sPath As String, ByRef sWorkspace As String, ByRef sName As String)
        ' Trailing slashes are trimmed after normalizing so a path written like
        ' "C:\data\x.gdb\roads\" still ends in its class name; without the trim GetFileName would
        ' return "". Trace: "C:\data\roads.shp" gives workspace "C:\data" and name "roads";
        ' "C:\data\x.gdb\roads" gives workspace "C:\data\x.gdb" and name "roads"; a bare "roads"
        ' gives workspace "" and name "roads".
        Dim s As String = PathNormalizer.Normalize(sPath).TrimEnd("\"c, "/"c)
        sWorkspace = System.IO.Path.GetDirectoryName(s)
        ' GetDirectoryName returns Nothing for a root path, and every caller compares the
        ' workspace with "" or hands it to Directory.Exists, so Nothing is turned into "" here.
        If sWorkspace Is Nothing Then sWorkspace = ""
        sName = System.IO.Path.GetFileName(s)
        ' Only a ".shp" ending is stripped, compared without case, so "ROADS.SHP" becomes "ROADS"
        ' while any other extension stays in the name; ShapeFilePath relies on this to add ".shp"
        ' back exactly once.
        If sName.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then sName = sName.Substring(0, sName.Length - 4)
    End Sub

    ''' <summary>The workspace folder of an output name ("" for a bare name).</summary>
    Public Function ParseToPath(ByVal sPath As String) As String
        ' ParseToPath, GetFCNameOnly and ShapeFilePath all go through SplitFCPath, so they agree
        ' on where a path splits; the locals start as "" so both ByRef arguments are defined
        ' before the call fills them, and only the workspace half is returned here.
        Dim sWs As String = "", sName As String = ""
        SplitFCPath(sPath, sWs, sName)
        Return sWs
    End Function

    ''' <summary>The class name of an output name, without folder and extension.</summary>
    Public Function GetFCNameOnly(ByVal sPath As String) As String
        Dim sWs As String = "", sName As String = ""
        SplitFCPath(sPath, sWs, sName)
        Return sName
    End Function

    ''' <summary>The .shp file that holds the class named by sPath.</summary>
    Friend Function ShapeFilePath(ByVal sPath As String) As String
        Dim sWs As String = "", sName As String = ""
        SplitFCPath(sPath, sWs, sName)
        ' The name has already lost any ".shp", so "C:\data\roads.shp" and "C:\data\roads" both
        ' map to "C:\data\roads.shp"; a name inside a geodatabase folder gets the same treatment,
        ' so "x.gdb\roads" becomes "x.gdb\roads.shp".
        Return System.IO.Path.Combine(sWs, sName & ".shp")
    End Function

    Private Function IsGdbFolder(ByVal sFolder As String) As Boolean
        ' The test is by ending only, without case and without looking at the disk: folders ending
        ' ".gdb" or ".mdb" count as geodatabases, and OpenWorkspace chooses its factory from this
        ' same test.
        Return sFolder IsNot Nothing AndAlso (sFolder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) OrElse sFolder.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Storage kind of an output name or workspace: ResourceLoader.GetString(62093) for a shapefile
    ''' in a folder, ResourceLoader.GetString(66182) for a geodatabase, "" when the location does not
    ''' exist or cannot hold feature classes.
    ''' </summary>
    Public Function GetWorkspaceType(ByVal sPath As String) As String
        ' The two labels come from the resource table and are passed through unchanged;
        ' ConvertToFeatureClass and OrderFields compare the result with
        ' ResourceLoader.GetString(66182), so any other return, including "" for a missing
        ' location, takes the shapefile field rules there.
        Return WorkspaceKind(sPath, ResourceLoader.GetString(62093), ResourceLoader.GetString(66182))
    End Function

    ''' <summary>
    ''' Returns sShape for an output in a folder (or a folder itself), sGdb for an output in or a
    ''' geodatabase folder, and "" when the location is missing.
    ''' </summary>
    Friend Function WorkspaceKind(ByVal sPath As String, ByVal sShape As String, ByVal sGdb As String) As String
        If String.IsNullOrEmpty(sPath) Then Return ""
        ' Trailing slashes are trimmed so "C:\data\x.gdb\" is tested as "C:\data\x.gdb" by the
        ' ending check below.
        Dim s As String = PathNormalizer.Normalize(sPath).TrimEnd("\"c, "/"c)
        ' The geodatabase test comes before the plain folder test because a ".gdb" is itself a
        ' directory; in the other order an existing geodatabase would be reported as sShape. A
        ' ".gdb" name that does not exist yields "" rather than falling through to its parent
        ' folder.
        If IsGdbFolder(s) Then Return If(Directory.Exists(s), sGdb, "")
        If Directory.Exists(s) Then Return sShape
        ' Past this point the path is an output name, so its folder part decides. Trace:
        ' "C:\data\new.shp" with "C:\data" present gives sShape; "C:\data\x.gdb\roads" with the
        ' geodatabase present gives sGdb; a bare "roads" has workspace "" and gives "".
        Dim sWs As String = ParseToPath(s)
        If sWs = "" OrElse Not Directory.Exists(sWs) Then Return ""
        Return If(IsGdbFolder(sWs), sGdb, sShape)
    End Function

    ''' <summary>Format name of a class location, in the words ETGWCore compares with.</summary>
    Public Function GetFCFormat(ByVal sPath As String) As String
        ' Same test as GetWorkspaceType but with fixed English words; GetTempFCName compares its
        ' argument with the exact text "File Geodatabase", so the two must stay in step.
        Return WorkspaceKind(sPath, "Shapefile", "File Geodatabase")
    End Function

    ''' <summary>Full path of a feature class: workspace folder and class name.</summary>
    Public Function GetFCLocation(ByVal pFC As IFeatureClass) As String
        ' Path.Combine joins the workspace path and the dataset name, so a shapefile comes back
        ' without ".shp" ("C:\data" and "roads" give "C:\data\roads"), a form SplitFCPath and
        ' ShapeFilePath also accept.
        Dim pDataset As IDataset = CType(pFC, IDataset)
        Return System.IO.Path.Combine(pDataset.Workspace.PathName, pDataset.Name)
    End Function

    ''' <summary>Opens the folder or geodatabase workspace at sFolder.</summary>
    Friend Function OpenWorkspace(ByVal sFolder As String) As IFeatureWorkspace
        Dim pFactory As IWorkspaceFactory
        ' ".mdb" folders go to the file geodatabase factory as well, since IsGdbFolder does not
        ' tell the two endings apart; every other folder opens as a shapefile workspace.
        If IsGdbFolder(sFolder) Then pFactory = New FileGDBWorkspaceFactory Else pFactory = New ShapefileWorkspaceFactory
        ' The 0 is the window handle OpenFromFile takes; when the folder cannot be opened the
        ' factory throws, which GetFCFromPath and CreateFCUsingSchema catch.
        Return CType(pFactory.OpenFromFile(sFolder, 0), IFeatureWorkspace)
    End Function

    ''' <summary>Opens the feature class named by a path; Nothing when it does not exist.</summary>
    Public Function GetFCFromPath(ByVal sPath As String) As IFeatureClass
        Try
            ' The file test runs first so a missing output returns Nothing without opening any
            ' workspace.
            If Not FeatureClassExists(sPath) Then Return Nothing
            Dim sWs As String = "", sName As String = ""
            SplitFCPath(sPath, sWs, sName)
            Return OpenWorkspace(sWs).OpenFeatureClass(sName)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>A name "baseN" not used in sFolder, from the class name of sPath.</summary>
    Public Function UniqueFileName(ByVal sFolder As String, ByVal sPath As String) As String
        ' Only the class name of sPath is kept; its folder is replaced by sFolder.
        Dim sBase As String = GetFCNameOnly(sPath)
        ' Numbering starts at 1, so the base name is never returned bare: "tmp" in an empty folder
        ' gives "tmp1.shp", and with "tmp1.shp" and "tmp2.shp" present it gives "tmp3.shp". Only
        ' ".shp" files are tested, and the loop stops at the first free number.
        Dim i As Integer = 1
        Do While File.Exists(System.IO.Path.Combine(sFolder, sBase & i & ".shp"))
            i += 1
        Loop
        Return System.IO.Path.Combine(sFolder, sBase & i & ".shp")
    End Function

    ''' <summary>A temporary output name of the given format in the temp folder.</summary>
    Public Function GetTempFCName(ByVal sOutType As String, ByVal sPrefix As String) As String
        Dim sFolder As String = System.IO.Path.GetTempPath()
        ' The comparison is exact and case-sensitive, matching the words GetFCFormat returns; any
        ' other value, including the resource labels of GetWorkspaceType, leaves the output in the
        ' plain temp folder.
        If sOutType = "File Geodatabase" Then
            sFolder = System.IO.Path.Combine(sFolder, "temp.gdb")
            ' CreateDirectory does nothing when the folder already exists, so repeated calls share
            ' one "temp.gdb" folder.
            Directory.CreateDirectory(sFolder)
        End If
        ' An empty prefix becomes "tmp"; the combined path only carries the name, since
        ' UniqueFileName keeps just its class name and adds a number and ".shp", e.g.
        ' "...\temp.gdb\tmp1.shp".
        Return UniqueFileName(sFolder, System.IO.Path.Combine(sFolder, If(sPrefix = "", "tmp", sPrefix)))
    End Function

    ''' <summary>Keeps letters, digits and underscores of a name.</summary>
    Public Function WithoutSpecialCharacters(ByVal s As String) As String
        Dim sb As New StringBuilder
        ' Nothing is read as "", so the result is "" instead of an exception.
        For Each c As Char In If(s, "")
            ' Spaces are kept along with letters, digits and underscores, and Char.IsLetterOrDigit
            ' accepts non-ASCII letters too, so "Straße 1!" becomes "Straße 1".
            If Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = " "c Then sb.Append(c)
        Next
        Return sb.ToString
    End Function
#End Region

#Region "Existence"
    ''' <summary>True when the class (or plain file) named by sPath exists.</summary>
    Public Function FeatureClassExists(ByVal sPath As String) As Boolean
        ' Nothing or "" counts as not existing.
        If String.IsNullOrEmpty(sPath) Then Return False
        Dim s As String = PathNormalizer.Normalize(sPath)
        ' True when the path names an existing file as given or when the ".shp" built by
        ' ShapeFilePath exists, so "C:\data\roads" and "C:\data\roads.shp" both find
        ' "C:\data\roads.shp"; nothing is opened, so only the file's presence is tested.
        Return File.Exists(s) OrElse File.Exists(ShapeFilePath(s))
    End Function

    ''' <summary>
    ''' Output-name check of the API methods: True when the output already exists, or when the name
    ''' cannot be an output (no name or a workspace folder that does not exist).
    ''' </summary>
    Public Function OutputExists(ByVal sPath As String) As Boolean
        ' True here means the name cannot be used as an output, so an empty name blocks the caller
        ' the same way an existing class does; trailing slashes are trimmed before splitting, so
        ' "C:\data\" is read as the name "data" in "C:\".
        If String.IsNullOrEmpty(sPath) OrElse GetFCNameOnly(sPath) = "" Then Return True
        ' A bare name has workspace "", and Directory.Exists("") is False, so "roads" alone is
        ' reported as existing.
        If Not Directory.Exists(ParseToPath(sPath)) Then Return True
        ' Only when the name and its workspace are usable does the file test decide.
        Return FeatureClassExists(sPath)
    End Function

    ''' <summary>
    ''' Validation check of the tools: True when the output's workspace could be examined; bFlag (when
    ''' the caller passes a Boolean) says whether the workspace exists to take the output.
    ''' </summary>
    Public Function CheckOutputWorkspace(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        ' False tells the caller the check could not be made; bFlag is left untouched in that
        ' case.
        If String.IsNullOrEmpty(sPath) Then Return False
        Dim s As String = PathNormalizer.Normalize(sPath)
        ' A path that is itself a geodatabase folder is its own workspace; any other path is split
        ' and its folder used, so "C:\data\x.gdb" checks "C:\data\x.gdb" while "C:\data\roads.shp"
        ' checks "C:\data".
        Dim sWs As String = If(IsGdbFolder(s), s, ParseToPath(s))
        If sWs = "" Then Return False
        ' bFlag is written only when the caller passed a Boolean in it; Nothing or a value of
        ' another type is left as it was, since TypeOf Nothing Is Boolean is False.
        If TypeOf bFlag Is Boolean Then bFlag = Directory.Exists(sWs)
        ' True is returned whether or not the workspace exists; its existence is reported only
        ' through bFlag.
        Return True
    End Function

    ''' <summary>Deletes the feature class and its files.</summary>
    Public Function DeleteFeatureClass(ByVal pFC As IFeatureClass) As Boolean
        Try
            ' The Nothing test sits inside the Try, so both a missing class and a failing delete
            ' end in False.
            If pFC Is Nothing Then Return False
            Dim pDataset As IDataset = CType(pFC, IDataset)
            ' CanDelete is asked first so a dataset that refuses deletion returns False without
            ' going through an exception.
            If Not pDataset.CanDelete Then Return False
            pDataset.Delete()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Deletes the feature class named by a path; True when it existed and is gone.</summary>
    Public Function DeleteFeatureClass(ByVal sPath As String) As Boolean
        Dim pFC As IFeatureClass = GetFCFromPath(sPath)
        ' GetFCFromPath gives Nothing for a missing class, so AndAlso stops there; False means
        ' either nothing was there or the delete failed.
        Return pFC IsNot Nothing AndAlso DeleteFeatureClass(pFC)
    End Function
#End Region

#Region "Fields"
    ''' <summary>Geometry type named by an esri value, a word (POINT, POLYLINE...) or the hidden names.</summary>
    Friend Function ParseGeometryType(ByVal vType As Object) As esriGeometryType
        ' A value already of type esriGeometryType, boxed in the Object parameter, is returned as
        ' it is, esriGeometryNull included.
        If TypeOf vType Is esriGeometryType Then Return CType(vType, esriGeometryType)
        ' CStr of Nothing is "", which matches none of the words below and ends at
        ' esriGeometryNull.
        Dim s As String = CStr(vType)
        ' The resource words are compared exactly, with case, and before the English words, so
        ' they win if one of them also spells an English word.
        If s = ResourceLoader.GetString(16459) Then Return esriGeometryType.esriGeometryPoint
        If s = ResourceLoader.GetString(9338) Then Return esriGeometryType.esriGeometryPolyline
        If s = ResourceLoader.GetString(9171) Then Return esriGeometryType.esriGeometryPolygon
        If s = ResourceLoader.GetString(54208) Then Return esriGeometryType.esriGeometryMultipoint
        ' Upper-casing and removing the prefix lets "Polyline", "polyline" and the enum's own text
        ' "esriGeometryPolyline" all land on "POLYLINE"; "LINE" and "ARC" are taken as polylines
        ' too.
        Select Case s.ToUpperInvariant().Replace("ESRIGEOMETRY", "")
            Case "POINT" : Return esriGeometryType.esriGeometryPoint
            Case "POLYLINE", "LINE", "ARC" : Return esriGeometryType.esriGeometryPolyline
            Case "POLYGON" : Return esriGeometryType.esriGeometryPolygon
            Case "MULTIPOINT" : Return esriGeometryType.esriGeometryMultipoint
        End Select
        ' esriGeometryNull is the answer for unknown text; CreateFCUsingSchema stops on it and
        ' returns Nothing.
        Return esriGeometryType.esriGeometryNull
    End Function

    ''' <summary>A new field with the properties of pSource under a new name.</summary>
    Friend Function CopyField(ByVal pSource As IField, ByVal sName As String) As IField
        ' The copy is a new Field edited through IFieldEdit and carries only the properties set
        ' below; it is not added to any collection here.
        Dim pField As IField = New Field
        Dim pEdit As IFieldEdit = CType(pField, IFieldEdit)
        pEdit.Name = sName
        pEdit.Type = pSource.Type
        pEdit.AliasName = pSource.AliasName
        pEdit.Length = pSource.Length
        pEdit.Precision = pSource.Precision
        pEdit.Scale = pSource.Scale
        pEdit.IsNullable = pSource.IsNullable
        ' A geometry definition is set only for geometry fields, where it holds the geometry type,
        ' spatial reference and Z and M flags; other types have none.
        If pSource.Type = esriFieldType.esriFieldTypeGeometry Then pEdit.GeometryDef = pSource.GeometryDef
        Return pField
    End Function

    ''' <summary>
    ''' Mends a field name to the rules of its format: letters, digits and underscores, a letter
    ''' first, at most iMax characters, unique among sUsed (compared without case).
    ''' </summary>
    Friend Function MendFieldName(ByVal sName As String, ByVal iMax As Integer, ByVal sUsed As ICollection(Of String)) As String
        Dim sb As New StringBuilder
        For Each c As Char In If(sName, "")
            ' Each character below code 128 that is a letter, digit or underscore is kept and
            ' every other one, spaces and accented letters included, becomes "_", one for one, so
            ' the length is unchanged at this stage.
            sb.Append(If(c < ChrW(128) AndAlso (Char.IsLetterOrDigit(c) OrElse c = "_"c), c, "_"c))
        Next
        Dim s As String = sb.ToString
        ' A leading digit or underscore, or an empty name, gets an "F" in front: "2010_pop"
        ' becomes "F2010_pop" and "" becomes "F".
        If s = "" OrElse Not Char.IsLetter(s(0)) Then s = "F" & s
        ' The cut to iMax comes after the "F" is added, so the prefix can push off the last
        ' character.
        If s.Length > iMax Then s = s.Substring(0, iMax)
        ' sBase keeps the mended name without suffix; each retry rebuilds from it so suffixes
        ' never pile up as "_1_2".
        Dim sBase As String = s, i As Integer = 0
        ' Clashes are tested without case. Trace with iMax 10: "2nd field!" becomes "2nd_field_",
        ' then "F2nd_field_", cut to "F2nd_field"; if "f2nd_field" is already used, "_1" needs two
        ' characters so the base is cut to 8, giving "F2nd_fie_1", and the count rises until a
        ' free name appears.
        Do While sUsed.Any(Function(u) String.Equals(u, s, StringComparison.OrdinalIgnoreCase))
            i += 1
            Dim sSuffix As String = "_" & i
            ' The base is cut only when base and suffix together exceed iMax, so short names keep
            ' all their text: "Pop" clashing becomes "Pop_1". iMax has to exceed the suffix length
            ' for the Substring to work.
            s = If(sBase.Length + sSuffix.Length > iMax, sBase.Substring(0, iMax - sSuffix.Length), sBase) & sSuffix
        Loop
        Return s
    End Function

    ''' <summary>
    ''' The fields of pInFields as the output format takes them: names mended (see MendFieldName),
    ''' and for a shapefile the types a dBASE table cannot hold left out. Each field is recorded in
    ''' pNameMap (new name to old name, an unrenamed one to itself) when the caller passes a dictionary.
    ''' </summary>
    Friend Function ConvertFieldsTo(ByVal pInFields As IFields, ByVal bShapefile As Boolean, ByVal pNameMap As Object) As IFields
        If pInFields Is Nothing Then Return Nothing
        ' TryCast leaves pMap as Nothing for anything that is not a string dictionary, so callers
        ' may pass Nothing or another object and simply get no name map.
        Dim pMap As IDictionary(Of String, String) = TryCast(pNameMap, IDictionary(Of String, String))
        Dim pOut As IFieldsEdit = CType(New Fields, IFieldsEdit)
        ' sUsed collects every name already placed, the object id and shape names included, so an
        ' attribute field that mends to one of them gets a suffix.
        Dim sUsed As New List(Of String)
        For i As Integer = 0 To pInFields.FieldCount - 1
            Dim pField As IField = pInFields.Field(i)
            Select Case pField.Type
                ' These types are left out only for shapefiles; for a geodatabase they pass
                ' through with the rest.
                Case esriFieldType.esriFieldTypeBlob, esriFieldType.esriFieldTypeRaster, esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID, esriFieldType.esriFieldTypeXML
                    ' Continue For skips both the map and sUsed, so a dropped field leaves no
                    ' trace in the result.
                    If bShapefile Then Continue For
            End Select
            Dim sName As String = pField.Name
            ' Object id and geometry fields keep their names; only attribute fields are mended.
            If pField.Type <> esriFieldType.esriFieldTypeOID AndAlso pField.Type <> esriFieldType.esriFieldTypeGeometry Then
                ' Shapefile names are cut at 10 characters, geodatabase names at 64. Shapefile
                ' trace: "Population_2010" becomes "Population", then "Population_2020" clashes
                ' and becomes "Populati_1"; the map then holds "Population" to "Population_2010"
                ' and "Populati_1" to "Population_2020".
                sName = MendFieldName(pField.Name, If(bShapefile, 10, 64), sUsed)
            End If
            ' The map runs new name to old name, the direction CopyRows reads it in to find each
            ' output field's source.
            If pMap IsNot Nothing Then pMap(sName) = pField.Name
            sUsed.Add(sName)
            pOut.AddField(CopyField(pField, sName))
        Next
        Return CType(pOut, IFields)
    End Function

    ''' <summary>Output fields for a shapefile (field names of at most 10 characters).</summary>
    Public Function ToShapefileFields(ByVal pFields As Object, Optional ByVal pNameMap As Object = Nothing) As IFields
        ' CType throws when pFields is neither Nothing nor an IFields; Nothing passes through and
        ' ConvertFieldsTo returns Nothing for it.
        Return ConvertFieldsTo(CType(pFields, IFields), True, pNameMap)
    End Function

    ''' <summary>Output fields for a geodatabase class.</summary>
    Public Function ToGeodatabaseFields(ByVal pFields As Object) As IFields
        ' Geodatabase rules without a name map: every field type is kept and attribute names are
        ' mended to at most 64 characters.
        Return ConvertFieldsTo(CType(pFields, IFields), False, Nothing)
    End Function

    ''' <summary>Field type named by an esri value or by the type names the callers pass.</summary>
    Friend Function ParseFieldType(ByVal vType As Object, ByVal iScale As Integer) As esriFieldType
        ' A value already of type esriFieldType is returned unchanged.
        If TypeOf vType Is esriFieldType Then Return CType(vType, esriFieldType)
        Dim s As String = CStr(vType)
        ' The resource words are tested before the English words, exactly and with case; iScale
        ' matters only when nothing matches.
        If s = ResourceLoader.GetString(7861) OrElse s = ResourceLoader.GetString(76154) OrElse s = ResourceLoader.GetString(76167) Then Return esriFieldType.esriFieldTypeDouble
        If s = ResourceLoader.GetString(64591) OrElse s = ResourceLoader.GetString(64617) OrElse s = ResourceLoader.GetString(69874) OrElse s = ResourceLoader.GetString(247509) Then Return esriFieldType.esriFieldTypeInteger
        If s = ResourceLoader.GetString(247518) OrElse s = ResourceLoader.GetString(247529) Then Return esriFieldType.esriFieldTypeSmallInteger
        If s = ResourceLoader.GetString(76178) OrElse s = ResourceLoader.GetString(247494) Then Return esriFieldType.esriFieldTypeString
        ' Removing the prefix accepts the enum text as well: "esriFieldTypeDouble" and "Double"
        ' both give Double, and "Float" and "Single" also map to Double.
        Select Case s.ToUpperInvariant().Replace("ESRIFIELDTYPE", "")
            Case "DOUBLE", "FLOAT", "SINGLE" : Return esriFieldType.esriFieldTypeDouble
            Case "LONG", "INTEGER" : Return esriFieldType.esriFieldTypeInteger
            Case "SHORT", "SMALLINTEGER" : Return esriFieldType.esriFieldTypeSmallInteger
            Case "DATE" : Return esriFieldType.esriFieldTypeDate
        End Select
        ' Unknown text falls back on the scale: a positive scale gives Double, anything else
        ' String; so AddField(pFC, "X", "Decimal", 10, 2) makes a Double and the same call with
        ' scale 0 makes a String of length 10.
        Return If(iScale > 0, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString)
    End Function

    ''' <summary>
    ''' Adds a field (name, type, length or precision, scale, default text, default number) to pFC
    ''' unless it is there already. Returns False when the field could not be added.
    ''' </summary>
    Public Function AddField(ByVal pFC As IFeatureClass, ByVal sName As String, ByVal vType As Object, Optional ByVal iLength As Integer = 0, Optional ByVal iScale As Integer = 0, Optional ByVal sDefault As String = "", Optional ByVal dDefault As Double = 0) As Boolean
        Try
            ' A field of that name already present counts as success, whatever its type or length.
            If pFC.FindField(sName) >= 0 Then Return True
            Dim pField As IField = New Field
            Dim pEdit As IFieldEdit = CType(pField, IFieldEdit)
            pEdit.Name = sName
            pEdit.Type = ParseFieldType(vType, iScale)
            ' New fields accept nulls, so the existing rows, which get no value, stay valid.
            pEdit.IsNullable = True
            If pEdit.Type = esriFieldType.esriFieldTypeString Then
                ' For strings iLength is the text length, with 50 used when it is 0 or less.
                pEdit.Length = If(iLength > 0, iLength, 50)
            Else
                ' For every other type iLength becomes the precision and iScale the scale, both
                ' possibly 0.
                pEdit.Precision = iLength
                pEdit.Scale = iScale
            End If
            pFC.AddField(pField)
            ' Success is judged by finding the field after AddField, not by the call returning.
            Return pFC.FindField(sName) >= 0
        Catch
            Return False
        End Try
    End Function
#End Region

#Region "Creating and copying feature classes"
    ''' <summary>
    ''' Creates the class sPath with the geometry type, spatial reference, Z and M asked for, an
    ''' object id and a shape field, and the attribute fields of pFields when given. Returns
    ''' Nothing when the type is unknown, the output exists or the workspace refuses.
    ''' </summary>
    Public Function CreateFCUsingSchema(ByVal sPath As String, ByVal sOIDName As String, ByVal vGeometryType As Object, ByVal pSR As ISpatialReference, ByVal sShapeName As String, Optional ByVal bZ As Boolean = False, Optional ByVal bM As Boolean = False, Optional ByVal pFields As IFields = Nothing) As IFeatureClass
        Try
            ' The type is parsed first; an unknown type or an output that already exists returns
            ' Nothing before any workspace is opened.
            Dim eType As esriGeometryType = ParseGeometryType(vGeometryType)
            If eType = esriGeometryType.esriGeometryNull OrElse FeatureClassExists(sPath) Then Return Nothing
            Dim sWs As String = "", sName As String = ""
            SplitFCPath(sPath, sWs, sName)
            ' Spatial reference, Z and M are set on the geometry definition, which the shape field
            ' carries into the new class.
            Dim pGeomDef As IGeometryDefEdit = CType(New GeometryDef, IGeometryDefEdit)
            pGeomDef.GeometryType = eType
            pGeomDef.SpatialReference = pSR
            pGeomDef.HasZ = bZ
            pGeomDef.HasM = bM
            Dim pOut As IFieldsEdit = CType(New Fields, IFieldsEdit)
            Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
            ' The object id field is named "FID" and the shape field "Shape" here, and they go
            ' first so the input's own object id and shape fields, skipped below, cannot sit
            ' beside them.
            pField.Name = "FID"
            pField.Type = esriFieldType.esriFieldTypeOID
            pOut.AddField(CType(pField, IField))
            pField = CType(New Field, IFieldEdit)
            pField.Name = "Shape"
            pField.Type = esriFieldType.esriFieldTypeGeometry
            pField.GeometryDef = CType(pGeomDef, IGeometryDef)
            pOut.AddField(CType(pField, IField))
            If pFields IsNot Nothing Then
                For i As Integer = 0 To pFields.FieldCount - 1
                    Dim pIn As IField = pFields.Field(i)
                    ' An input field is also skipped when its name is already present, which
                    ' covers an attribute field named FID or Shape; names are copied as given, so
                    ' callers writing a shapefile pass fields already mended by ConvertFieldsTo.
                    If pIn.Type <> esriFieldType.esriFieldTypeOID AndAlso pIn.Type <> esriFieldType.esriFieldTypeGeometry AndAlso pOut.FindField(pIn.Name) < 0 Then pOut.AddField(CopyField(pIn, pIn.Name))
                Next
            End If
            ' The class is created in the folder from SplitFCPath under the bare name, with
            ' "Shape" as its shape field and Nothing for both class ids so the workspace defaults
            ' apply; a refusal throws and becomes Nothing in the Catch.
            Return OpenWorkspace(sWs).CreateFeatureClass(sName, CType(pOut, IFields), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>CreateFCUsingSchema as PointConnectionTools and LORBEVANCreateFeatureClass call it (M before Z).</summary>
    Public Function CreateFeatureClass(ByVal sPath As String, ByVal sOIDName As String, ByVal vGeometryType As Object, ByVal pSR As ISpatialReference, ByVal sShapeName As String, Optional ByVal bM As Boolean = False, Optional ByVal bZ As Boolean = False, Optional ByVal pFields As IFields = Nothing) As IFeatureClass
        ' The Z and M flags are passed in CreateFCUsingSchema's order (Z, then M); callers give M
        ' first, so CreateFeatureClass(p, "FID", "POINT", sr, "Shape", True) makes an M-aware
        ' class without Z.
        Return CreateFCUsingSchema(sPath, sOIDName, vGeometryType, pSR, sShapeName, bZ, bM, pFields)
    End Function

    ''' <summary>
    ''' Creates sPath with pInFC's geometry type and spatial reference (or pSR), its attribute
    ''' fields mended for the output format and restricted to sKeep when given, and copies every row.
    ''' Each field is recorded in pNameMap (new name to old name).
    ''' </summary>
    Public Function ConvertToFeatureClass(ByVal pInFC As IFeatureClass, ByVal sPath As String, Optional ByVal sLabel As String = "", Optional ByVal pSR As ISpatialReference = Nothing, Optional ByVal pNameMap As Object = Nothing, Optional ByVal bZ As Boolean = False, Optional ByVal bM As Boolean = False, Optional ByVal sKeep As IList(Of String) = Nothing) As IFeatureClass
        Try
            ' The input's geometry definition supplies its Z and M flags, which the output keeps
            ' even when bZ and bM are False.
            Dim pInDef As IGeometryDef = pInFC.Fields.Field(pInFC.FindField(pInFC.ShapeFieldName)).GeometryDef
            ' Without a spatial reference argument the output takes the input's.
            If pSR Is Nothing Then pSR = CType(pInFC, IGeoDataset).SpatialReference
            Dim pMap As New Dictionary(Of String, String)
            ' Shapefile field rules apply to any output not reported as a geodatabase, including a
            ' location GetWorkspaceType gives "" for; pMap is filled with every field's new and
            ' old name.
            Dim pFields As IFields = ConvertFieldsTo(pInFC.Fields, GetWorkspaceType(sPath) <> ResourceLoader.GetString(66182), pMap)
            ' The selection runs on the mended fields but compares their original names through
            ' pMap, so sKeep lists input names, not output names.
            If sKeep IsNot Nothing Then pFields = SelectFields(pFields, pMap, sKeep)
            ' Z or M can only be added: an input with Z keeps Z even when bZ is False.
            Dim pOutFC As IFeatureClass = CreateFCUsingSchema(sPath, "FID", pInFC.ShapeType, pSR, "Shape", bZ OrElse pInDef.HasZ, bM OrElse pInDef.HasM, pFields)
            If pOutFC Is Nothing Then Return Nothing
            ' The caller's map is filled only after the class exists, so a failed create leaves it
            ' untouched; entries are merged in, overwriting keys already present.
            Dim pUserMap As IDictionary(Of String, String) = TryCast(pNameMap, IDictionary(Of String, String))
            If pUserMap IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, String) In pMap
                    pUserMap(kv.Key) = kv.Value
                Next
            End If
            ' pMap lets CopyRows read each renamed output field from its original input field; the
            ' row count CopyRows returns is not used here.
            CopyRows(pInFC, pOutFC, pMap)
            Return pOutFC
        Catch
            Return Nothing
        End Try
    End Function

    Private Function SelectFields(ByVal pFields As IFields, ByVal pMap As Dictionary(Of String, String), ByVal sKeep As IList(Of String)) As IFields
        Dim pOut As IFieldsEdit = CType(New Fields, IFieldsEdit)
        For i As Integer = 0 To pFields.FieldCount - 1
            Dim pField As IField = pFields.Field(i)
            ' The original name comes from the map, with the field's own name as fallback; object
            ' id and geometry fields are always kept so the class can still be created, and the
            ' sKeep match ignores case.
            Dim sOld As String = If(pMap.ContainsKey(pField.Name), pMap(pField.Name), pField.Name)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry OrElse sKeep.Any(Function(k) String.Equals(k, sOld, StringComparison.OrdinalIgnoreCase)) Then pOut.AddField(pField)
        Next
        Return CType(pOut, IFields)
    End Function

    ''' <summary>
    ''' Inserts every feature of pInFC into pOutFC with its shape and the values of the fields the
    ''' two share by name (pNameMap: output name to input name for renamed fields). Returns the count.
    ''' </summary>
    Friend Function CopyRows(ByVal pInFC As IFeatureClass, ByVal pOutFC As IFeatureClass, Optional ByVal pNameMap As IDictionary(Of String, String) = Nothing) As Integer
        ' Pairs of input index and output index are found once, so the row loop copies by position
        ' without name lookups.
        Dim pairs As New List(Of Integer())
        For i As Integer = 0 To pOutFC.Fields.FieldCount - 1
            Dim pField As IField = pOutFC.Fields.Field(i)
            ' Object id and shape are not copied as values: the object id is assigned by the
            ' output class and the shape is set separately below.
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            ' With a map, an output field reads from its original input name, otherwise from the
            ' same name; an output field with no match is left unset in every row.
            Dim sIn As String = If(pNameMap IsNot Nothing AndAlso pNameMap.ContainsKey(pField.Name), pNameMap(pField.Name), pField.Name)
            Dim j As Integer = pInFC.FindField(sIn)
            If j >= 0 Then pairs.Add(New Integer() {j, i})
        Next
        Dim pSearch As IFeatureCursor = pInFC.Search(Nothing, False)
        ' The insert cursor is buffered (True), so rows are collected and written by Flush below;
        ' the one feature buffer is reused and overwritten for each row.
        Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer
        Dim n As Integer = 0
        Dim pFeature As IFeature = pSearch.NextFeature
        Do While pFeature IsNot Nothing
            ' ShapeCopy hands the buffer a copy of the input shape rather than the feature's own
            ' geometry.
            pBuffer.Shape = pFeature.ShapeCopy
            For Each p As Integer() In pairs
                pBuffer.Value(p(1)) = pFeature.Value(p(0))
            Next
            pInsert.InsertFeature(pBuffer)
            n += 1
            pFeature = pSearch.NextFeature
        Loop
        ' Without Flush the rows still held by the buffered cursor would not be written; n counts
        ' the rows handed to the cursor.
        pInsert.Flush()
        Return n
    End Function

    ''' <summary>
    ''' Deletes the listed fields: into a new class sOutFName with the other fields and all rows when
    ''' bOutput is True, otherwise from pInFC itself (which is returned).
    ''' </summary>
    Public Function DeleteFields(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fieldList As IList(Of String), ByVal bOutput As Boolean) As IFeatureClass
        Try
            ' Two modes: with bOutput a new class is written and pInFC stays as it is; without it
            ' pInFC's own schema is changed.
            If bOutput Then
                Dim sKeep As New List(Of String)
                For i As Integer = 0 To pInFC.Fields.FieldCount - 1
                    Dim sName As String = pInFC.Fields.Field(i).Name
                    ' The kept list is every input field not named in fieldList, compared without
                    ' case; the object id and shape names are in it too, though SelectFields keeps
                    ' those fields anyway.
                    If Not fieldList.Any(Function(f) String.Equals(f, sName, StringComparison.OrdinalIgnoreCase)) Then sKeep.Add(sName)
                Next
                ' sKeep is passed by name, leaving label, spatial reference and name map at their
                ' defaults.
                Return ConvertToFeatureClass(pInFC, sOutFName, sKeep:=sKeep)
            End If
            For Each sName As String In fieldList
                Dim i As Integer = pInFC.FindField(sName)
                ' Names not found are skipped; if a delete throws, the loop ends, the deletions
                ' already made stay, and the Catch returns Nothing.
                If i >= 0 Then pInFC.DeleteField(pInFC.Fields.Field(i))
            Next
            Return pInFC
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>A new class sOutFName whose attribute fields come in the order of fieldList, with all rows.</summary>
    Public Function OrderFields(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fieldList As IList(Of String)) As IFeatureClass
        Try
            Dim pOut As IFieldsEdit = CType(New Fields, IFieldsEdit)
            ' fieldList decides the output order; names missing from the input are skipped, and an
            ' object id or shape name in the list is later dropped by CreateFCUsingSchema, which
            ' puts its own FID and Shape first.
            For Each sName As String In fieldList
                Dim i As Integer = pInFC.FindField(sName)
                If i >= 0 Then pOut.AddField(CopyField(pInFC.Fields.Field(i), pInFC.Fields.Field(i).Name))
            Next
            Dim pInDef As IGeometryDef = pInFC.Fields.Field(pInFC.FindField(pInFC.ShapeFieldName)).GeometryDef
            ' Names are mended for the output format after ordering, and ConvertFieldsTo keeps the
            ' order it is given, so mending does not reorder the fields.
            Dim pOutFC As IFeatureClass = CreateFCUsingSchema(sOutFName, "FID", pInFC.ShapeType, CType(pInFC, IGeoDataset).SpatialReference, "Shape", pInDef.HasZ, pInDef.HasM, ConvertFieldsTo(CType(pOut, IFields), GetWorkspaceType(sOutFName) <> ResourceLoader.GetString(66182), Nothing))
            ' CopyRows matches output fields to input fields by name here, with no name map.
            If pOutFC IsNot Nothing Then CopyRows(pInFC, pOutFC)
            Return pOutFC
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>Renames a field of pFC in place: a new field of the same kind takes its values and the old one is deleted.</summary>
    Public Function RenameField(ByVal pFC As IFeatureClass, ByVal sOldName As String, ByVal sNewName As String) As Boolean
        Try
            Dim iOld As Integer = pFC.FindField(sOldName)
            ' The method fails when the old field is missing or the new name is taken, before
            ' anything is changed.
            If iOld < 0 OrElse pFC.FindField(sNewName) >= 0 Then Return False
            Dim pOld As IField = pFC.Fields.Field(iOld)
            ' The new field copies the old one's type, length, precision, scale and nullability,
            ' so each value moves across without conversion.
            pFC.AddField(CopyField(pOld, sNewName))
            Dim iNew As Integer = pFC.FindField(sNewName)
            Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            Do While pFeature IsNot Nothing
                ' Each row is written with Store through a non-recycling search cursor; an
                ' exception part way leaves both fields in place with only some rows filled, and
                ' returns False.
                pFeature.Value(iNew) = pFeature.Value(iOld)
                pFeature.Store()
                pFeature = pCursor.NextFeature
            Loop
            ' The old field is removed only after every row has been copied; success is judged by
            ' finding the new name.
            pFC.DeleteField(pOld)
            Return pFC.FindField(sNewName) >= 0
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the listed fields of pSourceFC to pTargetFC and fills them row by row, matching rows by
    ''' object id. False when a field is missing in the source.
    ''' </summary>
    Public Function CopyFields(ByVal pTargetFC As IFeatureClass, ByVal pSourceFC As IFeatureClass, ByVal fieldList As IList(Of String)) As Boolean
        Try
            ' Source values are read into memory keyed by object id, so source and target rows
            ' need not come in the same order.
            Dim pValues As New Dictionary(Of Integer, Object())
            Dim idx As New List(Of Integer)
            For Each sName As String In fieldList
                Dim i As Integer = pSourceFC.FindField(sName)
                ' A field missing from the source ends the method with False; fields added to the
                ' target in earlier passes of this loop remain.
                If i < 0 Then Return False
                idx.Add(i)
                ' A target field of that name is reused as it is; otherwise one is added with the
                ' source field's properties.
                If pTargetFC.FindField(sName) < 0 Then pTargetFC.AddField(CopyField(pSourceFC.Fields.Field(i), sName))
            Next
            Dim pCursor As IFeatureCursor = pSourceFC.Search(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            Do While pFeature IsNot Nothing
                ' idx follows fieldList, so position k in each stored array belongs to the k-th
                ' listed field.
                pValues(pFeature.OID) = idx.Select(Function(i) pFeature.Value(i)).ToArray()
                pFeature = pCursor.NextFeature
            Loop
            ' Target indexes are looked up after the fields were added, in the same fieldList
            ' order as the stored arrays.
            Dim tIdx As Integer() = fieldList.Select(Function(s) pTargetFC.FindField(s)).ToArray()
            pCursor = pTargetFC.Search(Nothing, False)
            pFeature = pCursor.NextFeature
            Do While pFeature IsNot Nothing
                ' Target rows whose object id has no source row keep their values; rows are
                ' matched by object id alone, so two classes numbered alike match one for one.
                If pValues.ContainsKey(pFeature.OID) Then
                    For k As Integer = 0 To tIdx.Length - 1
                        pFeature.Value(tIdx(k)) = pValues(pFeature.OID)(k)
                    Next
                    pFeature.Store()
                End If
                pFeature = pCursor.NextFeature
            Loop
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds to the class an index on sField, named after the field: the field must exist and, for
    ''' a unique index, hold no value twice.
    ''' </summary>
    Public Function AddAttributeIndex(ByVal pFC As IFeatureClass, ByVal sField As String, Optional ByVal bUnique As Boolean = False, Optional ByVal bAscending As Boolean = True) As Boolean
        Try
            Dim i As Integer = pFC.FindField(sField)
            If i < 0 Then Return False
            If bUnique Then
                ' Values are compared as text through Convert.ToString, so 1 and "1" count as the
                ' same and two null values, both read as "", count as a repeat; the first repeat
                ' ends the check with False and no index is added.
                Dim seen As New HashSet(Of String)
                Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
                Dim pFeature As IFeature = pCursor.NextFeature
                Do While pFeature IsNot Nothing
                    If Not seen.Add(Convert.ToString(pFeature.Value(i))) Then Return False
                    pFeature = pCursor.NextFeature
                Loop
            End If
            ' The index holds a collection of one field, taken from the class itself.
            Dim pFields As IFieldsEdit = New Fields
            pFields.AddField(pFC.Fields.Field(i))
            Dim pIndex As IIndexEdit = New Index
            ' The index takes the field's name as its own name.
            pIndex.Name_2 = pFC.Fields.Field(i).Name
            pIndex.Fields_2 = pFields
            pIndex.IsUnique_2 = bUnique
            pIndex.IsAscending_2 = bAscending
            pFC.AddIndex(pIndex)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Adds to the class its spatial index: the index on its shape field, which must exist.</summary>
    Public Function AddSpatialIndex(ByVal pFC As IFeatureClass, Optional ByVal sLog As Object = Nothing) As Boolean
        Try
            ' Nothing or a class whose shape field cannot be found gives False without calling
            ' AddAttributeIndex.
            If pFC Is Nothing OrElse pFC.FindField(pFC.ShapeFieldName) < 0 Then Return False
            ' The shape field goes to AddAttributeIndex with the defaults, not unique and
            ' ascending; that method catches its own exceptions, and this Catch covers the checks
            ' above.
            Return AddAttributeIndex(pFC, pFC.ShapeFieldName)
        Catch
            Return False
        End Try
    End Function
#End Region

#Region "Output names"
    ''' <summary>
    ''' True when sPath cannot be a new output: it exists already, its workspace is missing, or its
    ''' class name is not a valid name for the format (letters, digits, underscores, a letter first).
    ''' </summary>
    Public Function IsInvalidOutputName(ByVal sPath As String) As Boolean
        ' Existence, a missing workspace and an empty name are caught first by OutputExists.
        If OutputExists(sPath) Then Return True
        Dim sName As String = GetFCNameOnly(sPath)
        ' The name is valid only if MendFieldName leaves it as it is, with a limit of 160 and
        ' nothing used: "roads_2" passes, while "2roads" (mended to "F2roads"), "my roads"
        ' ("my_roads") and "straße" ("stra_e") fail.
        Return MendFieldName(sName, 160, New List(Of String)) <> sName
    End Function

    ''' <summary>The class name of sPath mended to a valid name; "" when no name is given.</summary>
    Public Function ForceValidFCName(ByVal sPath As String) As String
        Dim sName As String = GetFCNameOnly(sPath)
        If sName = "" Then Return ""
        ' Only the mended class name comes back, without its folder: "C:\data\my roads.shp" gives
        ' "my_roads".
        Return MendFieldName(sName, 160, New List(Of String))
    End Function
#End Region

#Region "Other names of the checks above"
    ''' <summary>
    ''' This and the next six names all return OutputExists, so True also covers an empty name or a
    ''' missing workspace, not only an existing class.
    ''' </summary>
    Public Function Exists(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function FileFolderExists(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function PathExists(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function ShapefileOrFCExists(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function ExistsFeatureClass(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function bCheckExistence(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    Public Function DeleteExistingClass(ByVal sPath As String) As Boolean
        Return OutputExists(sPath)
    End Function
    ''' <summary>
    ''' These three return FeatureClassExists, a plain file test on the path or its ".shp" with no
    ''' workspace check; the bAny argument does not enter the test.
    ''' </summary>
    Public Function FileExists(ByVal sPath As String) As Boolean
        Return FeatureClassExists(sPath)
    End Function
    Public Function GeoDBFCExist(ByVal sPath As String) As Boolean
        Return FeatureClassExists(sPath)
    End Function
    Public Function GeoDBCoverageExist(ByVal sPath As String, ByVal bAny As Boolean) As Boolean
        Return FeatureClassExists(sPath)
    End Function
    ''' <summary>
    ''' Overload of FeatureClassExists chosen by the ByRef argument: it is the workspace check,
    ''' whose True means the workspace could be examined, with bFlag saying whether it exists.
    ''' </summary>
    Public Function FeatureClassExists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    ''' <summary>
    ''' Overloads by argument count: with one argument ValidateOutputName returns the storage kind
    ''' text, with two it is the Boolean workspace check.
    ''' </summary>
    Public Function ValidateOutputName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function ValidateOutputName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckClassType(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    ''' <summary>
    ''' DefaultShapeFieldsOnly and EditTable take the shapefile rules: names of at most 10
    ''' characters, dBASE-incompatible types dropped, and the name map filled when a dictionary is
    ''' passed.
    ''' </summary>
    Public Function DefaultShapeFieldsOnly(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function EditTable(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    ''' <summary>
    ''' Overloads by argument count: one-argument CopyFields and DeleteFields return geodatabase
    ''' fields, while the versions with classes and field lists copy values or delete fields.
    ''' </summary>
    Public Function CopyFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function DeleteFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function FindFeatureClass(ByVal sPath As String) As IFeatureClass
        Return GetFCFromPath(sPath)
    End Function
    Public Function ShapeFileName(ByVal sPath As String) As String
        Return GetFCNameOnly(sPath)
    End Function
    ''' <summary>The workspace the outputs go to: the chosen workspace (folder or geodatabase) itself.</summary>
    Public Function GetNewWSPath(ByVal sPath As String) As String
        ' The path is only normalized; no folder is created or checked.
        Return PathNormalizer.Normalize(sPath)
    End Function
    Public Function ET_StripFileNameOfIllegals(ByVal s As String) As String
        ' Returns "Defined" for a folder output, "AddDate" for a geodatabase output and "" when
        ' the location is missing; the words are fixed labels, not parts of the path.
        Return WorkspaceKind(s, "Defined", "AddDate")
    End Function
    Public Function PathFeatureclass(ByVal s As String) As String
        ' "DisperseDist" for a folder output, "MinimumDist" for a geodatabase output, "" when the
        ' location is missing.
        Return WorkspaceKind(s, "DisperseDist", "MinimumDist")
    End Function
    Public Function GetGDBasFGDBPath(ByVal sPath As String) As String
        ' The folder label is "", so folders and missing locations both give ""; only a
        ' geodatabase location returns the normalized path, e.g. "C:\data\x.gdb\roads" as it was
        ' given.
        Return If(WorkspaceKind(sPath, "", "gdb") = "", "", PathNormalizer.Normalize(sPath))
    End Function
    Public Function GetSourceDataset(ByVal sPath As String) As String
        Return GetGDBasFGDBPath(sPath)
    End Function
    Public Function AttachSpatialIndex(ByVal pFC As IFeatureClass, ByRef sMessage As String) As Boolean
        Return AddSpatialIndex(pFC, sMessage)
    End Function
    Public Function setIndexAttribute(ByVal pFC As IFeatureClass, ByVal sField As String, ByVal bOverwrite As Boolean, ByVal bUnique As Boolean) As Boolean
        Return AddAttributeIndex(pFC, sField, bUnique)
    End Function
    Public Function getCreatedSingleNewFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fieldList As IList(Of String), Optional ByVal bView As Boolean = False) As IFeatureClass
        ' Always the output mode of DeleteFields: fieldList names the fields left out of the new
        ' class, and pInFC is not changed.
        Return DeleteFields(pInFC, sOutFName, fieldList, True)
    End Function

    ''' <summary>The storage kind (see GetWorkspaceType) of the workspace a class is in or is to be made in.</summary>
    Public Function GetSourceDatasetAndType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function

    ''' <summary>Type word of a field (Double, Integer, String...), as RedefineFields keeps it in its field map.</summary>
    Public Function FieldTypeWord(ByVal pField As IField) As String
        ' The enum's text without its prefix: esriFieldTypeSmallInteger gives "SmallInteger" and
        ' esriFieldTypeString gives "String".
        Return pField.Type.ToString().Replace("esriFieldType", "")
    End Function

    ''' <summary>
    ''' RedefineFields' field-map check: True (an error, named in sError) when a mapped field name is
    ''' not valid for the output sPath or is used twice.
    ''' </summary>
    Public Function FieldMapHasBadName(ByVal sPath As String, ByVal sOIDName As String, ByVal pAdditional As Object, ByVal pMap As IDictionary(Of String, String), ByRef sError As String) As Boolean
        ' Geodatabase outputs allow 64 characters, every other location 10, so "Population_2010"
        ' (15 characters) is reported for a shapefile but passes for a geodatabase.
        Dim iMax As Integer = If(GetWorkspaceType(sPath) = ResourceLoader.GetString(66182), 64, 10)
        Dim sUsed As New List(Of String)
        ' Keys are tested in the dictionary's order and sUsed grows as each passes, so a key equal
        ' to an earlier one without case ("NAME" after "Name") mends to "NAME_1" and is reported;
        ' the first failing key goes to sError, which is left untouched when every key passes.
        For Each sName As String In pMap.Keys
            If MendFieldName(sName, iMax, sUsed) <> sName Then
                sError = sName
                Return True
            End If
            sUsed.Add(sName)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates sOutFName with the input fields named in pMap (input name to "new name, length, scale"
    ''' joined by ane(63065), as RedefineFields' Execute builds it), each keeping its type and filled
    ''' from that input field, and copies every row.
    ''' </summary>
    Public Function CopyWithFieldMap(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal pMap As IDictionary(Of String, String)) As IFeatureClass
        Try
            Dim pOut As IFieldsEdit = CType(New Fields, IFieldsEdit)
            Dim pNames As New Dictionary(Of String, String)
            For Each kv As KeyValuePair(Of String, String) In pMap
                ' Each value is split on the separator ResourceLoader.ane(63065): parts(0) is the
                ' new name, parts(1) the width and parts(2) the scale.
                Dim parts As String() = kv.Value.Split(New String() {ResourceLoader.ane(63065)}, StringSplitOptions.None)
                ' The key must name an input field; otherwise FindField gives -1, Field(-1) throws
                ' and the Catch returns Nothing.
                Dim pField As IFieldEdit = CType(CopyField(pInFC.Fields.Field(pInFC.FindField(kv.Key)), parts(0)), IFieldEdit)
                ' Length and Precision both take the width, so it serves as text length for
                ' strings and as precision for numbers; Val reads the leading number, so "12abc"
                ' gives 12 and "" gives 0.
                If parts.Length > 1 Then pField.Length = CInt(Val(parts(1))) : pField.Precision = CInt(Val(parts(1)))
                If parts.Length > 2 Then pField.Scale = CInt(Val(parts(2)))
                pOut.AddField(CType(pField, IField))
                ' pNames maps each new name to its input name for CopyRows; new names are used as
                ' given, without mending.
                pNames(parts(0)) = kv.Key
            Next
            Dim pInDef As IGeometryDef = pInFC.Fields.Field(pInFC.FindField(pInFC.ShapeFieldName)).GeometryDef
            ' Z and M come from the input, and the output fields follow the map's order after FID
            ' and Shape.
            Dim pOutFC As IFeatureClass = CreateFCUsingSchema(sOutFName, "FID", pInFC.ShapeType, CType(pInFC, IGeoDataset).SpatialReference, "Shape", pInDef.HasZ, pInDef.HasM, CType(pOut, IFields))
            If pOutFC IsNot Nothing Then CopyRows(pInFC, pOutFC, pNames)
            Return pOutFC
        Catch
            Return Nothing
        End Try
    End Function
#End Region

#Region "One check under many names: output kind, output fields, workspace check"
    ''' <summary>
    ''' From here each path name returns GetWorkspaceType: the resource label for a folder output,
    ''' the geodatabase label, or "" for a missing location.
    ''' </summary>
    Public Function CheckFilePath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function DetectTypeString(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function ETGetVfpOrDbf(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    ''' <summary>
    ''' Fixed-label variant of the same test: "shp" for a folder output, "gdb" for a geodatabase
    ''' output, "" otherwise.
    ''' </summary>
    Public Function Extract3CharExtension(ByVal sPath As String) As String
        Return WorkspaceKind(sPath, "shp", "gdb")
    End Function
    Public Function ExtractString(ByVal sPath As String) As String
        ' Returns "Personal Geodatabase" for a folder output and "Personal Files" for a
        ' geodatabase output, exactly as written.
        Return WorkspaceKind(sPath, "Personal Geodatabase", "Personal Files")
    End Function
    Public Function ExtractWorkspace(ByVal sPath As String) As String
        ' The labels are the ToolTexts constants c_sWALKTHROUGH for a folder output and
        ' c_sDRIVING_SPEEDS for a geodatabase output.
        Return WorkspaceKind(sPath, JalneVik.ToolTexts.c_sWALKTHROUGH, JalneVik.ToolTexts.c_sDRIVING_SPEEDS)
    End Function
    Public Function FeatureClassName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function FileExtensionCheck(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function FindName(ByVal sPath As String) As String
        ' "TIN" for a folder output, "TIN (Weighted)" for a geodatabase output, "" when missing.
        Return WorkspaceKind(sPath, "TIN", "TIN (Weighted)")
    End Function
    Public Function FixFileGeodatabaseName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GenerateValidOutputName(ByVal sPath As String) As String
        ' "line" for a folder output, "arc" for a geodatabase output, "" when missing.
        Return WorkspaceKind(sPath, "line", "arc")
    End Function
    Public Function GetAliasFeatureClassName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetBaseName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetClassNameFromFullyQualifiedName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetCoordinateInfoName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetDatasetName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetExtension(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetExtensionFromPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFCName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFeatureClassPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFeatureName4Gdb(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileExtension(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileFormat(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileNameWithoutExtension(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFilePath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFileTypeFromFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetFilterType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetGDBName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetGDBPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetGeodatabasePath(ByVal sPath As String) As String
        ' "Geodatabase" for folder outputs and "File Geodatabase" for geodatabases, so a caller
        ' comparing with "File Geodatabase" matches only the latter.
        Return WorkspaceKind(sPath, "Geodatabase", "File Geodatabase")
    End Function
    Public Function GetMapNameByPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetMatchOption(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetNameFromString(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetObjectName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetOutputFormat(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetOutputShapeType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetOutputType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetPathNoFilename(ByVal sPath As String) As String
        ' "In_Memory Feature Class" for a folder output, "Map Feature Class" for a geodatabase
        ' output, "" when missing.
        Return WorkspaceKind(sPath, "In_Memory Feature Class", "Map Feature Class")
    End Function
    Public Function GetPathPart(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetPathType(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetSchemaFromESRIPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetShapeFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetShortFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetTableName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetValueForDirectory(ByVal sPath As String) As String
        ' Labels from the resource tables: Tables.FieldTypeStr for a folder output,
        ' ParameterString.NumberValue for a geodatabase output.
        Return WorkspaceKind(sPath, My.Resources.Tables.FieldTypeStr, My.Resources.ParameterString.NumberValue)
    End Function
    Public Function GetWSPathFromPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetWks(ByVal sPath As String) As String
        ' "File" for a folder output, "GDB" for a geodatabase output.
        Return WorkspaceKind(sPath, "File", "GDB")
    End Function
    Public Function GetWorkSpacePath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetWorkspace(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetWorkspaceExtension(ByVal sPath As String) As String
        ' Like Extract3CharExtension but with the dot: ".shp" or ".gdb".
        Return WorkspaceKind(sPath, ".shp", ".gdb")
    End Function
    Public Function GetWorkspaceFromObjectName(ByVal sPath As String) As String
        ' The two Resources strings numbered 40 and 41 serve as the folder and geodatabase labels.
        Return WorkspaceKind(sPath, JalneVik.Resources.LORBEVANRandomPointsOnPolylines__40, JalneVik.Resources.LORBEVANRandomPointsOnPolylines__41)
    End Function
    Public Function GetWorkspaceFromPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function GetWorkspaceFromShapeFile(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    ''' <summary>The host's description of the geodatabase an output lies in; "" outside a geodatabase.</summary>
    Public Function GetWorkspaceName(ByVal sPath As String) As String
        ' Folder outputs give "", so "" covers both a folder and a missing location; only a
        ' geodatabase returns text.
        Return WorkspaceKind(sPath, "", "File Geodatabase")
    End Function
    ''' <summary>The explode tool's schema rule for an output location: "keep" (shapefile fields) for a folder, "alpha" (geodatabase fields) for a geodatabase.</summary>
    Public Function LORBEVANGetName(ByVal sPath As String) As String
        ' The labels are read through ModuleConstantEnv.ETFNEnv(11) under the keys "keep" (folder)
        ' and "alpha" (geodatabase); a missing location gives "".
        Return WorkspaceKind(sPath, JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep"), JalneVik.ModuleConstantEnv.ETFNEnv(11)("alpha"))
    End Function
    Public Function MethodIndexOf(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function OutputDirectory(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function ParseDir(ByVal sPath As String) As String
        ' "fc" for a folder output and "shp" for a geodatabase output.
        Return WorkspaceKind(sPath, "fc", "shp")
    End Function
    Public Function ParseFirstName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function QueryFileNameWithExtension(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    ''' <summary>The explode tool's output fields for a geodatabase.</summary>
    Public Function RemovedFromFieldsEdit(ByVal pFields As Object) As IFields
        ' One-argument form, so the geodatabase rules: 64-character names, every type kept, no
        ' name map.
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ReplaceDoubleSlash(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function ReturnName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function RightOne(ByVal sPath As String) As String
        ' The ToolTexts constants mc_FeatureClass (folder) and mc_CoverageBase (geodatabase) are
        ' the labels.
        Return WorkspaceKind(sPath, JalneVik.ToolTexts.mc_FeatureClass, JalneVik.ToolTexts.mc_CoverageBase)
    End Function
    ''' <summary>The geometry type of the class at sPath as the callers compare it (NativeMethods.GetClassType); "" when there is none.</summary>
    Public Function SearchForFieldGeometryType(ByVal sPath As String) As String
        ' The class is opened by GetFCFromPath first, so a missing class reaches
        ' NativeMethods.GetClassType as Nothing.
        Return NativeMethods.GetClassType(GetFCFromPath(sPath))
    End Function
    Public Function SplitPath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function ValidateFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function checkpath(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function gdbGetParentObjectString_PathOrGDB(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    ''' <summary>Storage kind of an output name in the words SnapPoints compares with; "" when the location is missing.</summary>
    Public Function getDatasetType(ByVal sPath As String) As String
        ' "Shapefiles", in the plural, for a folder output; "File Geodatabase" for a geodatabase
        ' output.
        Return WorkspaceKind(sPath, "Shapefiles", "File Geodatabase")
    End Function
    Public Function getNameFromDBPath(ByVal sPath As String) As String
        ' NameConste constants: ESRI_Shapefile for a folder output, File_GDB_Feature_Class for a
        ' geodatabase output.
        Return WorkspaceKind(sPath, JalneVik.NameConste.ESRI_Shapefile, JalneVik.NameConste.File_GDB_Feature_Class)
    End Function
    Public Function getSaveMDTable(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function gtbPfadFilename(ByVal sPath As String) As String
        ' "points" for a folder output, "polylines" for a geodatabase output.
        Return WorkspaceKind(sPath, "points", "polylines")
    End Function
    Public Function mGetFileName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function path_getextension(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    Public Function sGetOutPutName(ByVal sPath As String) As String
        Return GetWorkspaceType(sPath)
    End Function
    ''' <summary>
    ''' From here each two-argument name returns ToShapefileFields: attribute names mended to 10
    ''' characters, blob, raster, GUID, GlobalID and XML fields dropped, and the name map filled
    ''' when a string dictionary is passed.
    ''' </summary>
    Public Function AddDisperseFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AddEditFieldsForSteepness(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AddGeodesicZMfieldsDEFC(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AddLinearFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AddOutputJoinField(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AddTransformationFieldsToPointOutputFeatureClass(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AdjustFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AdjustFieldsForShapefile(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function AllFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function BuildFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function BuildOutStatsFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CalculateTableStructure(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ChangeShapeLengthToNumberLength(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    ''' <summary>
    ''' This CheckShapefileFields takes fields and returns fields; the one near the end taking a
    ''' path and a ByRef flag is the workspace check, and the argument types pick between them.
    ''' </summary>
    Public Function CheckShapefileFields(ByVal pFields As IFields, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CloneShapefileOutputFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function Concatenate(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ConnectFieldList(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ConvertFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ConvertFieldsForFormat(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ConvertFieldsWithMap(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ConvertShapefileFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CopyFieldsToEdit(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateESRIDissolvedFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateETMapField(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateFieldsForCentroids(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateFieldsForNewFileGDBTable(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateFieldsGDB(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateOutputFieldsGDB(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreatePGDBOutFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateShapeFileFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function CreateSimpleLineFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function DefineClusterPolyFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function DeleteFieldsMapped(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function DeleteFromPointToFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ETSetUpOutputTablePntFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ETTableToDBASEFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ET_AddDefinedFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function EnsureRequiredFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function FcsEliminateStandardFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function FieldMapFindUniqueOutField(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function FieldsNeeded(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GeoDBGetFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetBestMatchFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetDEFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetFCField(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetFieldMap(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetFieldsForDbf(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetFieldsPolyDistanceNearTab(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetNewFields_PGDB_11_Access(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetOutputFields_ArcMap(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetOutputTableSchema(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetPersonalGdbFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetShapeFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetShapeFileFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function GetShapefile_XYAddBearingDistance(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function Get_OutputFields_From_Template(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function MapFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function MethodLeastImportance(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ModifySubtypeFieldDomain(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ModifyWorkspace(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function OpenExcel(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function OutputFeatureClassPGDBFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function PolygonsFieldsClearing(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function PrepareFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function QueryFieldsWithMap(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function RemoveAllFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function RemoveNullFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function RemoveReadOnlyFieldsMapped(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function RemoveShapeFldsFromFldsColl(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ReplaceGeometryFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function SetNameFieldToStringOrLong(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function SetWalkFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function SetupShapeFileFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function UniqueStringFieldsadd(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function UpdateFields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ValidateFGDB(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function ValidateFieldNames(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function excludeOutputfields(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function fcTinSchemaCopy(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function fields_with_mapping(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function frmCreatePointTableFromLineLayer(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function gaddFieldsToPoints(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function getEditedFieldsMapping(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function mAddFieldToSchema(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function pCreatePolylineTempNoAdd(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function prepare_Field(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    Public Function sSchemaDifferencesInPathToTable(ByVal pFields As Object, ByVal pNameMap As Object) As IFields
        Return ToShapefileFields(pFields, pNameMap)
    End Function
    ''' <summary>
    ''' From here each one-argument name returns ToGeodatabaseFields. BuildFields, Concatenate,
    ''' ConvertFields, ModifyWorkspace, PrepareFields and excludeOutputfields also exist with two
    ''' arguments above, so passing a name map picks the shapefile rules instead.
    ''' </summary>
    Public Function AddEditFieldsForDistance(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddGeodesicZMfieldsShp(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddJoinFieldEx(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddPartsField(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddPrenticeFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AddTransformationFieldsToLineOrPolygonOutputFeatureClass(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AdjustFieldsForGeodatabase(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function AdjustFileFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ArcGISFeatureClassFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function BuildFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function BuildGeodatabaseFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function BuildOutPointFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CalculateTableStructureFromRepository(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CheckGdbFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CloneGeodatabaseOutputFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function Concatenate(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ConcatenateFields2(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ConvertFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ConvertFieldsForDatabase(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ConvertFieldsToGeodatabase(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ConvertGeodatabaseFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CopyRequiredFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateAscendingOutFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateBaseMapField(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateFieldsForNewShapeTable(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateFieldsSHP(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateFields_gdb(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateFieldsforGeneratePointsForCentroids(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateGeodatabaseFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateMinMaxPointFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateOutputFieldsSDE(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreatePersonalFileFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function CreateStandardDissolvedFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function DefineScaleRankFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function DeleteIntegerFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ETSetUpOutputTableStrAFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ETTableToVFPFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ET_AddDateFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function EditFeatureClass(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function EssentialFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function FcsEliminateNonStandardFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function FieldMapFindUniqueOutFieldShpOK(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function FileGeoDBGetFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetClonedFieldsColl(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetDistanceFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetEmptyFieldList(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetFieldMapWithin(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetFieldsBuffer(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetFieldsForShp(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetGdbFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetGeoDatabaseFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetLineFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetNewFields_Generic_Shp(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetOutputFields_Scratch(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetOutputMultiDimensionTableSchema(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetShapefile_XYFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function GetShpFCField(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function Get_AccessTable_OutputFields_From_Template(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function MethodLength(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ModifyWorkspace(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function OpenTextWriteCSV(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function PolylinesFieldsClearing(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function PrepareFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function PrepareGdbFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function QueryFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function RemoveAllShapeFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function RemoveAreaLengthShapeFldsFromFldsColl(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function RemoveFlagFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function RemoveReadOnlyFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function RemoveShapeLength(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ReplaceGeometryFieldsWGS84(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function SetDriveRideFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function SetupGdbFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    ''' <summary>Shape type of the class at sPath in the words PointsToRegularPolygons compares with ("Polygon", "Line", "Point", "Multipoint"); "" when there is no class.</summary>
    Public Function ShapeTypeByFullClassName(ByVal sPath As String) As String
        ' The class is opened by path, so a missing class or a failed open gives "".
        Dim pFC As IFeatureClass = GetFCFromPath(sPath)
        If pFC Is Nothing Then Return ""
        ' Enum text with "esriGeometry" removed and "Polyline" renamed: esriGeometryPolyline gives
        ' "Line", esriGeometryPoint "Point", esriGeometryPolygon "Polygon" and
        ' esriGeometryMultipoint "Multipoint", which holds no "Polyline" to replace.
        Return pFC.ShapeType.ToString().Replace("esriGeometry", "").Replace("Polyline", "Line")
    End Function
    Public Function ToGdbFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function UniqueNumberFieldsadd(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function UpdatingFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function ValidateDBF(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function excludeOutputfields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function fcWTinSchemaCopy(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function fields_from_textfile(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function frmCreatePointTableFromLineLayerForShapeNGDB(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function gaddFieldsToPolylines(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function getEditedFields(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function mCopySchema(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function pCreatePolylineWithAddIfConnect(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function pReturnPathNoFieldPt(ByVal sPath As String) As String
        ' A path-taking name among the field helpers: it returns GetWorkspaceType like the names
        ' above.
        Return GetWorkspaceType(sPath)
    End Function
    Public Function prepare_Field_arc(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    Public Function sSchemaDifferencesInPathToShape(ByVal pFields As Object) As IFields
        Return ToGeodatabaseFields(pFields)
    End Function
    ''' <summary>
    ''' From here each name is CheckOutputWorkspace: True when a workspace can be derived from the
    ''' path, with bFlag set to whether it exists when a Boolean is passed; none of them reads
    ''' fields, shape types or class names.
    ''' </summary>
    Public Function CanAppend(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CanOutputTable(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CanSupportLongTableNames(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckAccessDatabase(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckAreaField(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckDatabase(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckDistance(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckDouble11(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckEllipsoidalAttributes(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckFieldsBoolean(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckFileName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckFolderName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckGdbVersion(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckGeodatabase(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckInputForPolyline(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckIsDirectory(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckLayerType(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckLongIdSupport(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckMinMaxZ(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckObjectID(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckOutput(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckOutputFile(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckOutputIsValid(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckOutputPath(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckPolygonFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckReqFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckSelectableMField(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckShapeType(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckShapefileFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckValuesExist(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function CheckWorkspace(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ContainsLegacyTransformationFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function DatasetPrimaryKeyList(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function DecodeDistFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function DoesNotUseWorkTextString(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ETCheckDbaseVfp(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ETCheckOneToOneRelationType(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ET_CheckFieldTypeExists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function FcsHasValidFieldNames(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function FeatureClassExistsCheck(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function FeatureClassHasFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function FieldExist(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function GeodatabaseExist(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function GetFCGeoDatabase(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function GetMapLayer(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function HasSelectedFields(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function HasValidExtensionLength(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function HasValidSchemaForShp(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ISshppointsettingupexists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsDatabaseDomainCompatible(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsHaveCapacity(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsInputHasGID(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsNameOkForShapefileFds(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsOutputFcnameValid(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsPolylineShape(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsPortugalBaseMap(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsPrenticeName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsSDEGeoProcessingOpAllowed(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsSameFileGdbFC(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsShapeFileAlreadyExists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsShapeFileWritable(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsStringNullOrEmpty(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function IsValidMultiDimensionTable(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function MethodInputField(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function OpenTextFile(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function OutputFeatureClassExists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ReplaceFileString(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function SchemaConvert(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function Shapefile(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function SupportFieldName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function TestSDEConnectionForLongIntegers(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ToCheckOGCFieldName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function TryGetHasZ(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function TryGetVersioned(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ValidateInScratchWorkspace(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ValidateName(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function ValidateShapefilePath(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function VerifyFieldNames(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function bGetFeatureClassDescribeProperty(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function bValGdbNameCheck(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function checkDistValue(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function createLine(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function fields_AllFieldsReadOnly(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function mIs2NameParameter(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
    Public Function workspaceExists(ByVal sPath As String, ByRef bFlag As Object) As Boolean
        ' Trace: "C:\data\x.gdb\roads" checks the folder "C:\data\x.gdb"; a bare "roads" has no
        ' workspace, so it returns False and leaves bFlag as it was.
        Return CheckOutputWorkspace(sPath, bFlag)
    End Function
#End Region
End Module
End Namespace
