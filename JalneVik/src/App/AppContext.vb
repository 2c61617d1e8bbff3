Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ADF

Imports JalneVik

Namespace App
''' <summary>
''' Lets the wizards pick where results go, clear an old class before it is replaced, and check a
''' typed tolerance; it also holds the application and command form that the App namespace shares.
''' SelectOutputClass runs the ArcGIS save browser and passes the picked path to SetDatasetName,
''' which splits it into folder and class name, classifies the folder through FieldHelper, and fills
''' the caller's DatasetNameInfo. DeleteExistingClass is the later step that removes the named
''' class, but it refuses while a map layer still reads from it. SelectGeodatabaseName fills a
''' WorkspaceInfo for a container in the same way, and ValidateTolerance tests a number against a
''' layer's extent. The regions at the end hold many more entry points, and each passes its
''' arguments unchanged to one of these methods, so changing a core method changes every one of
''' them.
''' </summary>
Module AppContext


    ''' <summary>
    ''' This is shared state, visible to every module in the App namespace.
    ''' </summary>
    Public MxApplication As IMxApplication
    ''' <summary>
    ''' One command form is created when the module is first used and is reused afterwards.
    ''' </summary>
    Public GeoWizardCommand As New frmETGWCommand

    ''' <summary>
    ''' Holds the naming, location and existence flags for one output class.
    ''' </summary>
    Friend Structure DatasetNameInfo
        ''' <summary>
        ''' Set to the picked name with any ".shp" ending removed, so "Roads.shp" is stored as
        ''' "Roads".
        ''' </summary>
        Dim className As String
        ''' <summary>
        ''' SetDatasetName gives this the same value as className.
        ''' </summary>
        Dim baseName As String
        ''' <summary>
        ''' Path of the class itself: folder plus name, with ".shp" added only when the location
        ''' category is the shapefile-folder category tested in SetDatasetName.
        ''' </summary>
        Dim fullName As String
        ''' <summary>
        ''' The folder part of the picked path; SelectOutputClass also reopens its browser here on
        ''' the next call.
        ''' </summary>
        Dim locationPath As String
        ''' <summary>
        ''' One of the two category strings returned through WorkspaceCategory, or whatever
        ''' FieldHelper gives for an unknown place; it is compared by exact string equality.
        ''' </summary>
        Dim locationCategory As String
        ''' <summary>
        ''' SetDatasetName sets this only from Directory.Exists on the folder, so it records that
        ''' the location exists, not a tested write permission.
        ''' </summary>
        Dim locationWritable As Boolean
        ''' <summary>
        ''' Result of FCexists for the folder and the name without extension.
        ''' </summary>
        Dim classExists As Boolean
        ''' <summary>
        ''' SetDatasetName copies classExists here, so it is True for every class that exists when
        ''' the pick is made.
        ''' </summary>
        Dim classReplace As Boolean
        ''' <summary>
        ''' Outcome of the name rule in SetDatasetName: not empty, no leading digit, only letters,
        ''' digits and underscores.
        ''' </summary>
        Dim classValid As Boolean
    End Structure
    ''' <summary>
    ''' Describes a picked folder or geodatabase; SelectGeodatabaseName fills all three fields on a
    ''' completed pick.
    ''' </summary>
    Friend Structure WorkspaceInfo
        ''' <summary>
        ''' Full path of the picked container, from the first object the dialog returns.
        ''' </summary>
        Dim wsName As String
        ''' <summary>
        ''' Category string from WorkspaceCategory, to be compared against the same resource strings
        ''' that SetDatasetName uses.
        ''' </summary>
        Dim wsCategory As String
        ''' <summary>
        ''' True only when the picked path exists as a directory; it is also the value
        ''' SelectGeodatabaseName returns.
        ''' </summary>
        Dim wsValid As Boolean
    End Structure

