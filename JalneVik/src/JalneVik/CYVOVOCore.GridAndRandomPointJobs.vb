Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports App

Namespace JalneVik
Partial Public Class CYVOVOCore

    ''' <summary>
    ''' Every entry point in this class follows one shape: validate the inputs, pass the integrity
    ''' gate and the key check, refuse an existing output, then call the factory. Each returns the
    ''' new feature class, or Nothing on any failure, so callers must test the result.
    ''' </summary>
    Public Function CreateTilesOrigin(ByVal sOutFName As String, ByVal sShapeType As String, _
                          ByVal dLowerLeftX As Double, ByVal dLowerLefty As Double, ByVal iNumColumns As Integer, ByVal iNumRows As Integer, _
                          ByVal sSizeRepresents As String, ByVal dSize As Double, ByVal sOrientation As String, _
                          Optional ByVal pOutSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create tiles from an origin X and Y, a number of rows and columns and the size of each cell.
        ' Return the created feature class

        'input:
        '   output shapefile or feature class name to create 
        '   sShapeType - shape type of the tiles
        '   dLowerLeftX, dLowerLefty: X and Y of the origin
        '   iNumColumns - Number of columns in the grid. an Integer
        '   iNumRows - Number of rows in the grid. an Integer
        '   sSizeRepresents - what dSize represents (spacing, cell size or area)
        '   dSize - size of each cell
        '   sOrientation - lower left or upper left origin
        '   pOutSref - spatial reference for the output feature class

        Try
            ' This runs before any validation, so it runs even when the inputs are rejected.
            NativeMethods.MakeHook()

            Dim cnCatProc As String = "CreateTilesOrigin"

            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check input
            If Not (sShapeType = g_ksShapeTypePoint Or sShapeType = g_ksShapeTypeSquare Or sShapeType = g_ksShapeTypePolygon) Then
                DialogHelper.WriteLog("invalid shapetype. shapeype must be points or squares.", cnCatProc, True)
                ' A rejected input returns here, before the gate and key check are ever evaluated.
                Return Nothing
            End If

            If Not (sSizeRepresents = g_ksillGridSpacing Or sSizeRepresents = g_ksillgridCellSize Or sSizeRepresents = g_ksillgridArea) Then
                DialogHelper.WriteLog("invalid shapetype. shapeype must be points or squares.", cnCatProc, True)
                Return Nothing
            End If

            'validate orientation
            If sOrientation <> g_kstillGridOriginLowerLeft And sOrientation <> g_kstillGridOriginUpperLEFT Then
                DialogHelper.WriteLog("Invalid sOrientation, origin not located, assuming lower left corner", cnCatProc, True)
                ' An unknown orientation is not fatal; the run continues with a lower left origin.
                sOrientation = g_kstillGridOriginLowerLeft
            End If

            ' This gate runs before the key is read and before the output name is checked. When it
            ' fails, only sMsg is set and pOutFClass stays Nothing, so the shared failure block
            ' below reports it and nothing is written.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                ' The text starts with a space because it is appended directly after "Failed to
                ' create output" below. An existing dataset is never overwritten; the call fails
                ' instead.
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFClass = FeatureClassFactory.CreateTilesAtOrigin(sOutFName, pOutSref, sShapeType, dLowerLeftX, dLowerLefty, iNumColumns, iNumRows, sOrientation, dSize, sSizeRepresents)
            End If

            ' Nothing here covers three cases: a failed gate, a failed key, or an existing output,
            ' each of which sets sMsg. It also covers a factory that returned Nothing, in which
            ' case sMsg is still empty here.
            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                ' "Completed" is logged with an empty category and False. The validation returns
                ' above leave before reaching this, so they log no "Completed" line.
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            ' Any exception is logged and then swallowed. Callers get the same
            ' Nothing as for a rejected input or a failed check.
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "CreateTilesOrigin", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try

    End Function

    Public Function PointGridExtent(ByVal sOutFName As String, ByVal sGridType As String, _
                              ByVal pExtent As ESRI.ArcGIS.Geometry.IEnvelope, _
                              ByVal dCellSizeX As Double, ByVal dCellSizeY As Double, _
                              Optional ByVal pOutSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create a grid covering an extent, with the given cell sizes.
        ' Return the created feature class

        'input:
        '   output shapefile or feature class name to create 
        '   sGridType - "Point", "Square", or "Hexagon"
        '   pExtent - the starting extent
        '   dCellSizeX, dCellSizeY: X and Y sizes of cells
        '   pOutSref - spatial reference for the output feature class

        Try
            NativeMethods.MakeHook()
            Dim cnCatProc As String = "PointGridExtent"

            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check input
            If Not (sGridType = g_ksShapeTypePoint Or sGridType = g_ksShapeTypeSquare Or sGridType = g_ksShapeTypePolygon) Then
                DialogHelper.WriteLog("invalid gridtype. gridtype must be point or square.", cnCatProc, True)
                Return Nothing
            End If

            ' The extent is the only input besides the grid type that is checked. Zero or negative
            ' cell sizes reach the factory as given.
            If pExtent Is Nothing Then
                DialogHelper.WriteLog("must provide an extent envelope", cnCatProc, True)
                Return Nothing
            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFClass = FeatureClassFactory.CreatePointGridExtent(sOutFName, pExtent, pOutSref, sGridType, dCellSizeX, dCellSizeY)
            End If

            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "PointGridExtent", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try

    End Function

    Public Function PointGridOrigin(ByVal sOutFName As String, ByVal sGridType As String, _
                        ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double, ByVal iNumColumns As Integer, ByVal iNumRows As Integer, _
                        ByVal dCellSizeX As Double, ByVal dCellSizeY As Double, _
                        Optional ByVal pOutSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create a grid based on lower left X and Y, the number of rows and columns and the size of each cell.
        ' Return the created feature class

        'input:
        '   output shapefile or feature class name to create 
        '   sGridType - "Point", "Square", or "Hexagon"
        '   dLowerLeftX, dLowerLeftY: X and Y of lower left corner
        '   iNumColumns - Number of columns in the grid. an Integer
        '   iNumRows - Number of rows in the grid. an Integer
        '   dCellSizeX - Width of each cell
        '   dCellSizeY - Height of each cell
        '   pOutSref - spatial reference for the output feature class

        Try
            NativeMethods.MakeHook()
            Dim cnCatProc As String = "PointGridOrigin"

            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check input
            If Not (sGridType = g_ksShapeTypePoint Or sGridType = g_ksShapeTypeSquare Or sGridType = g_ksShapeTypePolygon) Then
                DialogHelper.WriteLog("invalid shapetype. shapeype must be points or squares.", cnCatProc, True)
                Return Nothing
            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFClass = FeatureClassFactory.CreatePointGrid(sOutFName, pOutSref, sGridType, dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows, dCellSizeX, dCellSizeY)
            End If

            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "PointGridOrigin", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try

    End Function

    Public Function PointGridsInPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                       ByVal sAngleFrom As String, _
                       Optional ByVal dDistance As Double = 0, Optional ByVal sDistanceField As String = "", _
                       Optional ByVal dAngle As Double = 0, Optional ByVal sAngleField As String = "") As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create one point grid for each feature of the input pInFC
        'giving outfname either a shapefile fullpath, or a fully qualified
        'feature class within a geodatabase,
        'using either input default values, or field values in the dataset

        'Input:
        '   pInFC - input polygon feature class
        '   sOutFName - output file or featureclass to create.
        '   sAngleFrom - how the angle is measured
        '   Spacing between points, either
        '       dDistance - default spacing between points
        '       -or- sDistanceField - if field exists, specifies the spacing between points
        '   Orientation of grid, one of these:
        '       dAngle - default angle for orientation of  grid
        '       -or- sAngleField - if field exists, angle of orientation 0 <= a <= 360

        Try
            NativeMethods.MakeHook()
            Dim cnCatProc As String = "PointGridsInPolygons"
            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check inputs
            If pInFC Is Nothing Then
                ' The checks below run in order, and the first that fails returns. Polygon type is
                ' tested only after the class is known to be non-null.
                DialogHelper.WriteLog("Unassigned Input Feature Class", cnCatProc, True)
                Return Nothing
            ElseIf NativeMethods.GetFCGeometryType(pInFC) <> g_ksShapeTypePolygon Then
                'make sure pInFC is a polygon, or poly feature layer
                DialogHelper.WriteLog("Input dataset or feature class is not a polygon", cnCatProc, True)
                Return Nothing
            ElseIf sAngleFrom <> g_ksillGridAngleExtAngle And sAngleFrom <> g_ksillGridAngleLeftRight _
                And sAngleFrom <> g_ksillGridAngleUpDown And sAngleFrom <> g_ksillGridAngleArithmetic Then
                'validate sAngleFrom   
                DialogHelper.WriteLog("Invalid Angle From Value: ", cnCatProc, True)
                Return Nothing
            ElseIf dDistance = 0 And sDistanceField = "" Then
                'No distance or distance field
                DialogHelper.WriteLog("Either dDistance value or a distance field name must be set", cnCatProc, True)
                ' Rejected only when the distance is exactly zero and no field is named. A
                ' negative distance, or a named field that does not exist, gets through to the
                ' factory.
                Return Nothing
            ElseIf sAngleFrom = g_ksillGridAngleExtAngle Then
                ' With the extent angle, a field name is required even though dAngle may be set.
                If sAngleField = "" Then
                    DialogHelper.WriteLog("If sAngleFrom is set to 'Use Extent Angle', " & _
                       "Either dDistance value or a distance field name must be set", cnCatProc, True)
                    Return Nothing
                ElseIf pInFC.FindField(sAngleField) <> -1 Then   'field exists
                    ' When the field exists, dAngle is zeroed so only the field values drive the
                    ' angle.
                    dAngle = 0 'just in case set
                Else  'field does not exist
                    ' When the named field is absent, the name is cleared, so the factory sees no
                    ' field and uses dAngle as passed. For the other angle modes the field name is
                    ' passed on without this existence check.
                    sAngleField = ""
                End If

            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                '   add new point grid for each polygon and assign the distance and angle 
                pOutFClass = FeatureClassFactory.CreatePointGridFromPolys(pInFC, sOutFName, sDistanceField, dDistance _
                    , sAngleFrom, dAngle, sAngleField)
            End If

            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "PointGridsInPolygons", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try
    End Function

    Public Function RandomPointsInPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                           Optional ByVal iNumberPoints As Integer = 0, _
                       Optional ByVal sNumberPointsField As String = "", _
                       Optional ByVal dMinDistanceBetween As Double = 0, _
                       Optional ByVal dMinDistanceToBoundary As Double = 0) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create Random Points for each feature in pInFC in a new point feature class

        'Input:
        '   pInFC - input polygon feature class
        '   sOutFName - output file or featureclass to create.
        '   sNumberPointsField - if field exists, specifies the number of random points for each feature
        '   iNumberPoints - if field does not exist, specifies the default number of random points for each feature
        '   dMinDistanceBetween - spacing between random points
        '   dMinDistanceToBoundary - spacing from the boundary

        'Output:
        '   random points enclosed within the polygons

        Try
            NativeMethods.MakeHook()

            Dim cnCatProc As String = "RandomPointsInPolygons"
            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check inputs
            If pInFC Is Nothing Then
                ' Checks run in order: a null class first, then the polygon geometry type, then
                ' the point count. The first failure returns without logging "Completed".
                DialogHelper.WriteLog("Unassigned Input Feature Class", cnCatProc, True)
                Return Nothing
            ElseIf NativeMethods.GetFCGeometryType(pInFC) <> g_ksShapeTypePolygon Then
                'make sure pInFC is a polygon, or poly feature layer
                DialogHelper.WriteLog("Input dataset or feature class is not a polygon", cnCatProc, True)
                Return Nothing
            ElseIf iNumberPoints = 0 And sNumberPointsField = "" Then
                'neither a number of points nor a number of points field
                DialogHelper.WriteLog("Either iNumberPoints must be > 0 or sNumberPointsField must be entered", cnCatProc, True)
                ' Rejected only when the count is exactly zero and no field is named. A negative
                ' count, or a field name that does not exist, gets through to the factory.
                Return Nothing
            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFClass = FeatureClassFactory.CreateRandomPointGrid(pInFC, sOutFName, sNumberPointsField, iNumberPoints, _
                                    dMinDistanceBetween, dMinDistanceToBoundary, iNumberPoints, sMsg)
            End If

            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "RandomPointsInPolygons", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try
    End Function

    Public Function RandomPointsOnPolylines(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                            Optional ByVal iNumberPoints As Integer = 0, _
                       Optional ByVal sNumberPointsField As String = "", _
                       Optional ByVal dMinDistanceToEnds As Double = 0) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create Random Points along the features of a line feature class in a new point feature class

        'Input:
        '   pInFC - input polyline feature class
        '   sOutFName - output file or featureclass to create.
        '   sNumberPointsField - if field exists, specifies the number of random points for each feature
        '   iNumberPoints - if field does not exist, specifies the default number of random points for each feature
        '   dMinDistanceToEnds - spacing from the endpoints

        'Output:
        '   random points along the polylines

        Try
            NativeMethods.MakeHook()
            Dim cnCatProc As String = "RandomPointsOnPolylines"

            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFClass As IFeatureClass = Nothing

            'check inputs
            If pInFC Is Nothing Then
                DialogHelper.WriteLog("Unassigned Input Feature Class", cnCatProc, True)
                Return Nothing
            ElseIf NativeMethods.GetFCGeometryType(pInFC) <> g_ksShapeTypeLine Then
                'make sure pInFC is a polyline, or polyline feature layer
                DialogHelper.WriteLog("Input dataset or feature class is not a polyline", cnCatProc, True)
                Return Nothing
            ElseIf iNumberPoints = 0 And sNumberPointsField = "" Then
                'neither a number of points nor a number of points field
                DialogHelper.WriteLog("Either iNumberPoints must be > 0 or sNumberPointsField must be entered", cnCatProc, True)
                ' As with the polygon version, only an exact zero with no field name is rejected.
                Return Nothing
            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFClass = FeatureClassFactory.CreateRandomPointsAlongLines(pInFC, sOutFName, sNumberPointsField, iNumberPoints, _
                                    dMinDistanceToEnds, iNumberPoints, sMsg)
            End If

            If pOutFClass Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFClass
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "RandomPointsOnPolylines", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try
    End Function

    Public Function SquareGridsInPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                               ByVal sAngleFrom As String, _
                Optional ByVal dCellSize As Double = 0, Optional ByVal sCellSizeField As String = "", _
                Optional ByVal dAngle As Double = 0, Optional ByVal sAngleField As String = "", _
                Optional ByVal bInsideOnly As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        'purpose: Create a square grid for each polygon feature in a new feature class

        'Input:
        '   Dataset pInFC : input polygon feature class
        '   sOutFName : name of output feature class : string
        '   sAngleFrom : how the angle is measured : string
        '   One of either the following :
        '       cell width for all polygons, dCellSize (double),  or
        '       name of cell width field, sCellSizeField, of data type short, long, or double
        '   One of either the following :
        '       angle for all polygons, dAngle, (double),  or  
        '       name of angle field, sAngleField, of data type short, long, or double optional
        '   bInsideOnly : keep only the cells inside the polygon

        Try
            NativeMethods.MakeHook()
            Dim cnCatProc As String = "SquareGridsInPolygons"

            Dim sMsg As String = String.Empty
            Dim bTemp As Boolean
            Dim pOutFC As IFeatureClass = Nothing

            'check inputs
            If pInFC Is Nothing Then
                DialogHelper.WriteLog("Unassigned Input Feature Class", cnCatProc, True)
                Return Nothing
            ElseIf NativeMethods.GetFCGeometryType(pInFC) <> g_ksShapeTypePolygon Then
                'make sure pInFC is a polygon, or poly feature layer
                DialogHelper.WriteLog("Input dataset or feature class is not a polygon", cnCatProc, True)
                Return Nothing
            ElseIf sAngleFrom <> g_ksillGridAngleExtAngle And sAngleFrom <> g_ksillGridAngleLeftRight _
                And sAngleFrom <> g_ksillGridAngleUpDown And sAngleFrom <> g_ksillGridAngleArithmetic Then
                'validate sAngleFrom   
                DialogHelper.WriteLog("Invalid Angle From Value: ", cnCatProc, True)
                Return Nothing
            ElseIf dCellSize = 0 And sCellSizeField = "" Then
                'No CellSize or CellSize field
                DialogHelper.WriteLog("Either dCellSize value or a celsize field name must be set", cnCatProc, True)
                ' Rejected only when the cell size is exactly zero and no field is named. A
                ' negative size, or a field name that does not exist, reaches the factory.
                Return Nothing
            ElseIf sAngleFrom = g_ksillGridAngleExtAngle Then
                ' With the extent angle, an angle field name is required, as in
                ' PointGridsInPolygons.
                If sAngleField = "" Then
                    DialogHelper.WriteLog("If sAngleFrom is set to 'Use Extent Angle', " & _
                       "Either dDistance value or a distance field name must be set", cnCatProc, True)
                    Return Nothing
                ElseIf pInFC.FindField(sAngleField) <> -1 Then   'field exists
                    ' When the field exists, dAngle is zeroed so only the field values set the
                    ' angle.
                    dAngle = 0 'just in case set
                Else  'field does not exist
                    ' When the field is absent, the name is cleared and the factory falls back to
                    ' dAngle.
                    sAngleField = ""
                End If

            End If

            ' Same gate, key check and existence check, in the same order, as in
            ' CreateTilesOrigin.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bTemp = NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "GeoWizards cannot run with the current version of ArcGIS (9.2 or higher).  Please Contact Support for an ArcGIS 9.3 or higher compatible version"
            ElseIf Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowNotice(ResourceLoader.GetString(148))
                sMsg = "This ArcView Licensed Tool Requires ArcInfo"
            ElseIf FieldHelper.ShapefileOrFCExists(sOutFName) Then
                sMsg = " already exists."
            Else
                DialogHelper.WriteLog("Creating ...", cnCatProc, True)

                'call function that will create shapefile or gdb feature class
                pOutFC = FeatureClassFactory.CreateSquareGridsInPolygons(pInFC, sOutFName, sCellSizeField, dCellSize, _
                                    sAngleFrom, dAngle, sAngleField, bInsideOnly)
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog("Failed to create output" & sMsg, cnCatProc, True)
                DialogHelper.WriteLog("Completed", "", False)
                Return Nothing
            End If
            DialogHelper.WriteLog("Succeeded", cnCatProc, True)
            DialogHelper.WriteLog("Completed", "", False)
            Return pOutFC
        Catch ex As Exception
            DialogHelper.WriteLog("Failed to create output. " & ex.Message, "SquareGridsInPolygons", True)
            DialogHelper.WriteLog("Completed", "", False)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
