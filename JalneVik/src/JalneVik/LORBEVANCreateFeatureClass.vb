' Implements a geoprocessing tool that creates an empty feature class of a chosen geometry type.
' ParameterInfo defines five parameters in a fixed order: geometry type, output feature class, an
' optional spatial reference, and optional M and Z flags. Validate and Execute both read
' paramvalues by those indexes. Validate caches the definitions on first use, runs the standard
' checks, and then gives the output value a shape type and two fields so its schema is known
' before running. Execute unpacks each value and checks overwrite and licensing; only after those
' checks does it delete an existing output and call FieldHelper.CreateFeatureClass, while driving
' a progress dialog.
Imports App

Namespace JalneVik
Public Class LORBEVANCreateFeatureClass
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch slot reused by both Validate and Execute for each unpacked parameter value in turn,
    ''' so it holds only the last value read and carries no meaning between calls.
    ''' </summary>
    Private inputParameter As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, filled from ParameterInfo on the first Validate call and reused on
    ''' every later call.
    ''' </summary>
    Private parameters As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Helper used for unpacking, packing, validating, existence checks and deletion of
    ''' geoprocessing values.
    ''' </summary>
    Private m_gpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

#Region "IGPToolBackground Members"

    ''' <summary>
    ''' The setter discards any assigned value, so reading always returns the answer from
    ''' NativeMethods.AllowBackgroundProcessing.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.AllowBackgroundProcessing()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Create Feature Class"
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name comes from NameFactory by numeric key and is cast to IName for the
            ' framework.
            Return CType(NameFactory.GetFunctionName(127), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1089
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource string are joined directly with no
            ' separator inserted, so any separator must come from the resource text.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(158413)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_CreateFeatureClass"
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing supplies no custom dialog class.
    ''' </summary>
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Whether the tool counts as licensed rests entirely on KeyTable.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        Return KeyTable.IsLicensed()

    End Function

    ''' <summary>
    ''' The order of Add calls fixes each parameter's index, and Validate and Execute read
    ''' Element(0) through Element(4) by position, so reordering here breaks both.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                '0 - Geometry Type
                Dim geometryTypeParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                geometryTypeParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                geometryTypeParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                geometryTypeParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                geometryTypeParam.DisplayName = "Geometry Type"
                geometryTypeParam.Enabled = True
                geometryTypeParam.Name = "GeometryType"
                geometryTypeParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                ' Code and display name are the same four strings, and both the shape-type mapping
                ' in Validate and the check in Execute compare against exactly these texts.
                Dim cvdGeometryType As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                cvdGeometryType.AddStringCode("POINT", "POINT")
                cvdGeometryType.AddStringCode("POLYLINE", "POLYLINE")
                cvdGeometryType.AddStringCode("POLYGON", "POLYGON")
                cvdGeometryType.AddStringCode("MULTIPOINT", "MULTIPOINT")
                geometryTypeParam.Domain = cvdGeometryType

                parameterArray.Add(geometryTypeParam)

                '1 - Output Feature Class
                Dim fcParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' An output parameter holding a DEFeatureClass value lets Validate clone that
                ' value and attach a shape type and fields to it.
                fcParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                fcParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                fcParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                fcParam.DisplayName = "Output Feature Class"
                fcParam.Enabled = True
                fcParam.Name = "OutFeatureClass"
                fcParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                parameterArray.Add(fcParam)

                '2 - Spatial Reference
                Dim srParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                srParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceType
                srParam.Value = New ESRI.ArcGIS.Geoprocessing.GPSpatialReference
                srParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                srParam.DisplayName = "Spatial Reference"
                srParam.Enabled = True
                srParam.Name = "SpatialReference"
                ' Optional, so it may arrive empty; Execute then uses an unknown coordinate
                ' system.
                srParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameterArray.Add(srParam)

                '3 - add M Values
                Dim addMParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Execute casts this value to IGPBoolean, so the data type and value must stay
                ' boolean.
                addMParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                addMParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                addMParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                addMParam.DisplayName = "Add M Values"
                addMParam.Enabled = True
                addMParam.Name = "AddM"
                addMParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameterArray.Add(addMParam)

                '4 - add Z Values
                Dim addZParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                addZParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                addZParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                addZParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                addZParam.DisplayName = "Add Z Values"
                addZParam.Enabled = True
                addZParam.Name = "AddZ"
                addZParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameterArray.Add(addZParam)

                Return parameterArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard validation, then, for a non-empty output feature class that
    ''' resolves to a geodatabase path, packs back a cloned output value that carries the selected
    ''' shape type plus PointID and Label fields. Errors from any step are caught and returned as
    ''' one error message.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim msgs As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages

        Try

            '*********************************************************************
            ' Check to make sure we have an AO license before setting properties
            '*********************************************************************
            NativeMethods.CheckAOLicense()

            ' Cache the definitions once; later calls reuse the same array.
            If parameters Is Nothing Then
                parameters = Me.ParameterInfo
            End If

            ' These standard messages are what gets returned; the loop below changes only the
            ' output parameter's value, not the messages.
            msgs = Me.m_gpUtilities.InternalValidate(parameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            Dim outputFDS As String = vbNullString
            Dim geometryType As String = vbNullString

            '0 - geometry type
            '1 - output fc
            '2 - spatial reference

            For i = 0 To parameters.Count - 1
                ' Definitions and values are paired by index, so paramvalues must follow the
                ' ParameterInfo order.
                Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameter = parameters.Element(i)
                Dim value As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(value)

                Dim pMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = msgs.GetMessage(i)

                ' Empty values are skipped, so an unset output feature class leaves the geometry
                ' type unread and nothing is packed.
                If Not Me.inputParameter.IsEmpty() Then

                    Select Case i
                        Case 0 'geometry type
                        Case 1 'output feature class
                            ' If the text contains the resource string, it is normalized before
                            ' the geodatabase path is extracted.
                            outputFDS = Me.inputParameter.GetAsText()
                            If outputFDS.Contains(ResourceLoader.GetString(53818)) Then
                                outputFDS = PathNormalizer.Normalize(outputFDS)
                            End If
                            Dim featureDatasetName As String = FieldHelper.GetGDBPath(outputFDS)

                            ' An empty result from GetGDBPath means no schema is attached and the
                            ' value stays as entered.
                            If Not featureDatasetName = String.Empty Then
                                Dim pFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields
                                ' pFields is freshly created and empty, so FindField returns -1
                                ' and the PointID field, typed as the object ID, is added.
                                Dim fieldLocation As Long = pFields.FindField("PointID")
                                If fieldLocation = -1 Then
                                    Dim pFLD As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    pFLD.Name = "PointID"
                                    pFLD.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
                                    pFields.AddField(pFLD)
                                End If

                                ' Label is added the same way as an integer field.
                                fieldLocation = pFields.FindField("Label")
                                If fieldLocation = -1 Then
                                    Dim pFLD As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    pFLD.Name = "Label"
                                    pFLD.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                    pFields.AddField(pFLD)
                                End If

                                ' The schema is set on a clone of the unpacked value, and the
                                ' clone is what gets packed back into the parameter.
                                Dim pClone As ESRI.ArcGIS.esriSystem.IClone = Me.inputParameter
                                Dim pUnpackedValue As ESRI.ArcGIS.Geodatabase.IGPValue = pClone.Clone
                                Dim outputTable As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pUnpackedValue

                                Dim pgpValue2 As ESRI.ArcGIS.Geodatabase.IGPValue
                                Dim param2 As ESRI.ArcGIS.Geoprocessing.IGPParameter

                                ' Index 0 holds the geometry type, so its current text decides the
                                ' shape type even though the loop is at the output parameter.
                                param2 = paramvalues.Element(0)
                                pgpValue2 = Me.m_gpUtilities.UnpackGPValue(param2)
                                geometryType = pgpValue2.GetAsText

                                ' Each domain code maps to the matching esriGeometryType; any
                                ' other text leaves ShapeType as the clone already had it.
                                If geometryType = "POINT" Then
                                    outputTable.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                ElseIf geometryType = "POLYLINE" Then
                                    outputTable.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                                ElseIf geometryType = "POLYGON" Then
                                    outputTable.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                                ElseIf geometryType = "MULTIPOINT" Then
                                    outputTable.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                                End If

                                ' The same cloned object is viewed through IDETable so the new
                                ' field list can be assigned to it.
                                Dim pDETable As ESRI.ArcGIS.Geodatabase.IDETable = outputTable
                                pDETable.Fields = pFields
                                pUnpackedValue = pDETable
                                ' Writes the edited clone into the value object taken from
                                ' paramvalues, so the caller sees the schema.
                                Me.m_gpUtilities.PackGPValue(pUnpackedValue, value)
                            End If

                        Case 2 'coordinate system
                        Case 3 'boolean m value
                        Case 4 'boolean Z value
                    End Select
                End If
            Next

            Return msgs
        Catch ex As Exception
            ' Err.Description carries the text of the caught exception into the message.
            msgs.AddError(2, "An unknown error has occured. " & Err.Description & " " & vbCrLf)
            Return msgs
        End Try

    End Function

    ''' <summary>
    ''' Reads the five values by index, rejects bad geometry or an existing output without
    ''' overwrite, resolves the spatial reference and M and Z flags, passes the licensing checks,
    ''' and then creates the feature class. Every problem is reported through message rather than
    ''' thrown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pOutCS As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
        Dim progressShown As Boolean = False

        Try
            'Get the parameters from the dialog and set the script tool input parameters
            Dim parameters As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
            ' Get first parameter which is a geometry type
            pParam = paramvalues.Element(0)
            ' A value may be a variable, so each parameter is unpacked to its underlying value
            ' before use.
            Me.inputParameter = pParam.Value
            Dim geometryType As String

            If TypeOf Me.inputParameter Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(Me.inputParameter)
            End If

            geometryType = Me.inputParameter.GetAsText

            ' Any text outside the four domain codes, an empty string included, stops the run with
            ' an error before anything else is read.
            If Not (geometryType = "POLYGON" Or geometryType = "POLYLINE" Or geometryType = "POINT" Or geometryType = "MULTIPOINT") Then
                message.AddError(2, "Invalid geometry type.")
                Exit Sub
            End If

            ' Get second parameter which is an output feature class
            pParam = paramvalues.Element(1)
            Me.inputParameter = pParam.Value
            If TypeOf Me.inputParameter Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(Me.inputParameter)
            End If
            Dim outputFC As String = Me.inputParameter.GetAsText

            Dim pGPSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr


            Dim pOutVal As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
            ' An existing output is remembered for deletion only when overwrite is on; otherwise
            ' the run ends with an error and the data is left alone.
            If m_gpUtilities.Exists(Me.inputParameter) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = Me.inputParameter
                Else
                    message.AddError(2, outputFC & " already exists so either delete it or enable overwrite.")
                    Exit Sub
                End If
            End If

            ' Get third parameter which is the Output Coordinate System (optional)
            pParam = paramvalues.Element(2)
            Me.inputParameter = pParam.Value
            If TypeOf Me.inputParameter Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(Me.inputParameter)
            End If

            ' An empty spatial reference becomes UnknownCoordinateSystem, so pOutCS is never
            ' Nothing when it reaches CreateFeatureClass.
            If Me.inputParameter.IsEmpty() Then
                pOutCS = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
            Else
                Dim pGPSpRef As ESRI.ArcGIS.Geoprocessing.IGPSpatialReference
                pGPSpRef = Me.inputParameter
                pOutCS = pGPSpRef.SpatialReference
            End If

            ' Get Fourth parameter which is an add m Values
            pParam = paramvalues.Element(3)
            Me.inputParameter = pParam.Value
            If TypeOf Me.inputParameter Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(Me.inputParameter)
            End If
            ' The cast throws if the value is not a GPBoolean, and the outer Catch then reports a
            ' generic error.
            Dim addMs As Boolean = CType(Me.inputParameter, ESRI.ArcGIS.Geoprocessing.IGPBoolean).Value

            ' Get Fifth parameter which is an add Z Values
            pParam = paramvalues.Element(4)
            Me.inputParameter = pParam.Value
            If TypeOf Me.inputParameter Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                Me.inputParameter = Me.m_gpUtilities.UnpackGPValue(Me.inputParameter)
            End If
            Dim addZs As Boolean = CType(Me.inputParameter, ESRI.ArcGIS.Geoprocessing.IGPBoolean).Value

            ' Unless this sum of three LookupTables.Offsets entries equals 10, a resource message
            ' is shown and the run stops before any output is deleted or created.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second gate: the key from KeyTable must validate, or the run ends the same way.
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion waits until every check above has passed, so a rejected run never removes
            ' the existing output.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFC & " already exists" & " deleting old version.")
                Me.m_gpUtilities.Delete(pOutVal)
            End If

            Dim outputTableName As String = ResourceLoader.GetString(155425)
            Dim outputFromFDS As String = DisplayName
            Dim outputFDS As String = ResourceLoader.GetString(155480)
            Dim bstartOperationFDS As Boolean = True

            ' progressShown records that the dialog was opened, so the Catch block issues the
            ' final ShowProgress call with False only in that case.
            DialogHelper.ShowProgress(outputFDS, outputFromFDS, bstartOperationFDS)
            progressShown = True

            Dim pOutFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' create the new featureclass
            pOutFClass = FieldHelper.CreateFeatureClass(outputFC, "PointID", geometryType, pOutCS, "Location", addMs, addZs, Nothing)

            ' A Nothing result is reported as an error using the display name and a resource
            ' string. Both branches finish with the same ShowProgress call with False after their
            ' own status text.
            If pOutFClass Is Nothing Then
                message.AddError(2, "Error creating new feature class: " & outputFromFDS & outputTableName)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021), outputFromFDS, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), outputFromFDS, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            End If
        Catch
            ' Any exception from unpacking, casting, deletion or creation ends up here with its
            ' description added as an error.
            message.AddError(2, "Generic Error: " & Err.Description)
            If progressShown Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            End If
        End Try
    End Sub

#End Region


End Class
End Namespace
