' Defines a geoprocessing tool that takes a polyline feature layer and a polyline or polygon
' feature layer, and writes a point feature class built by OutputBuilder.gp_aETFeature_Erzeugen.
' ParameterInfo builds three parameter definitions, and both Validate and Execute read their
' values by position: 0 is the first input, 1 is the second input, 2 is the output. Validate
' checks the two inputs' spatial references against each other. It also shapes the output schema:
' point geometry, plus the first input's fields and extra fields chosen by the output's file name.
' Execute unpacks the same three values, handles an existing output according to the overwrite
' setting and checks extensions before building. The field m_inPoint is shared scratch: each step
' of both methods overwrites it with the value it has just unpacked.
Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Imports System.Data.OleDb
Imports System.Text
Imports System.Xml

Imports App

Namespace JalneVik
    Public Class LORBEVANPointIntersection
        Implements IGPFunction
        Implements IGPToolBackground

        Public Sub New()
            ' The same utilities object serves every later unpack, decode, existence check, pack
            ' and delete, in both Validate and Execute.
            m_Utilities = New GPUtilitiesClass
        End Sub

#Region "Member Variables"
        Private m_Utilities As IGPUtilities
        ''' <summary>
        ''' Holds the parameter definitions. Validate fills it on its first call and reuses it on
        ''' later calls, so its element order must stay in step with ParameterInfo.
        ''' </summary>
        Private m_ParamInfo As IArray
        ''' <summary>
        ''' Holds only the value most recently unpacked. No call should expect it to keep an earlier
        ''' parameter's value.
        ''' </summary>
        Private m_inPoint As IGPValue

#End Region

#Region "IGPToolBackground Members"
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' The native call decides the answer on every read. The setter ignores what it is
                ' given, so the framework cannot change this flag.
                Return NativeMethods.gptErgeb_StraßeErzeugen()
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

#End Region

