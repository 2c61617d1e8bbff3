Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesFile
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ETGWCommonApp
Imports NorlaTro
Imports System.Data
Imports System.Windows.Forms

Imports System.Collections.Generic
Imports App

Namespace JalneVik

Partial Public Class ETGWCore

#Region "Functions called directly by the toolbar"
    ''' <summary>
    ''' A function to rotate shapes about a point.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass</param>
    ''' <param name="sOutFName">A string</param>
    ''' <param name="dOriginX">A Double</param>
    ''' <param name="dOriginY">A Double</param>
    ''' <param name="dRotationAngle">A Double</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function RotateShapes(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                 ByVal dOriginX As Double, ByVal dOriginY As Double, ByVal dRotationAngle As Double) _
                                                                                   As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            ' This runs before the null check, so it is called even when the tool then stops for a
            ' missing input.
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(49706)       'Rotate
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                ' A missing input stops here before any gate, so the closing message pair below is
                ' not shown for it.
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                RotateShapes = Nothing
                Exit Function
            End If
            ' This gate comes before the licence and output-name checks. When it fails, neither
            ' KeyTable nor DeleteExistingClass is called, pOutFC stays Nothing, and the failure
            ' message ends with resource 53921. Every tool in this region repeats the same
            ' expression.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' Rotation and scaling share TransformShapes. This call passes the angle where
                ' ScaleShapes passes dScaleX and fixes the next value at 0.0 where ScaleShapes
                ' passes dScaleY. The operation is picked by resource 54865 here and 54878 there.
                pOutFC = BufferBuilder.TransformShapes(pInFC, sOutFName, ResourceLoader.GetString(54860), dOriginX, dOriginY, dRotationAngle, 0.0#, ResourceLoader.GetString(54865), Nothing)


            End If
            ' pOutFC is Nothing here either when a gate above failed or when the work returned
            ' nothing. In the second case sMsg is still empty, because TransformShapes is not
            ' given it, so only the prefix from resource 54021 is shown.
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                RotateShapes = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                ' Success and failure both close with resource 54036 shown with an empty title and
                ' False, as in every tool here.
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                RotateShapes = pOutFC
            End If
        Catch ex As Exception
            ' Any exception, from the dialogs or from the work, is shown to the user and ends here
            ' with Nothing.
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(49706), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            RotateShapes = Nothing
        End Try
    End Function
    ''' <summary>
    ''' A function to scale/stretch shapes up or down.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass</param>
    ''' <param name="sOutFName">A string</param>
    ''' <param name="dOriginX">A Double</param>
    ''' <param name="dOriginY">A Double</param>
    ''' <param name="dScaleX">A Double</param>
    ''' <param name="dScaleY">A Double</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function ScaleShapes(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
         ByVal dOriginX As Double, ByVal dOriginY As Double, ByVal dScaleX As Double, ByVal dScaleY As Double) As _
                                               ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(49919)       'Scale/Stretch Shapes
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            ' There is no class-type test here, so any non-null class goes on to the gates.
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                ScaleShapes = Nothing
                Exit Function
            End If
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' This is the same call as in RotateShapes, except that both scale factors are
                ' passed and resource 54878 is used.
                pOutFC = BufferBuilder.TransformShapes(pInFC, sOutFName, ResourceLoader.GetString(54860), dOriginX, dOriginY, dScaleX, dScaleY, ResourceLoader.GetString(54878), Nothing)
            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ScaleShapes = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ScaleShapes = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(49919), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ScaleShapes = Nothing
        End Try
    End Function
    ''' <summary>
    ''' A function to sort shapes, which will cause them to be more compressible
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass</param>
    ''' <param name="sOutFName">A string</param>
    ''' <param name="sortDictionary">A Dictionary of String *<c>Dictionary(Of String, String)</c>*</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function SortShapes(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal sortDictionary As Dictionary(Of String, String)) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(20508)       'Sort
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                SortShapes = Nothing
                Exit Function
            End If
            ' As in the other tools, a failed gate leaves pOutFC as Nothing and only sets sMsg, so
            ' the failure message pair below is what the user sees.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' sortDictionary is handed on as given. This method does not check it for Nothing
                ' or for being empty.
                pOutFC = BufferBuilder.SortShapes(pInFC, sOutFName, sortDictionary)
            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                SortShapes = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                SortShapes = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(20508), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            SortShapes = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A function to allocate customer points to a limited number of new facilities. 
    ''' Also can find demand areas (catchments) or sheds around existing facilities.
    ''' </summary>
    ''' <param name="pFacFC">Either the input point feature class (for catchments or to be used for facility locations [not implemented at this time], or the point feature class for existing facilities, if we want to shed demand from existing facilities.</param>
    ''' <param name="pCustFC">The input point feature class for customer demand or catchments.</param>
    ''' <param name="sOutLinkFN">The output link feature class to be created.</param>
    ''' <param name="sOutFacFN">If pFacFC is point demand or catchment points (pDemandPoints is false), then the output existing facility point feature class to be created. (It is not required if allocating shared service demand points to existing facilities.)</param>
    ''' <param name="iNumFac">If pFacFC is a point feature class for existing facilities, this is the number of new facilities to allocate customers to. (Not required if allocating to existing facilities.)</param>
    ''' <param name="sFacName">If pFacFC is a point feature class for existing facilities, then this may optionally be a name for a new facility -- all generated facilities receive this name. Otherwise, if not specified, then the name for each facility is generated.</param>
    ''' <param name="sFacType">An optional string giving the facility type.</param>
    ''' <param name="sCustName">An optional string giving the customer name.</param>
    ''' <param name="dCutOff">An optional double giving the distance cutoff. Customers outside this distance from the facilities will not receive links to them. The default is essentially no cutoff.</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function Allocate(ByVal pFacFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                               ByVal pCustFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                               ByVal sOutLinkFN As String, _
                               ByVal sOutFacFN As String, _
                               ByVal iNumFac As Integer, _
                               Optional ByVal sFacName As String = "", _
                               Optional ByVal sFacType As String = "", _
                               Optional ByVal sCustName As String = "", _
                               Optional ByVal dCutOff As Double = 1000000000.0#) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' When omitted, dCutOff is 1000000000.0, which the parameter notes describe as essentially
        ' no cutoff. iNumFac is not checked here, so zero or negative counts reach
        ' FacilityAllocator as given.
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(41795)
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pFacFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                Allocate = Nothing
                Exit Function
            ElseIf Not NativeMethods.GetClassType(pFacFC) = ResourceLoader.GetString(16459) Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sProcName, True)
                Allocate = Nothing
                Exit Function
            End If
            ' The customer class gets the same null and class-type tests as the facility class,
            ' and it fails with the same messages. The user cannot tell from the message which of
            ' the two inputs was rejected.
            If pCustFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                Allocate = Nothing
                Exit Function
            ElseIf Not NativeMethods.GetClassType(pCustFC) = ResourceLoader.GetString(16459) Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sProcName, True)
                Allocate = Nothing
                Exit Function
            End If
            ' The two output names are only looked at after this gate and the licence check both
            ' pass.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutLinkFN) Or FieldHelper.DeleteExistingClass(sOutFacFN) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' sMsg is handed to FacilityAllocator, so whatever it holds after this call is
                ' what the failure message below shows. It starts empty.
                pOutFC = FacilityAllocator.Allocate(pFacFC, pCustFC, sOutLinkFN, sOutFacFN, iNumFac, sFacName, sFacType, sCustName, dCutOff, sMsg)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Allocate = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Allocate = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(41795), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Allocate = Nothing
        End Try

    End Function

    ''' <summary>
    ''' A function to create a feature class of Thiessen Polygons (Polygons in which each area is equally closest to one of the points). An Attach.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass</param>
    ''' <param name="sOutFName">A String</param>
    ''' <param name="dBuffer">An optional Double - one potential problem with creating Voronoi diagrams with ArcGIS (in ArcView) is that the outer boundaries for an irregular set of points may look a bit odd. This parameter allows the feature points to be buffered by a certain distance (or, if the coordinates are latitude-longitude, a default distance of larger of 1/10 of a degree and the largest dimension / 2). As long as the feature dataset is UTM or State-Plane, a distance for the buffer can be specified (the default is in real world units). Within this buffer, additional points are generated. Voronoi areas for these points are created, so that the boundaries of the original set of points are more smoothed out. (At least, that is the idea). It is not implemented at this time.</param>
    ''' <param name="bAttach">An optional Boolean indicating whether the added polygons are attached to the points. The default value is True.</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function BuildThiessen(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                  ByVal sOutFName As String, Optional ByVal dBuffer As Double = 0.0#, Optional ByVal bAttach As Boolean = True) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sMsg As String = String.Empty
            Dim sProcName As String = ResourceLoader.GetString(54889)       'Build Thiessen
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                BuildThiessen = Nothing
                Exit Function
            End If
            ' There is no class-type test for this tool, so any non-null class reaches this gate.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' dBuffer and bAttach pass through unchanged; when omitted they are 0.0 and True.
                ' sMsg is handed on, so its content after the call feeds the failure message.
                pOutFC = AppPaths.BuildThiessen(pInFC, sOutFName, dBuffer, bAttach, sMsg)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                BuildThiessen = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                BuildThiessen = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(54889), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            BuildThiessen = Nothing
        End Try

    End Function
    ''' <summary>
    ''' A function to snap points to the closest point on the network, no matter how far away.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass</param>
    ''' <param name="sOutFName">A String</param>
    ''' <param name="dCutOff">A Double</param>
    ''' <param name="bAddDuplicates">An optional Boolean. To ensure that the output network will be topologically correct, the input points must be snapped to features in the network. Snapping makes sure that each point actually is connected to the network. Snapping points that are several times farther away than the connectivity tolerance may yield unexpected results. For this reason, the algorithm will reject points that are more than a certain specified cutoff distance from the nearest point in the layer that is being snapped to. The default is True.</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function ConnectToClosestPoint(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                   ByVal sOutFName As String, ByVal dCutOff As Double, Optional ByVal bAddDuplicates As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        'ET_ConnectToClosestPoint
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(51646)       'Connect to closest point
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                ConnectToClosestPoint = Nothing
                Exit Function
            ElseIf Not NativeMethods.GetClassType(pInFC) = ResourceLoader.GetString(16459) Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sProcName, True)
                ConnectToClosestPoint = Nothing
                Exit Function
            End If
            ' If this gate fails, bAddDuplicates and dCutOff are never used, and the message ends
            ' with resource 53921.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' dCutOff is not range-checked here. When omitted, bAddDuplicates is False in this
                ' signature, and that is the value passed on.
                pOutFC = PointConnectionTools.ET_ConnectToClosestPoint(pInFC, sOutFName, dCutOff, bAddDuplicates)
            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConnectToClosestPoint = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConnectToClosestPoint = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(51646), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ConnectToClosestPoint = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A function to connect unstructured points (that is, points that do not sit on lines--another type of feature) together  to form a network, and also avoid loops.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass - the input point feature class.</param>
    ''' <param name="sOutFName">A String.</param>
    ''' <param name="dMaxGap">A Double: the maximum distance between pairs of points that should be connected (based on real world units of the feature dataset).</param>
    ''' <param name="bAvoidLoops">An optional Boolean giving whether to avoid loops to reduce the topological complexity of the network. The default value is False.</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function ConnectUnstructuredPoints(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                        ByVal sOutFName As String, _
                        ByVal dMaxGap As Double, _
                        Optional ByVal bAvoidLoops As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(51343)       'Connect unstructured points
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                ConnectUnstructuredPoints = Nothing
                Exit Function
            ElseIf Not NativeMethods.GetClassType(pInFC) = ResourceLoader.GetString(16459) Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sProcName, True)
                ConnectUnstructuredPoints = Nothing
                Exit Function
            End If
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' dMaxGap and bAvoidLoops pass through unchecked, and bAvoidLoops is False when
                ' omitted. sMsg is not handed to this call, so a Nothing result shows only the
                ' prefix from resource 54021.
                pOutFC = PointConnectionTools.ETC_ConnectLinearPoints(pInFC, sOutFName, dMaxGap, bAvoidLoops)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConnectUnstructuredPoints = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConnectUnstructuredPoints = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(51343), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ConnectUnstructuredPoints = Nothing
        End Try
    End Function


    ''' <summary>
    ''' A function to create a convex hull around a point feature class.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass - the input point feature class.</param>
    ''' <param name="sOutFName">A String.</param>
    ''' <param name="dMaxGap">A Double (DEPRECATED)</param>
    ''' <param name="bAvoidLoops">An optional Boolean (DEPRECATED)</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function ConvexHull(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                        ByVal sOutFName As String, _
                        ByVal dMaxGap As Double, _
                        Optional ByVal bAvoidLoops As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(26008)
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                ConvexHull = Nothing
                Exit Function
            End If
            ' Unlike the connection tools, no class-type test comes before this gate, so any
            ' non-null class reaches it.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                pOutFC = BufferBuilder.ConvexHull(pInFC, sOutFName, 0.0)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConvexHull = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ConvexHull = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(26008), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ConvexHull = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A function to identify and assign a unique ID to contiguous, overlapping, or clustered input polygon features based on a specified distance
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass - the input polygon feature class.</param>
    ''' <param name="sOutFName">A String. The output feature class that will store the input features with a new attribute field indicating the cluster ID. </param>
    ''' <param name="dClusterTolerance">A Double - the minimum distance to use when calculating clusters. All adjacent or overlapping input polygons within the specified cluster tolerance distance belong to the same cluster.</param>
    ''' <param name="bRemoveHoles">A Boolean - controls whether to eliminate holes when determining if a polygon is already part of a cluster. When checked, a polygon within a hole will not be considered part of the cluster if the hole boundaries are greater than the cluster tolerance. The default is unchecked, which means polygons within a hole will be considered part of the cluster.   </param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    ''' <remarks>You must have the Spatial Analyst license available to use this tool</remarks>
    Public Function CreateClusterPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                        ByVal sOutFName As String, _
                        ByVal dClusterTolerance As Double, _
                        Optional ByVal bRemoveHoles As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(41586)
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                CreateClusterPolygons = Nothing
                Exit Function
            ElseIf Not NativeMethods.GetClassType(pInFC) = ResourceLoader.GetString(16459) Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sProcName, True)
                CreateClusterPolygons = Nothing
                Exit Function
            End If
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' dClusterTolerance and bRemoveHoles pass through unchanged, and bRemoveHoles is
                ' False when omitted. sMsg is handed on, so its content after the call feeds the
                ' failure message.
                pOutFC = AppPaths.CreateClusterPolygons(pInFC, sOutFName, dClusterTolerance, bRemoveHoles, sMsg)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                CreateClusterPolygons = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                CreateClusterPolygons = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(41586), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            CreateClusterPolygons = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A function to create a concave hull around a point feature class.
    ''' </summary>
    ''' <param name="pInFC">An IFeatureClass - the input point feature class.</param>
    ''' <param name="sOutFName">A String.</param>
    ''' <param name="dDistanceTolerance">A Double.</param>
    ''' <returns><c>ESRI.ArcGIS.Geodatabase.IFeatureClass</c></returns>
    Public Function CreateConcaveHull(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                        ByVal sOutFName As String, ByVal dDistanceTolerance As Double) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            NativeMethods.GetUnits()
            Dim sProcName As String = ResourceLoader.GetString(41373)
            Dim sMsg As String = String.Empty
            Dim bUserCanceled As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            'Check inputs
            If pInFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                CreateConcaveHull = Nothing
                Exit Function
            End If
            ' There is no class-type test for this tool, so any non-null class reaches this gate.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bUserCanceled = NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsLicensed(KeyTable.GetLocation()) Then
                NativeMethods.CheckCancel(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.DeleteExistingClass(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)    'Outputs already exist
            Else
                'Do the work
                DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                ' dDistanceTolerance is not range-checked here. sMsg is handed on, so whatever it
                ' holds afterwards is shown after the prefix from resource 54021 when the result
                ' is Nothing.
                pOutFC = AppPaths.CreateConcaveHull(pInFC, sOutFName, dDistanceTolerance, sMsg)


            End If
            If pOutFC Is Nothing Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                CreateConcaveHull = Nothing
                Exit Function
            Else
                DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
                DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                CreateConcaveHull = pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(41373), True)
            DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            CreateConcaveHull = Nothing
        End Try
    End Function

#End Region
End Class
End Namespace