#Region "Output class"
    ''' <summary>
    ''' Asks for the output class with the browse dialog (shapefiles, in a folder or a geodatabase) and
    ''' fills info from the pick; False when the dialog is cancelled or the pick cannot be an output.
    ''' </summary>
    Public Function SelectOutputClass(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        ' A new catalog dialog is made on each call, so the title and filter from one call never
        ' carry over to the next.
        Dim dlg As IGxDialog = New GxDialog
        dlg.Title = sTitle
        ' With the shapefile filter, only shapefile targets are offered in the browser.
        dlg.ObjectFilter = New GxFilterShapefiles
        ' When there is an earlier pick, the browser reopens in its folder; an empty or Nothing
        ' path leaves the dialog's default start.
        If Not String.IsNullOrEmpty(info.locationPath) Then dlg.StartingLocation = info.locationPath
        ' When DoModalSave returns False because the user cancelled, info is returned unchanged,
        ' so the fields of an earlier pick survive.
        If Not dlg.DoModalSave(OwnerHandle(owner)) Then Return False
        ' The name typed in the dialog is joined to the chosen location, so the location "C:\data"
        ' and the name "roads" give "C:\data\roads", which SetDatasetName then splits again.
        Return SetDatasetName(System.IO.Path.Combine(dlg.FinalLocation.FullName, dlg.Name), info)
    End Function

    ''' <summary>
    ''' Fills info for the output class at sPath (a folder or geodatabase and a class name, with or
    ''' without ".shp"). An existing class is marked for replacement: the dialog asked before
    ''' overwriting it. True when the name is valid and its location exists.
    ''' </summary>
    Friend Function SetDatasetName(ByVal sPath As String, ByRef info As DatasetNameInfo) As Boolean
        ' GetDirectoryName and GetFileName split at the last separator: "C:\data\roads.shp" gives
        ' "C:\data" and "roads.shp", and a path that ends in a separator gives an empty name,
        ' which then fails classValid.
        Dim sFolder As String = System.IO.Path.GetDirectoryName(sPath)
        Dim sName As String = System.IO.Path.GetFileName(sPath)
        ' The extension test ignores case, so "Roads.SHP" becomes "Roads"; only one trailing
        ' ".shp" is removed.
        If sName.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then sName = sName.Substring(0, sName.Length - 4)
        info.className = sName
        info.baseName = sName
        info.locationPath = sFolder
        ' The category has to be found before fullName, because the ".shp" ending depends on it.
        info.locationCategory = WorkspaceCategory(sFolder)
        ' Example: for a shapefile folder "C:\data" and name "roads", fullName is
        ' "C:\data\roads.shp"; for any other category it is "C:\data\roads".
        info.fullName = If(info.locationCategory = ResourceLoader.GetString(127645), System.IO.Path.Combine(sFolder, sName & ".shp"), System.IO.Path.Combine(sFolder, sName))
        ' A geodatabase location counts here only when it is a directory on disk.
        info.locationWritable = System.IO.Directory.Exists(sFolder)
        ' Worked cases: "roads_2020" passes; "2020roads" fails on its first digit; "my roads"
        ' fails on the space; "" fails. Char.IsLetterOrDigit also accepts non-Latin letters.
        info.classValid = sName <> "" AndAlso Not Char.IsDigit(sName(0)) AndAlso sName.All(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c)
        ' The name goes to FCexists without ".shp", so the existence test works on the same bare
        ' name for both folder and geodatabase locations.
        info.classExists = FCexists(sFolder, sName, info.locationCategory)
        info.classReplace = info.classExists
        ' An existing class does not lower the result; the caller has to read classExists or
        ' classReplace and call DeleteExistingClass before writing.
        Return info.classValid AndAlso info.locationWritable
    End Function

    ''' <summary>
    ''' The kind of a workspace, as the wizards compare it: ResourceLoader.GetString(127691) for a
    ''' geodatabase, ResourceLoader.GetString(127645) for a folder of shapefiles, "" when it is missing.
    ''' </summary>
    Private Function WorkspaceCategory(ByVal sFolder As String) As String
        ' Both resource strings are passed on as the answers FieldHelper.WorkspaceKind should
        ' give, which keeps the equality test in SetDatasetName aligned with what this returns.
        Return FieldHelper.WorkspaceKind(sFolder, ResourceLoader.GetString(127645), ResourceLoader.GetString(127691))
    End Function

    ''' <summary>The window handle of the owner form, for the dialogs; 0 without one.</summary>
    Private Function OwnerHandle(ByVal owner As Object) As Integer
        ' Any owner that is not a Control, Nothing included, gives 0, and the dialogs are opened
        ' with that handle.
        Return If(TypeOf owner Is Control, CType(owner, Control).Handle.ToInt32(), 0)
    End Function

    ''' <summary>True when the class sName exists in the folder or geodatabase sPath.</summary>
    Public Function FCexists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        ' The class name is joined to the location without an extension, for example "C:\data" and
        ' "roads" give "C:\data\roads", and FieldHelper decides whether a class is found there.
        Return FieldHelper.FeatureClassExists(System.IO.Path.Combine(sPath, sName))
    End Function

    ''' <summary>
    ''' Clears the way for an output that replaces the class sName in sPath: deletes the class. True when
    ''' it is gone or was never there; False when it cannot be deleted, as when a layer of the map
    ''' still shows it.
    ''' </summary>
    Public Function DeleteExistingClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        ' The path is built the same way as in FCexists, so both methods look up the same class
        ' for the same arguments.
        Dim sFull As String = System.IO.Path.Combine(sPath, sName)
        Dim pFC As IFeatureClass = FieldHelper.GetFCFromPath(sFull)
        ' Nothing to delete counts as success, so the caller can go on to create the output.
        If pFC Is Nothing Then Return True
        ' Every feature layer in the map is checked before anything is deleted, so a class that is
        ' still on display is left intact.
        For Each pLayer As IFeatureLayer In LayerLookup.MapLayers().OfType(Of IFeatureLayer)()
            ' GetFullPath on both sides resolves relative segments such as "..", and the
            ' comparison ignores case, so "C:\Data\Roads" and "c:\data\roads" count as the same
            ' class.
            If String.Equals(System.IO.Path.GetFullPath(FieldHelper.GetFCLocation(pLayer.FeatureClass)), System.IO.Path.GetFullPath(sFull), StringComparison.OrdinalIgnoreCase) Then Return False
        Next
        ' Only a class that no map layer points at gets this far; the result is whatever
        ' FieldHelper.DeleteFeatureClass reports.
        Return FieldHelper.DeleteFeatureClass(pFC)
    End Function

    ''' <summary>Asks for a folder or geodatabase to write to and fills ws from the pick; False when cancelled.</summary>
    Public Function SelectGeodatabaseName(ByVal sTitle As String, ByRef ws As WorkspaceInfo, ByVal owner As Object) As Boolean
        ' This mirrors SelectOutputClass but opens the browser for an existing container instead
        ' of saving a new name.
        Dim dlg As IGxDialog = New GxDialog
        dlg.Title = sTitle
        ' The container filter lets the user pick a folder or geodatabase, not a single class.
        dlg.ObjectFilter = New GxFilterContainers
        Dim picked As IEnumGxObject = Nothing
        ' On cancel, ws stays as it was and picked is not read.
        If Not dlg.DoModalOpen(OwnerHandle(owner), picked) Then Return False
        ' Only the first selected object is used, even if the enumeration holds more than one.
        ws.wsName = picked.Next().FullName
        ws.wsCategory = WorkspaceCategory(ws.wsName)
        ' Only existence on disk is tested, so a geodatabase qualifies only when it is a
        ' directory.
        ws.wsValid = System.IO.Directory.Exists(ws.wsName)
        Return ws.wsValid
    End Function
    ''' <summary>
    ''' Passes everything to SelectGeodatabaseName and returns its result.
    ''' </summary>
    Public Function getInputNameOnly(ByVal sTitle As String, ByRef ws As WorkspaceInfo, ByVal owner As Object) As Boolean
        Return SelectGeodatabaseName(sTitle, ws, owner)
    End Function
    ''' <summary>
    ''' Passes everything to SelectGeodatabaseName, so it picks a container, not a file.
    ''' </summary>
    Public Function SaveAsFile(ByVal sTitle As String, ByRef ws As WorkspaceInfo, ByVal owner As Object) As Boolean
        Return SelectGeodatabaseName(sTitle, ws, owner)
    End Function

    ''' <summary>Asks for the text file to write (the ungenerate output); "" when cancelled.</summary>
    Public Function showsave(ByVal sTitle As String, ByVal owner As Object) As String
        ' The Using block disposes the dialog once the name has been read, and an owner that is
        ' not an IWin32Window is passed as Nothing.
        Using dlg As New SaveFileDialog With {.Title = sTitle, .Filter = TextFileFilter}
            Return If(dlg.ShowDialog(TryCast(owner, IWin32Window)) = DialogResult.OK, dlg.FileName, "")
        End Using
    End Function

    ''' <summary>Asks for the text file to read (the generate source); "" when cancelled.</summary>
    Public Function pf_chooseBasePath(ByVal sTitle As String, ByVal owner As Object) As String
        ' Works like showsave but opens an existing file; the same text filter applies.
        Using dlg As New OpenFileDialog With {.Title = sTitle, .Filter = TextFileFilter}
            Return If(dlg.ShowDialog(TryCast(owner, IWin32Window)) = DialogResult.OK, dlg.FileName, "")
        End Using
    End Function
    ''' <summary>
    ''' The string holds description and pattern pairs separated by "|": text files first, then all
    ''' files, and the first pair is the one selected when the dialog opens.
    ''' </summary>
    Private Const TextFileFilter As String = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
#End Region

#Region "Tolerance"
    ''' <summary>
    ''' Checks a tolerance typed for the named layer. False with the reason in sMessage when it is not a
    ''' number above 0 or the layer is not in the map; True with a warning in sMessage when it is larger
    ''' than the layer's extent; True with sMessage empty otherwise.
    ''' </summary>
    Public Function ValidateTolerance(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        ' sMessage is cleared first, so a True result with an empty message means there is no
        ' warning.
        sMessage = String.Empty
        Dim dValue As Double
        ' TryParse uses the current culture, so "0.5" is read under a point-decimal culture and
        ' "0,5" under a comma-decimal one; Float allows a sign, an exponent such as "1e-3" and
        ' surrounding spaces, but no thousands separators. "0" and "-2" are refused by the test
        ' after it.
        If Not Double.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, dValue) OrElse dValue <= 0 Then
            sMessage = "The tolerance must be a number greater than 0."
            Return False
        End If
        ' The layer is looked up by name only after the number passes, so a bad number is reported
        ' even when the layer is also missing.
        Dim pLayer As IFeatureLayer = LayerLookup.GrabLayer(sLayer)
        If pLayer Is Nothing Then
            sMessage = "The layer " & sLayer & " is not in the map."
            Return False
        End If
        ' A feature class that is not an IGeoDataset yields no extent, and the size check is then
        ' skipped.
        Dim pDataset As IGeoDataset = TryCast(pLayer.FeatureClass, IGeoDataset)
        Dim pExtent As IEnvelope = If(pDataset Is Nothing, Nothing, pDataset.Extent)
        ' The tolerance is compared in the extent's own units against the larger side: for an
        ' extent of 1000 by 400, 1500 gives the warning, and 800 does not because it is not above
        ' 1000.
        If pExtent IsNot Nothing AndAlso Not pExtent.IsEmpty AndAlso dValue > Math.Max(pExtent.Width, pExtent.Height) Then
            sMessage = "The tolerance is larger than the extent of the layer " & sLayer & "."
        End If
        ' The result stays True when there is a warning, so callers must look at sMessage to show
        ' it.
        Return True
    End Function
#End Region

    ' The wizards ask to clear the class they will replace under these names as well; each gives DeleteExistingClass.
#Region "Names of DeleteExistingClass"
    ''' <summary>
    ''' Every function in this region deletes the named class when it exists and no map layer shows
    ''' it, so none of them is a check that leaves data alone; each returns exactly what
    ''' DeleteExistingClass returns.
    ''' </summary>
    Public Function BasicCheckResultName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function bIsNull(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function BoundaryExit(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function bPureFileNameOrg(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CanReplaceClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function checkCanDelete(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckClassName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckExistence(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckFeatureClassName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function checkIfFeatureClassExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function checkInMemoryWorkspace(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckLocation(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function checkObjClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckOutpu(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function CheckTable3(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function checkTmp(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    ''' <summary>
    ''' Returns True for a class that was never there as well as for one just deleted, and False for
    ''' one that a map layer still shows.
    ''' </summary>
    Public Function ClassExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DATASET_EXISTS(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DatasetExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DeleteDataset(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DeleteExistingDataset(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DeleteExistingFeatureClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DeleteFeatureClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DeleteShape(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DoesFeatureClassExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function DoesObjectClassExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ET_GeoDB_Fileobject_Exist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function Exist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function Exist_Class(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ExistClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ExistInMemorySpatialDataset(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ExistShapeFile(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function File_GDB_Class_Exist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function FileExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function fileExistsindGDB(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function FileGDBFeatureClassExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function folderExistsOrLayExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function getContainsDataset(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function gFileExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function gpCheckName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function HasOutputName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function identifyLayerExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    ''' <summary>
    ''' For a class shown by a map layer this returns False and deletes nothing; otherwise it
    ''' deletes the class and returns the outcome.
    ''' </summary>
    Public Function IsFeatureClassOpen(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsFileBased(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsGeoDatabaseClassExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsItValidLocationToWrite(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function isPrjDefined(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function isSameFeatureClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsThere(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsValidClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function IsValidFeatureClassName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function namepathExists(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    ''' <summary>
    ''' Takes the same path as the others: the lookup goes through FieldHelper.GetFCFromPath, and
    ''' the same deletion follows.
    ''' </summary>
    Public Function RasterExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function RemoveExisting(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function RemoveExistingClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ReplaceClassFC(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ReplaceDataset(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ReplaceExistingClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ReplaceTableExist(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function testDatasetConstraints(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function ValidateFeatureClassName(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    Public Function WriteableFileClass(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
    ''' <summary>
    ''' The category argument passes through to DeleteExistingClass unchanged, like every other
    ''' argument here.
    ''' </summary>
    Public Function deleteClassFromGeodatabase(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Return DeleteExistingClass(sPath, sName, sCategory)
    End Function
#End Region

    ' The wizards ask for their output class under these names as well; each gives SelectOutputClass.
#Region "Names of SelectOutputClass"
    ''' <summary>
    ''' Every function in this region opens the shapefile save browser through SelectOutputClass;
    ''' info is passed ByRef, so the caller's structure is filled on a completed pick and left as it
    ''' was on cancel.
    ''' </summary>
    Public Function BrowseForGeodatabaseClass_Method(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function BrowseOutput(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function browseResultShape(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function CallFormEtName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function checkAccessFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function Classes_DataFrame(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function Common_SavePath(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function CreateLayerDef(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function eFormA(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function ETSetOutputFileName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function FindFileO(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function FormClassEsRea(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function ftgOtherFeatureClass(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetClassName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetDataset(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetDefaultResultFeatureClass(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetDestOutput(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetFeature2Save(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetFinUri(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetFullClassNameFromUser(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function getLayerSavePath(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetLocationD(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetNewFeatureClassDialogExtend(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetNewOutput(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function getOutputName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function getOutputShape(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetPromptForName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetSaveAsFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetSaveDataFileName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetSaveFileNameBase(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function getSFileName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GetShapeName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GF_DefineDataName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function GWgpGetNewName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    ''' <summary>
    ''' True here means the name is valid and its folder exists; an existing class still gives True,
    ''' with classExists and classReplace set.
    ''' </summary>
    Public Function IsSaveASNotCreateFGDB(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function MakeSaveNameForm(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function NewFullNameDataset(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function openRetSaveGWGR(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function OpenSaveAsDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function OutputDataset(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function pGetSelectFileClasses(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function pickFileAlter(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function QueryNewClassName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function returnSavePath(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SaveDataFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SaveFeatureFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SaveNewGeoDBFC(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SaveShapeDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SaveSingleFC_Dialogbox(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SelectDataset(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SelectNewLayer(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SelectOutputDataset(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SelectOutputPath(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SetNewDataSetName(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function setOutFCParams(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function SetOutputData(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function setResultFtCls(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function setResultLayer(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function Show_SaveFileDialog_FeatureClass(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function showResClassDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function ShowSaveAsDlg(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function showSaveDataDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function ShowSaveDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function ShowSaveFileDialog(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    Public Function showSaveShapeFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
    ''' <summary>
    ''' After a True result, info.fullName holds the class path, with ".shp" only in a shapefile
    ''' folder.
    ''' </summary>
    Public Function browseForFile(ByVal sTitle As String, ByRef info As DatasetNameInfo, ByVal owner As Object) As Boolean
        Return SelectOutputClass(sTitle, info, owner)
    End Function
#End Region

    ' The wizards check their tolerance under these names as well; each gives ValidateTolerance.
#Region "Names of ValidateTolerance"
    ''' <summary>
    ''' Every function in this region runs ValidateTolerance; sMessage is passed ByRef, so the
    ''' caller receives the error, the warning or an empty string.
    ''' </summary>
    Public Function BoundaryCheckNumerical(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
    ''' <summary>
    ''' Despite its place among name functions, it checks a numeric tolerance for a layer and sets
    ''' no class name.
    ''' </summary>
    Public Function SetFeatureClassNameEdit(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
    Public Function TestRoundness(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
    Public Function validaNumericoPositivo(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
    Public Function validateParamsForOpeartion(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
    ''' <summary>
    ''' Example: "0.001" for a layer whose extent is 500 by 200 returns True with an empty message;
    ''' "abc" returns False with the number message.
    ''' </summary>
    Public Function ValidFuzzyTolerance(ByVal sLayer As String, ByVal sValue As String, ByRef sMessage As String) As Boolean
        Return ValidateTolerance(sLayer, sValue, sMessage)
    End Function
#End Region

End Module
End Namespace 'App
