' Wraps the proximity, spider-diagram and attribute tools of ETGWCore in guarded entry points,
' which check inputs and a license before passing the work to helper objects reached through App.
' Every public method follows the same order: show the process counter, reject missing or wrongly
' typed inputs with an early return, run the license and key checks, refuse an existing output
' name where one is produced, then call the helper and report. Success is judged only from the
' helper's return value, so any earlier rejection leaves the result at Nothing or False and leaves
' its reason in sErrMsg. Each method catches its own exceptions and turns them into the same
' failure message, followed by a "Ready" status line.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Management


Namespace JalneVik
Partial Public Class ETGWCore

#Region " Spatial Analyst Extension methods"

#Region " Proximity "
    ''' <summary>
    ''' Returns the feature class that PointConnectionTools.FindClosestPoint builds from pInFC under
    ''' the name sOutFName, passing dCutOff through. Returns Nothing when a check fails, when the
    ''' helper returns Nothing, or when an exception is raised.
    ''' </summary>
    Public Function FindClosestPoint(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double) As IFeatureClass
        Try
            ' Runs before any validation, so the counter is shown even for calls that are rejected
            ' at once.
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csETProximity
            Dim sErrMsg As String = String.Empty
            ' Stays Nothing unless the final Else branch calls the helper; the result test below
            ' relies on this to treat every rejected branch as a failure.
            Dim pOutFC As IFeatureClass = Nothing
            Dim bLicenseMsg As Boolean

            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                ' A missing input ends the call here, before any license work, with the csInFC
                ' message.
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            'Input FC
            If App.NativeMethods.ReturnObjectClassType(pInFC) <> VelriVan.ETGlobals.csFeatureClass Then
                ' The class type string must equal csFeatureClass exactly; any other
                ' classification ends the call with Nothing.
                App.DialogHelper.ShowMessage("This tool requires an input featureclass.", sTITLE, True)
                Return Nothing
            End If

            ' The gate has three ordered outcomes. First, twice Offsets(5) plus Offsets(2) plus
            ' Offsets(9) must equal 10. Second, the key from KeyTable.GetKey must pass IsValidKey.
            ' Third, the output name must not already exist. For example, if the sum comes to 11,
            ' only the first branch runs and the key is never checked.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                ' The result of this second license message call is not stored, unlike the first
                ' branch.
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            ElseIf App.FieldHelper.FeatureClassExists(sOutFName) Then
                ' The existence test is reached only after both license tests pass, so a licensed
                ' call is the only one told that the output already exists.
                sErrMsg = "The output featureclass already exists."
            Else
                ' ===========================================================
                ' Execute FindClosestPoint
                ' ===========================================================
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' The helper creates the output feature class; this wrapper does not check the
                ' sign or size of dCutOff.
                pOutFC = App.PointConnectionTools.FindClosestPoint(pInFC, sOutFName, dCutOff)
            End If

            ' A Nothing result covers two cases: a rejected branch, where sErrMsg holds the
            ' reason, and a helper that returned Nothing, where sErrMsg is still empty and the
            ' message ends after the prefix text.
            If pOutFC Is Nothing Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                ' The same "Ready" line follows every outcome: success, failure and exception
                ' alike.
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return Nothing
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' Uses the title constant directly because sTITLE is declared inside the Try block and
            ' is out of scope in Catch.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csETProximity, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the result of BufferBuilder.NearFeature for pInFC measured against pNearFC within
    ''' dSearchTol, written as sOutFName. Both inputs are checked only for Nothing, not for class
    ''' type.
    ''' </summary>
    Public Function NearFeature(ByVal pInFC As IFeatureClass, ByVal pNearFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double) As IFeatureClass
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csNearFeature
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bLicenseMsg As Boolean

            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            'Near FC
            If pNearFC Is Nothing Then
                ' A missing near layer gets the same csInFC message as a missing input, so the
                ' message alone does not say which argument was absent.
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            ' Same three-step gate as FindClosestPoint, in the same order; each failing step sets
            ' its own sErrMsg text.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            ElseIf App.FieldHelper.FeatureClassExists(sOutFName) Then
                sErrMsg = "The output featureclass already exists."
            Else
                ' ===========================================================
                ' Execute NearFeature
                ' ===========================================================
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' dSearchTol is passed through unchecked; the helper owns the output feature
                ' class.
                pOutFC = App.BufferBuilder.NearFeature(pInFC, pNearFC, sOutFName, dSearchTol)
            End If

            ' Shows the failure prefix plus sErrMsg. The text is empty when the helper itself
            ' returned Nothing.
            If pOutFC Is Nothing Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return Nothing
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' The title constant is repeated here because sTITLE is not in scope inside Catch.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csNearFeature, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Validates both layers and the join type, then calls BufferBuilder.SpatialJoin with the fixed
    ''' match option csSTJ_closest. Callers choose the join type, left-outer keeping and tolerance,
    ''' but not the match option.
    ''' </summary>
    Public Function SpatialJoin(ByVal pInFC As IFeatureClass, ByVal pJoinFC As IFeatureClass, ByVal sOutFName As String, ByVal sJoinType As String, ByVal bLeftOuter As Boolean, ByVal dSearchTol As Double) As IFeatureClass
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csSpatialJoin
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bLicenseMsg As Boolean

            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            'Join FC
            If pJoinFC Is Nothing Then
                ' The join layer gets the same message as a missing input layer.
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            ' Accepted join types are exactly the five constants csDefault, csOneToOne,
            ' csOneToMany, csManyToOne and csManyToMany, compared with =. A match leaves the empty
            ' Then branch and falls through, and any other value goes to Else.
            If sJoinType = VelriVan.ETGlobals.csDefault Or _
                sJoinType = VelriVan.ETGlobals.csOneToOne Or _
                sJoinType = VelriVan.ETGlobals.csOneToMany Or _
                sJoinType = VelriVan.ETGlobals.csManyToOne Or _
                sJoinType = VelriVan.ETGlobals.csManyToMany Then

            Else
                ' This rejection happens before the license gate, so an invalid join type never
                ' reaches the key check.
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInSpatialJoinType, sTITLE, True)
                Return Nothing
            End If

            ' Same ordered license, key and output-name gate as the other tools in this file.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            ElseIf App.FieldHelper.FeatureClassExists(sOutFName) Then
                sErrMsg = "The output featureclass already exists."
            Else
                ' ===========================================================
                ' Execute SpatialJoin
                ' ===========================================================
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' sJoinType, bLeftOuter and dSearchTol are passed unchanged. csSTJ_closest is the
                ' only value this wrapper ever sends for the last argument.
                pOutFC = App.BufferBuilder.SpatialJoin(pInFC, pJoinFC, sOutFName, sJoinType, bLeftOuter, dSearchTol, VelriVan.ETGlobals.csSTJ_closest)
            End If

            ' A Nothing output here means either a rejected gate branch or a helper that returned
            ' Nothing.
            If pOutFC Is Nothing Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return Nothing
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' The exception message follows the failure prefix, and the call returns Nothing.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csSpatialJoin, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return Nothing
        End Try
    End Function

#End Region

#Region " Tools that are not part of the default toolset "
    ''' <summary>
    ''' Builds a spider diagram from the centres in pCentersFC to the destinations in pDestFC
    ''' through BufferBuilder.SpiderDiagram, passing dCutOff and the output spatial reference
    ''' pOutSRef through. Both layers must be present and classified as csFeatureClass, while
    ''' pOutSRef is not checked here.
    ''' </summary>
    Public Function SpiderDiagram(ByVal pCentersFC As IFeatureClass, ByVal pDestFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double, ByVal pOutSRef As ISpatialReference) As IFeatureClass
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csSpiderDiagram
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bLicenseMsg As Boolean

            ' Check first if any Parameter has been supplied
            If pCentersFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            'Input FC
            If App.NativeMethods.ReturnObjectClassType(pCentersFC) <> VelriVan.ETGlobals.csFeatureClass Then
                ' Only a centres layer classified as csFeatureClass passes; the check runs before
                ' the destination layer is looked at.
                App.DialogHelper.ShowMessage("This tool requires an input featureclass.", sTITLE, True)
                Return Nothing
            End If

            'Input Destination FC
            If pDestFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            ' The destination layer gets the same type test, and the shared message does not say
            ' which layer failed.
            If App.NativeMethods.ReturnObjectClassType(pDestFC) <> VelriVan.ETGlobals.csFeatureClass Then
                App.DialogHelper.ShowMessage("This tool requires an input featureclass.", sTITLE, True)
                Return Nothing
            End If

            ' The gate runs only after both layers pass, and the output name is checked last.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            ElseIf App.FieldHelper.FeatureClassExists(sOutFName) Then
                sErrMsg = "The output featureclass already exists."
            Else
                ' ===========================================================
                ' Execute SpiderDiagram
                ' ===========================================================
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' The helper takes the destination layer first and the centres layer second, the
                ' reverse of this method's parameter order.
                pOutFC = App.BufferBuilder.SpiderDiagram(pDestFC, pCentersFC, sOutFName, dCutOff, pOutSRef)
            End If

            ' Failure text combines the prefix with whichever gate reason was set, or nothing if
            ' the helper returned Nothing.
            If pOutFC Is Nothing Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return Nothing
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' Catches anything raised by the checks or the helper and returns Nothing.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csSpiderDiagram, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Links centres to destinations using the field names sCentersLink and sDestLink, through
    ''' BufferBuilder.SpiderDiagramAttributeLink. When omitted, bClosestOnly and bMiddle default to
    ''' False and dCutOff to 1000000000.0, and all three pass to the helper unchanged. Only the
    ''' centres layer gets the class type test, and the link field names are not checked against
    ''' either layer here.
    ''' </summary>
    Public Function SpiderDiagramAttributeLink(ByVal pCentersFC As IFeatureClass, ByVal sCentersLink As String, ByVal pDestFC As IFeatureClass, ByVal sDestLink As String, ByVal sOutFName As String, Optional ByVal bClosestOnly As Boolean = False, Optional ByVal bMiddle As Boolean = False, Optional ByVal dCutOff As Double = 1000000000.0) As IFeatureClass
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csSpiderDiagramAttributeLink
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bLicenseMsg As Boolean

            ' Check first if any Parameter has been supplied
            If pCentersFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            'Input FC
            If App.NativeMethods.ReturnObjectClassType(pCentersFC) <> VelriVan.ETGlobals.csFeatureClass Then
                App.DialogHelper.ShowMessage("This tool requires an input featureclass.", sTITLE, True)
                Return Nothing
            End If

            'Input Destination FC
            If pDestFC Is Nothing Then
                ' A missing destination layer ends the call before the license gate.
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return Nothing
            End If

            ' Same three-step gate; an existing sOutFName stops the call before the helper runs.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            ElseIf App.FieldHelper.FeatureClassExists(sOutFName) Then
                sErrMsg = "The output featureclass already exists."
            Else
                ' ===========================================================
                ' Execute SpiderDiagramAttributeLink
                ' ===========================================================
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' Unlike SpiderDiagram, the arguments keep this method's order, with centres
                ' first.
                pOutFC = App.BufferBuilder.SpiderDiagramAttributeLink(pCentersFC, sCentersLink, pDestFC, sDestLink, sOutFName, bClosestOnly, bMiddle, dCutOff)
            End If

            ' A Nothing result after a passed gate means the helper produced nothing, and sErrMsg
            ' is then empty.
            If pOutFC Is Nothing Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return Nothing
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' Exceptions, including any raised by the helper for a bad link field, end here with
            ' Nothing.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csSpiderDiagramAttributeLink, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return Nothing
        End Try
    End Function