#Region "IGPFunction Members"
        Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return mETBufferString.PointIntersectionName
            End Get
        End Property

        Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
            Get
                Return CType(NameFactory.CreateFunctionName(55), IName)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1102
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
            Get
                Return My.Application.Info.DirectoryPath + ETHelp.GeoETLSID
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return "PointIntersection.xml"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
            Get
                Return "PointIntersection_ETGeoWizards"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the tool with the framework's standard parameter
                ' dialog.
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' The tool reports itself licensed only when KeyTable.ETTest_Extensions returns True.
            Return KeyTable.ETTest_Extensions()
        End Function

        Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Try

                    'define and add the parameters
                    Dim m_ParameterInfo As IArray = New ArrayClass

                    'Eingefügte Punkte
                    '********************************************
                    Dim paramin1 As IGPParameterEdit = New GPParameter

                    Dim featureclasssin As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' The first input accepts polyline layers only.
                    featureclasssin.AddType(esriGeometryType.esriGeometryPolyline)
                    paramin1.DataType = New GPFeatureLayerType
                    paramin1.Domain = featureclasssin
                    paramin1.Value = New GPFeatureLayer
                    paramin1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    paramin1.DisplayName = mETBufferString.PointIntersectionFeatures
                    paramin1.Name = mETBufferString.PointIntersectionFeatures
                    paramin1.Enabled = True
                    paramin1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    m_ParameterInfo.Add(paramin1)

                    'Fläche zum Verschneiden
                    '********************************************
                    Dim paramin2 As IGPParameterEdit = New GPParameter

                    Dim featureclassW As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' The second input accepts either polylines or polygons; see the next line.
                    featureclassW.AddType(esriGeometryType.esriGeometryPolyline)
                    featureclassW.AddType(esriGeometryType.esriGeometryPolygon)
                    paramin2.DataType = New GPFeatureLayerType

                    paramin2.Domain = featureclassW
                    paramin2.Value = New GPFeatureLayer

                    paramin2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    paramin2.DisplayName = mETBufferString.PointIntersectionPerimeters
                    paramin2.Name = mETBufferString.PointIntersectionPerimeters
                    paramin2.Enabled = True
                    paramin2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    m_ParameterInfo.Add(paramin2)

                    'out layer
                    '********************************************
                    Dim param1 As IGPParameterEdit = New GPParameter

                    ' The output starts as a bare DEFeatureClass. Validate later sets its shape
                    ' type and fields.
                    param1.DataType = New DEFeatureClassType

                    param1.Value = New DEFeatureClass

                    param1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    param1.DisplayName = mETBufferString.PointIntersectionOutFeatures
                    param1.Name = mETBufferString.PointIntersectionOutFeatures
                    param1.Enabled = True
                    param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    m_ParameterInfo.Add(param1)

                    ' The order of the Add calls fixes indices 0, 1 and 2, which Validate and
                    ' Execute rely on.
                    Return m_ParameterInfo


                Catch ex As Exception
                    ' Any failure while building the definitions yields Nothing instead of a
                    ' partial array.
                    Return Nothing
                End Try
            End Get
        End Property

        Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim pvector As IGPParameter
            Dim gpmessage As IGPMessage
            Dim I As Integer
            Dim inPutFeat0 As IFeatureClass = Nothing
            Dim respectiveFieldName As String = Nothing
            Dim inPutFeat1 As IFeatureClass = Nothing
            Dim gpMessages As IGPMessages = New GPMessages
            Dim workMessages As IGPMessages

            Try
                NativeMethods.PrepareValidation()

                'if the input array is empty then create the array
                If m_ParamInfo Is Nothing Then
                    m_ParamInfo = IGPFunction_ParameterInfo
                End If

                Dim paramvar As IGPParameter
                ' InternalValidate returns one message per parameter. The loop reads each one by
                ' index and may replace it with an error.
                gpMessages = m_Utilities.InternalValidate(m_ParamInfo, paramvalues, updateValues, True, envMgr)
                For I = 0 To m_ParamInfo.Count - 1
                    'get each parameter
                    paramvar = m_ParamInfo.Element(I)
                    ' Assumes paramvalues arrive in the same order as the definitions in
                    ' m_ParamInfo.
                    pvector = paramvalues.Element(I)
                    m_inPoint = m_Utilities.UnpackGPValue(pvector)
                    gpmessage = gpMessages.GetMessage(I)

                    ' Empty values are skipped, so parameters the user has not yet set get no
                    ' extra checks.
                    If Not m_inPoint.IsEmpty Then

                        If I = 0 Then 'click text box Input Point Features
                            If m_Utilities.Exists(m_inPoint) Then

                                Dim stestInputPoints = m_inPoint.GetAsText
                                If stestInputPoints.Contains("\ET\addpoints.gdb\") Then stestInputPoints = PathNormalizer.gtbPfadkorrekt(stestInputPoints)

                                ' Fills inPutFeat0 so that the pass for index 1 can compare
                                ' spatial references. This works only because index 0 is visited
                                ' first.
                                m_Utilities.DecodeFeatureLayer(m_inPoint, inPutFeat0, Nothing)
                            End If

                        ElseIf I = 1 Then 'click text box Input Perimeter Features
                            If m_Utilities.Exists(m_inPoint) Then
                                Dim stestFlaeche = m_inPoint.GetAsText
                                If stestFlaeche.Contains("\ET\addpoints.gdb\") Then stestFlaeche = PathNormalizer.gtbPfadkorrekt(stestFlaeche)
                                m_Utilities.DecodeFeatureLayer(m_inPoint, inPutFeat1, Nothing)

                                ' The comparison runs only when the first input exists and was
                                ' decoded; otherwise index 1 gets no spatial reference check.
                                If Not inPutFeat0 Is Nothing Then
                                    Dim gdLayerverschneidung As IGeoDataset = CType(inPutFeat0, IGeoDataset)
                                    Dim sRefVerschneidung = gdLayerverschneidung.SpatialReference
                                    Dim gdFlaeche As IGeoDataset = CType(inPutFeat1, IGeoDataset)
                                    Dim sRefFlaeche = gdFlaeche.SpatialReference

                                    ' When the native check returns False, the message for index 1
                                    ' becomes an error saying all layers must share one spatial
                                    ' reference system.
                                    If NativeMethods.bSchechteSpatialReferenz(sRefVerschneidung, sRefFlaeche) = False Then
                                        gpMessages.ReplaceError(I, 2, "Alle Layer müssen dasselbe raumbezugssystem haben")
                                    End If
                                End If

                            End If
                        ElseIf I = 2 Then 'Click text box Output Feature Class
                            Dim sgeändert = m_inPoint.GetAsText
                            ' For the output, a path containing the \ET\addpoints.gdb\ segment is
                            ' rewritten by PathNormalizer. The rewritten path then drives both the
                            ' file name lookup and CheckFieldsBoolean.
                            If sgeändert.Contains("\ET\addpoints.gdb\") Then sgeändert = PathNormalizer.gtbPfadkorrekt(sgeändert)

                            respectiveFieldName = FieldHelper.gtbPfadFilename(sgeändert)

                            ' An empty file name skips all output shaping, and the output
                            ' parameter is left as the user entered it.
                            If Not respectiveFieldName = String.Empty Then

                                Dim param As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim paramvarwert As IGPValue = m_Utilities.UnpackGPValue(param)
                                ' The schema source is the first input (index 0), not the output.
                                ' If it cannot be decoded as a table, Exit For ends the loop; the
                                ' output is the last parameter anyway.
                                Dim dataset As IDETable = m_Utilities.DecodeDETable(paramvarwert)

                                If dataset Is Nothing Then Exit For

                                Dim outLayerCls As IDEFeatureClass = CType(dataset, IDEFeatureClass)
                                Dim outFields As IFieldsEdit = CType(dataset.Fields, IFieldsEdit)
                                ' Works on a clone so that adding fields never alters the input's
                                ' own field collection.
                                Dim tempfields As IFieldsEdit = CType(CType(outFields, IClone).Clone, IFieldsEdit)

                                Dim addFields As IFields = Nothing

                                ' The file name selects the field set. "points" adds point fields.
                                ' "polylines", or the loaded resource text, adds polyline fields.
                                ' Any other name is rejected.
                                If respectiveFieldName = "points" Then
                                    addFields = FieldHelper.gaddFieldsToPoints(CType(tempfields, IFields), Nothing)
                                ElseIf respectiveFieldName = "polylines" Or respectiveFieldName = ResourceLoader.GetString(62112) Then
                                    Dim bSolidSelection As Boolean = True

                                    ' Rejects the name only when CheckFieldsBoolean returns True
                                    ' and reports bSolidSelection as False. If it returns False,
                                    ' the polyline fields are still added.
                                    If FieldHelper.CheckFieldsBoolean(sgeändert, bSolidSelection) Then
                                        If Not bSolidSelection Then
                                            gpMessages.ReplaceError(I, 2, paramvar.DisplayName & " : " & ETBufferstrings.bnichtETneuerStandarddatensatz)
                                            Exit For
                                        End If
                                    End If
                                    addFields = FieldHelper.gaddFieldsToPolylines(CType(tempfields, IFields))
                                Else
                                    ' Any other name gets the same error as a failed field check,
                                    ' attached to the output parameter, and the loop ends.
                                    gpMessages.ReplaceError(I, 2, paramvar.DisplayName & " : " & ETBufferstrings.bnichtETneuerStandarddatensatz)
                                    Exit For
                                End If

                                ' If the helper returns Nothing, the output keeps the cloned input
                                ' fields unchanged.
                                If Not addFields Is Nothing Then tempfields = CType(addFields, IFieldsEdit)

                                Dim copy = CType(m_inPoint, IClone).Clone
                                Dim defcOut As IGPValue = CType(copy, IGPValue)

                                Dim defC = CType(defcOut, IDEFeatureClass)
                                ' The output is always a point class, whichever field set was
                                ' added.
                                defC.ShapeType = esriGeometryType.esriGeometryPoint

                                Dim out As IDETable = CType(defC, IDETable)
                                out.Fields = tempfields
                                defcOut = CType(out, IGPValue)

                                ' Writes into pvector, which is paramvalues element 2, replacing
                                ' the output value the caller passed in.
                                m_Utilities.PackGPValue(defcOut, pvector)

                            End If
                        End If
                    End If

                Next

                workMessages = gpMessages
            Catch ex As Exception
                ' Err.Description holds the caught exception's message. It is added as a new
                ' error, and the per-parameter messages stay as they were.
                gpMessages.AddError(2, "Variable mit Fehler ist: " & Err.Description & ". Das Tool wurde nicht ausgeführt" & Chr(13) & "Fehler in Subroutine: Validate")
                workMessages = gpMessages
            End Try
            Return workMessages
        End Function

        Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim outPutFeat As IFeatureClass = Nothing
            Dim bresult As Boolean
            'Objekte für die Punktdatei
            Dim inPutFeat0 As IFeatureClass = Nothing, inPutFeat1 As IFeatureClass = Nothing
            Dim bConsoleOpen As Boolean = False

            Try

                ' A local m_ParamInfo holds this run's parameter values; the field keeps the
                ' definitions that Validate builds.
                Dim m_ParamInfo As IArray = paramvalues
                Dim paramvar As IGPParameter = m_ParamInfo.Element(0)
                m_inPoint = paramvar.Value

                ' A value may arrive wrapped as a variable, as in a model. Unpacking gives the
                ' real layer before decoding. The same pattern repeats for each parameter.
                If TypeOf m_inPoint Is IGPVariable Then m_inPoint = m_Utilities.UnpackGPValue(m_inPoint)
                m_Utilities.DecodeFeatureLayer(m_inPoint, inPutFeat0, Nothing)

                'Originalflächeninfo
                paramvar = m_ParamInfo.Element(1)
                m_inPoint = paramvar.Value
                If TypeOf m_inPoint Is IGPVariable Then m_inPoint = m_Utilities.UnpackGPValue(m_inPoint)
                m_Utilities.DecodeFeatureLayer(m_inPoint, inPutFeat1, Nothing)

                'Vorhandener Punkt-Layer
                paramvar = m_ParamInfo.Element(2)
                m_inPoint = paramvar.Value
                If TypeOf m_inPoint Is IGPVariable Then m_inPoint = m_Utilities.UnpackGPValue(m_inPoint)

                ' The output path as text is used both in the user messages and as the target
                ' passed to the builder.
                Dim inPutAddPointFC As String = m_inPoint.GetAsText

                Dim pEnv3 As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

                ' An existing output is deleted only when the environment allows overwriting.
                ' Otherwise the run stops with an error before any work is done. The deletion
                ' happens after the extension checks below, so a run that stops there keeps the
                ' previous output.
                Dim pOutVal As IGPValue = Nothing
                ' An existing output is either kept for later deletion, when overwriting is
                ' allowed, or stops the run with an error before any work is done.
                If m_Utilities.Exists(m_inPoint) = True Then
                    If pEnv3.OverwriteOutput = True Then
                        pOutVal = m_inPoint
                    Else
                        message.AddError(2, inPutAddPointFC & ": Layer existiert bereits! Bitte Namen ändern!")
                        Exit Sub
                    End If
                End If

                ' The run continues only when this sum over LookupTables.Offsets equals 10.
                ' Otherwise a native error message is shown and nothing is built or deleted.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    bresult = NativeMethods.gsErrorMessage(" Extensions")
                    Exit Sub
                End If

                ' Checks out the extension returned by KeyTable.gestExtensionSpatialAnalyst. If
                ' checkout fails, the run stops the same way as the check above.
                If KeyTable.gsetCheckoutExtensions(KeyTable.gestExtensionSpatialAnalyst()) = False Then
                    bresult = NativeMethods.gsErrorMessage(" Extensions")
                    Exit Sub
                End If

                ' Deletion comes only after both checks pass, so a run that stops early keeps the
                ' previous output.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(inPutAddPointFC & ": Layer wird neu erstellt!")
                    m_Utilities.Delete(pOutVal)
                End If

                'test layer
                '*****************************
                Dim displayName = Me.IGPFunction_DisplayName
                ' Suffix for the failure message, e.g. the display name followed by " erzeugen".
                Dim outPutFeatName As String = " erzeugen"
                Dim consoleret = DialogHelper.gbGP_Console_WriteLine(mETBufferString.PointIntersectionOutFeaturesString, displayName, True)
                ' From here on the console counts as open, so the Catch block writes the closing
                ' console line only when this point was reached.
                bConsoleOpen = True

                'Layerabfrage...
                outPutFeat = OutputBuilder.gp_aETFeature_Erzeugen(inPutFeat0, inPutFeat1, inPutAddPointFC, 0)

                ' A Nothing result is the only failure signal from the builder. It produces an
                ' error message plus a failure note in the console.
                If outPutFeat Is Nothing Then
                    message.AddError(2, "Ausgabe " & displayName & outPutFeatName)
                    consoleret = DialogHelper.gbGP_Console_WriteLine(vbCrLf & "Vorgang fehlerhaft abgebrochen. Siehe Ergebnis." & vbCrLf, displayName, True)
                    consoleret = DialogHelper.gbGP_Console_WriteLine(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                End If

                'Letzte Ausgabe
                '*****************************
                consoleret = DialogHelper.gbGP_Console_WriteLine(vbCrLf & "Vorgang erfolgreich abgeschlossen. Siehe Ergebnis." & vbCrLf, displayName, True)
                ' The same resource line closes the console output on the success path, the
                ' failure path and in the Catch block.
                DialogHelper.gbGP_Console_WriteLine(ResourceLoader.GetString(54036), "", False)

            Catch ex As Exception
                ' Any exception during the run becomes an error prefixed with the parameter error
                ' text, followed by Err.Description.
                message.AddError(2, mETBufferString.ParameterError & " " & Err.Description)
                If bConsoleOpen Then DialogHelper.gbGP_Console_WriteLine(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub

#End Region

    End Class
End Namespace
