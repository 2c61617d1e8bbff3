' Implements a geoprocessing tool that creates a point feature class of random points placed
' inside input polygons. ParameterInfo declares six parameters in a fixed order, and both Validate
' and Execute read them by position. Validate caches those definitions in paraArray, checks the
' supplied values, and gives the output parameter a point schema built from the input's fields.
' Execute reads the values, rejects or schedules deletion of an existing output, checks licensing,
' and passes the settings to FeatureClassFactory.CreateRandomPoints while showing status text. The
' thisValue field is scratch space that each step in both methods overwrites.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports JalneVik
Imports App
Namespace JalneVik
Public Class LORBEVANRandomPointsInPolygons
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Holds only the most recently unpacked value; every branch of Validate and every step of
    ''' Execute overwrites it before reading it, so no state carries from one call to the next
    ''' through it.
    ''' </summary>
    Private thisValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled on the first Validate call and reused after that; Execute does
    ''' not read this field.
    ''' </summary>
    Private paraArray As IArray
    Private gpUtils As IGPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter below ignores assignments, so this value always comes from
            ' NativeMethods.RunInBackground.
            CanRunInBackground = NativeMethods.RunInBackground()
        End Get
        Set(ByVal value As Boolean)
            'do nothing
        End Set
    End Property
    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = ResourceLoader.GetString(61577)
        End Get
    End Property
    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            FullName = CType(NameFactory.GetToolName(93), IName)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            HelpContext = 1107
        End Get
    End Property
    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            HelpFile = My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = ResourceLoader.GetString(189725)
        End Get
    End Property
    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Name = ResourceLoader.GetString(5396)
        End Get
    End Property
    ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returns Nothing, so the tool names no dialog class of its own.
            DialogCLSID = Nothing
        End Get
    End Property
    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        'no renderer for output
        GetRenderer = Nothing
    End Function
    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.IsLicensed.
        IsLicensed = KeyTable.IsLicensed()
    End Function
    ''' <summary>
    ''' Builds a new array on every call. The order of additions is the contract used elsewhere: 0
    ''' polygons, 1 output points, 2 ID field, 3 point count, 4 minimum distance, 5 seed. Reordering
    ''' breaks the index checks in Validate and the Element(n) reads in Execute. Any exception while
    ''' building returns Nothing instead of a partial array.
    ''' </summary>
    ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim paraArray As IArray
            Dim outParam As IGPParameterEdit

            'setup parameters 
            Dim clsid As UID = New UIDClass
            Try
                ' This control class id is attached only to the ID field parameter further down.
                clsid.Value = "esriGeoprocessingUI.PointsInPolygonsControl"
                paraArray = New ESRI.ArcGIS.esriSystem.Array

                'input features as a feature layer or featureclass
                outParam = New GPParameterClass
                Dim pPlyDomain As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Limits the input to polygon feature classes or layers.
                pPlyDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                outParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                outParam.Domain = pPlyDomain
                outParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                outParam.DisplayName = ResourceLoader.GetString(153949)
                outParam.Name = "in_polygons"
                outParam.Enabled = True
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(outParam)

                'output points feature class 
                outParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output is a new feature class, so its value starts empty and Validate later
                ' fills in its schema.
                outParam.DataType = New DEFeatureClassType
                outParam.Value = New DEFeatureClass
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                outParam.DisplayName = ResourceLoader.GetString(154003)
                outParam.Enabled = True
                outParam.Name = "out_points"
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(outParam)

                'field for polygon identifier 
                outParam = New GPParameterClass
                outParam.DataType = New FieldType
                ' Only the four numeric field types are allowed in the dialog; Validate checks
                ' this again against the actual field.
                Dim pField As IGPFieldDomain = New GPFieldDomainClass
                pField.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pField.AddType(esriFieldType.esriFieldTypeInteger)
                pField.AddType(esriFieldType.esriFieldTypeSingle)
                pField.AddType(esriFieldType.esriFieldTypeDouble)
                outParam.Domain = pField
                outParam.Value = New Field
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                outParam.DisplayName = ResourceLoader.GetString(189788)
                outParam.Enabled = True
                ' Makes the field choices come from the schema of the in_polygons value.
                outParam.AddDependency("in_polygons")
                outParam.Name = "poly_id_field"
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                outParam.ControlCLSID = clsid
                paraArray.Add(outParam)

                'total number of random points 
                outParam = New GPParameterClass
                ' Declared as a double, but Execute converts it with CInt, which rounds half to
                ' even: 2.5 becomes 2 and 3.5 becomes 4.
                outParam.DataType = New GPDoubleType
                outParam.Value = New GPDouble
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                outParam.DisplayName = ResourceLoader.GetString(189866)
                outParam.Enabled = True
                outParam.Name = "number_of_points_or_field"
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                paraArray.Add(outParam)
                'minimum distance between random points 
                outParam = New GPParameterClass
                outParam.DataType = New GPDoubleType
                outParam.Value = New GPDouble
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                outParam.DisplayName = ResourceLoader.GetString(189960)
                outParam.Enabled = True
                outParam.Name = "minimum_separation_distance"
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                paraArray.Add(outParam)

                'seed value for random point generator
                outParam = New GPParameterClass
                outParam.DataType = New GPDoubleType
                outParam.Value = New GPDouble
                outParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                outParam.DisplayName = ResourceLoader.GetString(190080)
                outParam.Enabled = True
                outParam.Name = "random_point_seed"
                outParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                paraArray.Add(outParam)

                ParameterInfo = paraArray
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Lets the framework's standard validation run first, then adds checks for parameters 1, 2 and
    ''' 3 by index. Each message in the result lines up with a parameter index, so ReplaceError(idx,
    ''' ...) attaches an error to that parameter's entry. Any exception, including a failed license
    ''' check or non-numeric text in the count, ends the loop and adds a single general error.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Validate = New GPMessagesClass
        Try
            NativeMethods.CheckLicense()
            'Initialize the output parameters 
            Dim idx As Integer
            ' paraArray is built once here and kept; Execute reads the run's parameter values
            ' from its own local array.
            If paraArray Is Nothing Then
                paraArray = ParameterInfo
            End If
            'Have the utility object validate the all parameters 
            Validate = gpUtils.InternalValidate(paraArray, paramvalues, updateValues, True, envMgr)
            Dim param As IGPParameter
            Dim gpParam As IGPParameter
            Dim paramName As String
            Dim errIndex As IGPMessage
            For idx = 0 To paraArray.Count - 1
                param = paraArray.Element(idx)
                ' Assumes paramvalues has the same order and length as paraArray.
                gpParam = paramvalues.Element(idx)
                thisValue = gpUtils.UnpackGPValue(gpParam)
                errIndex = Validate.GetMessage(idx)
                ' Empty values are skipped, so optional parameters left blank get no extra checks
                ' here.
                If Not thisValue.IsEmpty Then
                    If idx = 0 Then
                        'this is the in_polygons
                        If gpUtils.Exists(thisValue) Then
                            paramName = thisValue.GetAsText
                            If paramName.Contains("\") Then paramName = PathNormalizer.GetBaseName(paramName)
                        End If
                    ElseIf idx = 1 Then
                        Dim outFCs As String
                        outFCs = thisValue.GetAsText
                        ' Only the base name is kept when a path is given. FieldHelper.GetPath
                        ' then decides which of three schema rules applies; an empty result skips
                        ' schema derivation for the output.
                        If outFCs.Contains("\") Then outFCs = PathNormalizer.GetBaseName(outFCs)

                        Dim dir As String
                        dir = FieldHelper.GetPath(outFCs)
                        If dir <> String.Empty Then
                            Dim clsParamValues As IGPParameter
                            Dim paramOutPolys As IGPValue
                            clsParamValues = paramvalues.Element(0)
                            paramOutPolys = gpUtils.UnpackGPValue(clsParamValues)
                            Dim ds As IDETable
                            ds = gpUtils.DecodeDETable(paramOutPolys)
                            ' Exit For ends the whole loop, so parameters 2 and 3 are not checked
                            ' when the input cannot be decoded.
                            If ds Is Nothing Then Exit For
                            Dim polyFC As IDEFeatureClass
                            polyFC = CType(ds, IDEFeatureClass)
                            Dim pFields, pFlds As IFieldsEdit
                            pFields = ds.Fields
                            Dim pClone As IClone

                            ' Works on a cloned field set so the added fields below never change
                            ' the input's own schema.
                            pClone = CType(pFields, IClone)
                            pFlds = pClone.Clone

                            Dim pNewFields As IFields = Nothing
                            ' One branch is chosen by comparing dir with three resource strings;
                            ' any other value marks the output parameter as an error and stops the
                            ' loop.
                            If dir = ResourceLoader.GetString(62093) Then
                                pNewFields = FieldHelper.ValidateFGDB(pFlds, Nothing)
                            ElseIf dir = ResourceLoader.GetString(66182) Or dir = ResourceLoader.GetString(62112) Then
                                Dim cls_name As Boolean
                                cls_name = True
                                Dim isClassType As Boolean
                                ' cls_name starts True. An error is raised only when
                                ' CheckClassType returns True and cls_name is False afterwards.
                                isClassType = FieldHelper.CheckClassType(outFCs, cls_name)
                                If isClassType Then
                                    If Not cls_name Then
                                        Validate.ReplaceError(idx, 2, param.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pNewFields = FieldHelper.ValidateDBF(pFlds)
                            Else
                                Validate.ReplaceError(idx, 2, param.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If
                            ' When the field validation helper returns Nothing, the unvalidated
                            ' clone is kept.
                            If Not pNewFields Is Nothing Then pFlds = pNewFields
                            Dim fldIndex As Long
                            ' Adds an integer field and two double fields, each only if no field
                            ' with that name already exists. An existing field with one of these
                            ' names keeps its own type.
                            fldIndex = pFlds.FindField(ResourceLoader.GetString(64580))
                            If fldIndex = -1 Then
                                Dim f As IFieldEdit = New FieldClass
                                f.Name = ResourceLoader.GetString(64580)
                                f.Type = esriFieldType.esriFieldTypeInteger
                                pFlds.AddField(f)
                            End If
                            fldIndex = pFlds.FindField(ResourceLoader.GetString(8131))
                            If fldIndex = -1 Then
                                Dim f As IFieldEdit = New FieldClass
                                f.Name = ResourceLoader.GetString(8131)
                                f.Type = esriFieldType.esriFieldTypeDouble
                                pFlds.AddField(f)
                            End If
                            fldIndex = pFlds.FindField(ResourceLoader.GetString(8140))
                            If fldIndex = -1 Then
                                Dim f As IFieldEdit = New FieldClass
                                f.Name = ResourceLoader.GetString(8140)
                                f.Type = esriFieldType.esriFieldTypeDouble
                                pFlds.AddField(f)
                            End If
                            ' The output value is cloned, set to point geometry, and given the
                            ' derived fields, then packed back into gpParam. The output parameter
                            ' then describes a point class whose fields are the input fields plus
                            ' the three added ones.
                            pClone = CType(thisValue, IClone)
                            Dim vOutClass As IGPValue
                            vOutClass = CType(pClone.Clone, IGPValue)
                            Dim outFC As IDEFeatureClass
                            outFC = CType(vOutClass, IDEFeatureClass)
                            outFC.ShapeType = esriGeometryType.esriGeometryPoint
                            ds = CType(outFC, IDETable)
                            ds.Fields = pFlds
                            vOutClass = CType(ds, IGPValue)
                            gpUtils.PackGPValue(vOutClass, gpParam)
                        End If
                    ElseIf idx = 2 Then
                        'this is the polygon ID field
                        Dim idFieldName As String
                        idFieldName = thisValue.GetAsText
                        'checking for the ID field and it's type 
                        'unpack the value of the first parameter to check if exists
                        Dim clsParamValue As IGPParameter
                        Dim paramInPolys As IGPValue
                        clsParamValue = paramvalues.Element(0)
                        paramInPolys = gpUtils.UnpackGPValue(clsParamValue)
                        ' The field check runs only when the input polygons exist; otherwise any
                        ' field name passes here.
                        If gpUtils.Exists(paramInPolys) Then
                            Dim polys As IDETable
                            polys = gpUtils.DecodeDETable(paramInPolys)
                            If polys Is Nothing Then Exit For
                            Dim index As Integer
                            index = polys.Fields.FindField(idFieldName)
                            If Not index = -1 Then
                                Dim idFld As IField
                                idFld = polys.Fields.Field(index)
                                ' Relies on the order of esriFieldType, where SmallInteger,
                                ' Integer, Single and Double take the first four values. For
                                ' example, a String field has a higher value and is rejected.
                                If idFld.Type > esriFieldType.esriFieldTypeDouble Then
                                    Validate.ReplaceError(idx, 2, param.Name & ResourceLoader.GetString(190166))
                                End If
                            Else
                                ' A name not found in the input is reported on this parameter.
                                Validate.ReplaceError(idx, 2, param.Name & ResourceLoader.GetString(55079))
                            End If
                        End If
                    ElseIf idx = 3 Then

                        'this is total number of random points to be generated
                        ' must be greater than or equal to zero
                        If CDbl(thisValue.GetAsText) < 0 Then
                            Validate.ReplaceError(idx, 2, param.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    End If
                End If
            Next
        Catch
            Validate.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ".")
        End Try
    End Function
    ''' <summary>
    ''' Reads the six values by position, unpacking variables into their values, then checks
    ''' overwrite, the required inputs and licensing before anything is deleted or created. The
    ''' order matters: the existing output is deleted only after every check has passed, so a failed
    ''' check leaves it in place. Errors go to message; exceptions are caught and reported, and
    ''' status text is cleared only if it was shown.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim bStatusShown As Boolean = False
        Try
            ' This local array shadows the cached field; the values for this run come only from
            ' paramvalues.
            Dim paraArray As IArray = paramvalues
            Dim param As IGPParameter
            param = paraArray.Element(0)
            thisValue = param.Value
            'get the in_polygons value    
            Dim pInFCDataset As IFeatureClass = Nothing
            Dim fcQueryFilter As IQueryFilter
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)
            ' Fills pInFCDataset through its ByRef argument; it remains Nothing if decoding fails.
            gpUtils.DecodeFeatureLayer(thisValue, pInFCDataset, fcQueryFilter)

            'get the out_points value 
            param = paraArray.Element(1)
            thisValue = param.Value
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)
            Dim outPointClass As String
            outPointClass = thisValue.GetAsText
            Dim gpSettings As IGeoProcessorSettings
            gpSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            If gpUtils.Exists(thisValue) Then
                ' With overwrite off, an existing output stops the run before any other parameter
                ' is read.
                If gpSettings.OverwriteOutput Then
                    ' An existing output is deleted before a new class with the same name is
                    ' created, once the checks below have passed.
                    pOutVal = thisValue
                Else
                    message.AddError(2, outPointClass + ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'get the field name parameter 
            param = paraArray.Element(2)
            thisValue = param.Value
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)
            Dim pPointIDFeildName As String
            pPointIDFeildName = ""
            ' Left as an empty string when no field is chosen, and that is what is passed to
            ' CreateRandomPoints.
            If Not thisValue.IsEmpty Then pPointIDFeildName = Trim(thisValue.GetAsText)

            'get the total number of random points to be generated
            param = paraArray.Element(3)
            thisValue = param.Value
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)
            Dim pNum As Integer
            ' Stays 0 when empty.
            If Not thisValue.IsEmpty Then pNum = CInt(thisValue.GetAsText)

            ' Needs either an ID field or a nonzero count. For example, no field and a count of
            ' 0.4 gives CInt 0, so the run stops with an error.
            If pPointIDFeildName = "" And pNum = 0 Then
                message.AddError(2, ResourceLoader.GetString(61628))
                Exit Sub
            End If

            'get the minimum distance between random points
            Dim pMinDistance As Double
            param = paraArray.Element(4)
            thisValue = param.Value
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)

            ' Defaults to 0 when left empty.
            If Not thisValue.IsEmpty Then pMinDistance = CDbl(thisValue.GetAsText)

            'get the seed value for random points generator
            Dim dblSeed As Double
            param = paraArray.Element(5)
            thisValue = param.Value
            If TypeOf thisValue Is IGPVariable Then thisValue = gpUtils.UnpackGPValue(thisValue)
            ' Defaults to 0 when left empty, and that value is passed on as the seed.
            If Not thisValue.IsEmpty Then dblSeed = CDbl(thisValue.GetAsText)

            ' When this check on the three table entries fails, the run stops through
            ' NativeMethods.CheckExtensions before the extension is checked out or any output is
            ' touched.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtensions(ResourceLoader.GetString(148))
                Exit Sub
            End If

            'Check out any necessary licenses 
            If Not KeyTable.CheckOutExtension(KeyTable.ExtensionCode()) Then
                Call NativeMethods.CheckExtensions(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' Set only when the output existed and overwrite was on; a warning is added and the
            ' old output is deleted just before the new one is created.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outPointClass + ResourceLoader.GetString(153542))
                gpUtils.Delete(pOutVal)
            End If
            Dim output_label As String
            Dim toolName As String
            Dim status_label As String
            Dim inclusion As Boolean
            output_label = ResourceLoader.GetString(155425)
            toolName = Me.DisplayName
            status_label = ResourceLoader.GetString(155480)
            inclusion = True
            Call DialogHelper.SetStatusText(status_label, toolName, inclusion)
            ' Tells the catch block that the status text has been set and must be cleared on
            ' failure.
            bStatusShown = True
            Dim outPointsData As IFeatureClass
            ' The count is passed in two argument positions, and the ID field name and seed are
            ' passed as named arguments. The polygon features come from the class decoded from
            ' parameter 0.
            outPointsData = FeatureClassFactory.CreateRandomPoints(pInFCDataset, outPointClass, "", pNum, pMinDistance, 0, pNum, output_label, sIdField:=pPointIDFeildName, vSeed:=dblSeed)

            ' A Nothing result counts as failure: an error naming the tool is added, the status
            ' text is updated, and then it is cleared.
            If outPointsData Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & output_label)
                Call DialogHelper.SetStatusText(ResourceLoader.GetString(54021), toolName, True)
                Call DialogHelper.SetStatusText(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                Call DialogHelper.SetStatusText(ResourceLoader.GetString(54127), toolName, True)
                Call DialogHelper.SetStatusText(ResourceLoader.GetString(54036), "", False)

            End If

        Catch
            ' Appends the exception's description to the error, and clears the status text only
            ' when it was set before the failure.
            message.AddError(2, ResourceLoader.GetString(186942) & Err.Description)
            If bStatusShown Then Call DialogHelper.SetStatusText(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