#End Region

#End Region

#Region "Data Management Utilities"
#Region "Attributes"
    ''' <summary>
    ''' Adds an attribute index on sFieldToIndex through FieldHelper.AddAttributeIndex and returns
    ''' its Boolean result. By default the index is unique and ascending. No output feature class is
    ''' created, so there is no existence check and the outcome is tracked by bOutput.
    ''' </summary>
    Public Function AddAttributeIndex(ByVal pInFC As IFeatureClass, ByVal sFieldToIndex As String, Optional ByVal bUnique As Boolean = True, Optional ByVal bAscending As Boolean = True) As Boolean
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csBuildNewAttributeIndex
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bOutput As Boolean = False
            Dim bLicenseMsg As Boolean
            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return False
            ElseIf pInFC.FindField(sFieldToIndex) = -1 Then
                App.DialogHelper.ShowMessage("The field to index does not exist in the input featureclass.", sTITLE, False)
                Return False
            End If

            ' Only the two license branches apply here; both leave bOutput False.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            Else
                ' Execute the tool
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' bUnique and bAscending pass through unchanged, and the helper's Boolean becomes
                ' the method's result.
                bOutput = App.FieldHelper.AddAttributeIndex(pInFC, sFieldToIndex, bUnique, bAscending)
            End If

            ' bOutput starts False, so a failed license branch falls into this failure report with
            ' its reason in sErrMsg.
            If Not bOutput Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            End If
            ' Success and failure share this single return of bOutput.
            Return bOutput
        Catch ex As Exception
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csBuildNewAttributeIndex, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one named calculation task on pInFC through DatasetChecker.CalculateValues and returns
    ''' its Boolean. sTask must equal one of ten task constants; any other value is reported as not
    ''' implemented and returns False before the license check.
    ''' </summary>
    Public Function CalculateValues(ByVal pInFC As IFeatureClass, ByVal sTask As String) As Boolean
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csCalculateValues
            Dim sErrMsg As String = String.Empty
            Dim sFCType As String
            Dim pOutFC As IFeatureClass = Nothing
            Dim bOutput As Boolean = False
            Dim bLicenseMsg As Boolean
            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return False
            ElseIf sTask <> VelriVan.ETGlobals.csCalculateField And _
                sTask <> VelriVan.ETGlobals.csCalculateGeometry And _
                sTask <> VelriVan.ETGlobals.csAddXYCoordinates And _
                sTask <> VelriVan.ETGlobals.csCalculateRatioLayer And _
                sTask <> VelriVan.ETGlobals.csCalculateLinkAttributes And _
                sTask <> VelriVan.ETGlobals.csCalculateProperty And _
                sTask <> VelriVan.ETGlobals.csCalculateDistance And _
                sTask <> VelriVan.ETGlobals.csAddOIDCopyField And _
                sTask <> VelriVan.ETGlobals.csRecalculateCustomRasterStats And _
                sTask <> VelriVan.ETGlobals.csDefineProjection Then
                App.DialogHelper.ShowMessage(sTask & " tool has not been implemented.", sTITLE, False)
                Return False
            End If

            ' The class type drives an applicability check. For csFeatureClass the listed tasks
            ' are csAddOIDCopyField, csRecalculateCustomRasterStats and csDefineProjection. For
            ' csFAlias_NT_DBL they are field, geometry, XY and property, and for csPolygonFC seven
            ' tasks are listed. Any other type skips the check.
            sFCType = App.NativeMethods.ReturnObjectClassType(pInFC)
            Select Case sFCType
                Case VelriVan.ETGlobals.csFeatureClass
                    If Not (sTask = VelriVan.ETGlobals.csAddOIDCopyField Or _
                        sTask = VelriVan.ETGlobals.csRecalculateCustomRasterStats Or _
                        sTask = VelriVan.ETGlobals.csDefineProjection) Then
                        ' This message does not return, so the method goes on to the license gate
                        ' and still calls DatasetChecker with the same task. For example,
                        ' csCalculateDistance on a csFeatureClass input shows this message, then
                        ' runs if the license passes.
                        App.DialogHelper.ShowMessage(sTask & " tool is not applicable to this type of input.", sTITLE, False)
                    End If
                Case VelriVan.ETGlobals.csFAlias_NT_DBL
                    If Not (sTask = VelriVan.ETGlobals.csCalculateField Or _
                        sTask = VelriVan.ETGlobals.csCalculateGeometry Or _
                        sTask = VelriVan.ETGlobals.csAddXYCoordinates Or _
                        sTask = VelriVan.ETGlobals.csCalculateProperty) Then
                        ' Same message-only behaviour for csFAlias_NT_DBL inputs; execution
                        ' continues below.
                        App.DialogHelper.ShowMessage(sTask & " tool is not applicable to this type of input.", sTITLE, False)
                    End If
                Case VelriVan.ETGlobals.csPolygonFC
                    If Not (sTask = VelriVan.ETGlobals.csCalculateField Or _
                        sTask = VelriVan.ETGlobals.csCalculateGeometry Or _
                        sTask = VelriVan.ETGlobals.csAddXYCoordinates Or _
                        sTask = VelriVan.ETGlobals.csCalculateRatioLayer Or _
                        sTask = VelriVan.ETGlobals.csCalculateLinkAttributes Or _
                        sTask = VelriVan.ETGlobals.csCalculateProperty Or _
                        sTask = VelriVan.ETGlobals.csCalculateDistance) Then
                        ' Same for csPolygonFC inputs; the helper's own result decides the final
                        ' outcome.
                        App.DialogHelper.ShowMessage(sTask & " tool is not applicable to this type of input.", sTITLE, False)
                    End If
                Case Else
                    ' do nothing
            End Select

            ' License and key checks only; there is no output name to test.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            Else
                ' Execute the tool
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' sTask is passed exactly as validated; the helper chooses the calculation.
                bOutput = App.DatasetChecker.CalculateValues(pInFC, sTask)
            End If

            If Not bOutput Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            End If
            ' Returns the helper's Boolean, or False if a license branch was taken.
            Return bOutput
        Catch ex As Exception
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csCalculateValues, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Calculates polygon areas through LengthCalculator.CalculateArea, passing the optional
    ''' spatial reference, unit and field name through. Only inputs classified as csPolygonFC are
    ''' accepted. sAreaUnits must be one of seven unit constants or the empty string, which is also
    ''' its default.
    ''' </summary>
    Public Function CalculateArea(ByVal pInFC As IFeatureClass, Optional ByVal pSpatialReference As ISpatialReference = Nothing, Optional ByVal sAreaUnits As String = "", Optional ByVal sAreaField As String = "") As Boolean
        Try
            App.NativeMethods.ShowProcessCounter()
            Dim sTITLE As String = VelriVan.ETGlobals.csCalculateArea
            Dim sErrMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bOutput As Boolean = False
            Dim bLicenseMsg As Boolean
            ' Check first if any Parameter has been supplied
            If pInFC Is Nothing Then
                App.DialogHelper.ShowMessage(VelriVan.ETGlobals.csInFC, sTITLE, True)
                Return False
            ElseIf App.NativeMethods.ReturnObjectClassType(pInFC) <> VelriVan.ETGlobals.csPolygonFC Then
                App.DialogHelper.ShowMessage("This tool requires an input polygon shapefile or featureclass.", sTITLE, True)
                Return False
            ElseIf sAreaUnits <> VelriVan.ETGlobals.csSquareFeet And _
                   sAreaUnits <> VelriVan.ETGlobals.csSquareMiles And _
                   sAreaUnits <> VelriVan.ETGlobals.csSquareYards And _
                   sAreaUnits <> VelriVan.ETGlobals.csAcres And _
                   sAreaUnits <> VelriVan.ETGlobals.csSquareKilometers And _
                   sAreaUnits <> VelriVan.ETGlobals.csHectares And _
                   sAreaUnits <> VelriVan.ETGlobals.csSquareMeters And _
                   sAreaUnits <> "" Then
                ' Any unit outside the accepted set, for example a misspelled name, ends the call
                ' here with False before the license check.
                App.DialogHelper.ShowMessage(sAreaUnits & " is not a valid Area Unit.", sTITLE, False)
                Return False
            End If

            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                bLicenseMsg = App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license information is not valid."
            ElseIf Not App.KeyTable.IsValidKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage("License check failed.")
                sErrMsg = "The license key is not valid."
            Else
                ' Execute the tool
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessStart, sTITLE, True)
                ' sErrMsg is handed to the helper, so the failure message below includes whatever
                ' text it holds after the call.
                bOutput = App.LengthCalculator.CalculateArea(pInFC, pSpatialReference, sAreaUnits, sAreaField, sErrMsg)
            End If

            ' Both a failed license branch and a False from the helper end up here.
            If Not bOutput Then
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & sErrMsg, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            Else
                App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessComplete, sTITLE, True)
                App.DialogHelper.ShowMessage("Ready", "", False)
            End If
            ' The Boolean from LengthCalculator becomes the result; a failed gate leaves it at its
            ' initial False.
            Return bOutput
        Catch ex As Exception
            ' Exceptions from validation or the helper produce the failure prefix with ex.Message
            ' and return False.
            App.DialogHelper.ShowMessage(ETWorkbenchGlobals.sGTProcessCouldNotComplete & ex.Message, VelriVan.ETGlobals.csCalculateArea, True)
            App.DialogHelper.ShowMessage("Ready", "", False)
            Return False
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
