' Defines a geoprocessing tool that takes a point feature layer, an output feature class path, a
' minimum distance and a planar or geodesic choice, and writes a dispersed copy of the points
' through OutputBuilder.DisperseFC. ParameterInfo builds four parameters in a fixed order: input
' layer, output class, distance, method. Validate and Execute read values by those positions, so
' that order binds all three. Validate checks values and derives the output schema from the
' input's fields plus DISTANCE, IN_OID, NEAR_OID and NEAR_RANK. Execute unpacks each value,
' handles an existing output, runs licence checks and writes progress entries around the
' dispersal.
Imports System
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' Holds state between framework calls: m_ParameterInfo lasts from the first Validate, and m_Value
''' is overwritten each time Execute reads a parameter.
''' </summary>
Public Class LORBEVANDispersePoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction,IGPToolBackground
    Private m_Value As ESRI.ArcGIS.Geodatabase.IGPValue
    Private m_ParameterInfo As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Created once per instance and shared by Validate and Execute for unpacking, packing,
    ''' existence checks and deleting outputs.
    ''' </summary>
    Private m_GPUtilities As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New GPUtilities

    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards assignments, so every read reports whatever
            ' NativeMethods.IsBackgroundEnabled returns at that moment.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(value As Boolean)
        End Set
    End Property
    
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return GPFunctionNames.DisperseFeatureClass
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim functionIndex As Integer = 88
            ' The name object comes from NameFactory by a fixed index, not from this class's Name
            ' property.
            Return CType(NameFactory.GetFunctionName(functionIndex), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1043
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is expected beside the assembly, in the folder that
            ' My.Application.Info.DirectoryPath reports.
            Return My.Application.Info.DirectoryPath + "\tools.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            ' The metadata file name is the tool name plus ".xml", so renaming the tool also
            ' renames the metadata file it looks for.
            Return Constants.const_DispersePoints_CLS & ".xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return Constants.const_DispersePoints_CLS
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing depends only on KeyTable.CheckExtension; a False result marks the tool as
        ' unlicensed in the framework.
        Return KeyTable.CheckExtension()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Every read builds a new array with new parameter objects, which is why Validate
            ' keeps the first result instead of reading this again.
            Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array()
            Try
                Dim param As IGPParameterEdit
                param = New GPParameter
                Dim featclass As IGPFeatureClassDomain
                featclass = New GPFeatureClassDomain
                ' Restricting the domain to point geometry makes the framework reject line or
                ' polygon layers as input.
                featclass.AddType(esriGeometryType.esriGeometryPoint)
                param.DataType = New GPFeatureLayerType
                param.Domain = featclass
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = My.Resources.ParamDispersePointsFC
                param.Name = Constants.const_par_inpointfc_par
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)
                ' Parameter 1 is the output class; Validate replaces its value with one that
                ' carries the derived point schema.
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = My.Resources.ParamOutputPoints_DerivedOutputPoints
                param.Enabled = True
                param.Name = Constants.const_par_outpointfc_par
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)
                param = New GPParameter
                ' The distance has no domain here; Validate rejects negative values, and zero is
                ' allowed.
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = My.Resources.ArcObjects_MinimumDistance
                param.Enabled = True
                param.Name = Constants.const_par_mindist_par
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = My.Resources.ArcObjects_DistanceMethod
                param.Enabled = True
                param.Name = Constants.const_par_distmethod_par
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Dim domain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain
                ' Each method's code equals its display text, and Execute matches the chosen text
                ' against the same resource strings.
                domain = New GPCodedValueDomain
                domain.AddStringCode(My.Resources.ArcObjectsPlanar, My.Resources.ArcObjectsPlanar)
                domain.AddStringCode(My.Resources.ArcObjectsGeodesic, My.Resources.ArcObjectsGeodesic)
                param.Domain = domain
                [paramArray].Add(param)

                Return [paramArray]
            Catch
                ' Any failure yields Nothing rather than a partial array; Validate then throws on
                ' m_ParameterInfo.Count and reports it through its Catch.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' m_ParameterInfo is cached on the first call. Execute reads runtime values from a local array,
    ''' so Validate calls after that still use the definitions as the schema. Index i of paramvalues
    ''' must match index i of m_ParameterInfo.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim returnMessages As IGPMessages = New GPMessages()
        Try
            NativeMethods.expirationDate()
            ' Parameter definitions are built once and reused as the schema for every later
            ' validation.
            If m_ParameterInfo Is Nothing Then m_ParameterInfo = Me.IGPFunction_ParameterInfo
            ' InternalValidate returns messages in parameter order, which lets GetMessage(i) and
            ' ReplaceError(i, ...) below address parameter i.
            returnMessages = m_GPUtilities.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)
            For i = 0 To (m_ParameterInfo.Count - 1)
                Dim param As IGPParameter = m_ParameterInfo.Element(i)
                Dim gpVal As IGPParameter = paramvalues.Element(i)
                Dim value As IGPValue = m_GPUtilities.UnpackGPValue(gpVal)
                Dim returnMessage As IGPMessage = returnMessages.GetMessage(i)
                ' Empty values get no checks here; required-value errors are left to
                ' InternalValidate.
                If Not value.IsEmpty Then
                    If i = 0 Then  'point feature class to be dispersed
                        If m_GPUtilities.Exists(value) Then
                            Dim value3 As String = value.GetAsText 'system.string
                            If value3.Contains(";") Then value3 = PathNormalizer.MakeValueArrayFromString(value3)
                        End If
                    ElseIf i = 1 Then
                        Dim value3 As String = value.GetAsText
                        If value3.Contains(";") Then value3 = PathNormalizer.MakeValueArrayFromString(value3)
                        ' PathFeatureclass turns the output path into a keyword. An empty result
                        ' derives no schema, "DisperseDist" adds disperse fields, and
                        ' "MinimumDist" or "MinimumKDist" adds distance fields. Any other keyword
                        ' is an error on this parameter.
                        Dim derivedFC As String = FieldHelper.PathFeatureclass(value3)
                        If derivedFC <> String.Empty Then
                            Dim nParam As IGPParameter
                            nParam = CType(paramvalues.Element(0), IGPParameter)
                            Dim inputValue As IGPValue = m_GPUtilities.UnpackGPValue(nParam)
                            ' The schema is taken from parameter 0, not from the output. If the
                            ' input can't be decoded, the loop ends, so the distance check on
                            ' parameter 2 is skipped for this pass.
                            Dim outputDET As IDETable = m_GPUtilities.DecodeDETable(inputValue)
                            If outputDET Is Nothing Then Exit For
                            Dim outfc As IDEFeatureClass = outputDET
                            Dim outfields As IFieldsEdit = outputDET.Fields
                            Dim clone As IClone = outfields
                            ' Cloning keeps the fields added below from changing the input's own
                            ' field description.
                            Dim derivedFields As IFieldsEdit = clone.Clone
                            Dim afields As IFields = Nothing
                            If derivedFC = "DisperseDist" Then 
                                afields = FieldHelper.AddDisperseFields(CType(derivedFields, IFields), Nothing)
                            Else
                                If derivedFC = "MinimumDist" Or derivedFC = "MinimumKDist" Then 
                                    Dim hdMinimumDist As Boolean = True
                                    ' Whatever the outcome, bad arguments end the loop, but the
                                    ' error is added only if hdMinimumDist is False after the
                                    ' call.
                                    Dim hasCorrectArgs As Boolean = FieldHelper.DecodeDistFields(value3, hdMinimumDist)
                                    If Not hasCorrectArgs Then
                                        If Not hdMinimumDist Then returnMessages.ReplaceError(i, 2, param.DisplayName & " " & My.Resources.r121349)
                                        Exit For
                                    End If
                                    afields = FieldHelper.AddFields(CType(derivedFields, IFields))
                                Else
                                    returnMessages.ReplaceError(i, 2, param.DisplayName & My.Resources.r121346)
                                    Exit For 'exit due to param error
                                End If
                            End If
                            ' If the helper returns Nothing, the plain clone of the input fields
                            ' is kept.
                            If Not afields Is Nothing Then derivedFields = afields
                            ' Each of the four join fields is added only when FindField returns
                            ' -1. An input that already has IN_OID gets only DISTANCE, NEAR_OID
                            ' and NEAR_RANK, and repeat validations add no duplicates.
                            Dim derivedIndex As Long = derivedFields.FindField("DISTANCE")
                            If derivedIndex = -1 Then
                                Dim fieldD As IFieldEdit = New Field
                                fieldD.Name = "DISTANCE"
                                fieldD.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                derivedFields.AddField(fieldD)
                            End If
                            'make sure these fields exist for the derived join
                            derivedIndex = derivedFields.FindField("IN_OID")
                            If derivedIndex = -1 Then
                                Dim fieldI As IFieldEdit = New Field
                                fieldI.Name = "IN_OID"
                                fieldI.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                derivedFields.AddField(fieldI)
                            End If
                            derivedIndex = derivedFields.FindField("NEAR_OID")
                            If derivedIndex = -1 Then
                                Dim fieldN As IFieldEdit = New Field
                                fieldN.Name = "NEAR_OID"
                                fieldN.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                derivedFields.AddField(fieldN)
                            End If
                            derivedIndex = derivedFields.FindField("NEAR_RANK")
                            If derivedIndex = -1 Then
                                Dim fieldR As IFieldEdit = New Field
                                fieldR.Name = "NEAR_RANK"
                                fieldR.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                derivedFields.AddField(fieldR)
                            End If
                            ' The output's own value is cloned, forced to point shape and given
                            ' the derived fields, then packed back into parameter 1. Later tools
                            ' in a model can then see the schema before the tool runs.
                            Dim cloneable As IClone = CType(value, IClone)
                            Dim gpValue As IGPValue = CType(cloneable.Clone, IGPValue)
                            Dim fc As IDEFeatureClass = CType(gpValue, IDEFeatureClass)
                            fc.ShapeType = esriGeometryType.esriGeometryPoint
                            outputDET = fc
                            outputDET.Fields = derivedFields
                            gpValue = outputDET
                            m_GPUtilities.PackGPValue(gpValue, gpVal)
                        End If
                    ElseIf i = 2 Then
                        ' A value of -5 gets an error and 0 passes. Text that CDbl can't parse
                        ' throws and ends in the generic error below.
                        If CDbl(value.GetAsText) < 0 Then returnMessages.ReplaceError(i, 2, param.DisplayName & My.Resources.r121427)
                    End If
                End If
            Next
            Return returnMessages
        Catch
            ' Any exception becomes a single error that wraps Err.Description between two resource
            ' strings, added to the messages gathered so far.
            returnMessages.AddError(2, My.Resources.r121193 & Err.Description & My.Resources.r121267)
            Return returnMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Filled in by DecodeFeatureLayer and passed to DisperseFC as the source points.
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' Set once the start entry is written to the progress file, so the Catch writes the
        ' closing entry only when one is open.
        Dim bProgressOpen As Boolean = False
        Try
            ' Execute reads the runtime values from a local array; the cached parameter info stays.
            Dim m_ParameterInfo As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim param As IGPParameter 'ESRI.ArcGIS.Geoprocessing.IGPParameter
            param = m_ParameterInfo.Element(0)
            m_Value = param.Value
            ' Values can arrive as model variables; unpacking yields the underlying value before
            ' its text is read.
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            Dim pFeatureLayer As IGPValue = m_Value
            m_GPUtilities.DecodeFeatureLayer(pFeatureLayer, pFeatureClass, Nothing)
            param = m_ParameterInfo.Element(1)
            m_Value = param.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            ' The output path text is taken before the existence check and used both in messages
            ' and as DisperseFC's target.
            Dim outpointfc As String = m_Value.GetAsText
            Dim environmentMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is remembered for deletion when overwrite is on. With overwrite
            ' off, the method stops with an error before any work.
            If m_GPUtilities.Exists(m_Value) Then
                If environmentMgr.OverwriteOutput Then
                    pOutVal = m_Value
                Else
                    message.AddError(2, outpointfc & My.Resources.r121535)
                    Return
                End If
            End If
            param = m_ParameterInfo.Element(2)
            m_Value = param.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            ' The distance goes through the same CDbl text parse as in Validate; a parse failure
            ' ends in the Catch.
            Dim mindist As Double = CDbl(m_Value.GetAsText)
            param = m_ParameterInfo.Element(3)
            m_Value = param.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            Dim distmethod As String = m_Value.GetAsText
            Dim planar As Boolean
            ' Both the input text and the resource strings are lowercased before comparing. The
            ' flag is True for the geodesic method, as DisperseFC takes it. Text that matches
            ' neither resource leaves planar False.
            If LCase(distmethod) = LCase(My.Resources.ArcObjectsPlanar) Then planar = False Else If LCase(distmethod) = LCase(My.Resources.ArcObjectsGeodesic) Then planar = True Else planar = False
            ' Execution stops with no message unless this sum of LookupTables.Offsets entries
            ' equals 10.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
                Return
            End If
            If Not KeyTable.licFound(KeyTable.getEncryptedLine()) Then
                ' Without a licence match, the tool continues only if the message box call returns
                ' True; otherwise it stops silently.
                If Not NativeMethods.displayMessageBox(UnlicensedMessage()) Then Return
            End If

            ' The old output is deleted only after every check has passed, so a stop above leaves
            ' it untouched.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outpointfc & My.Resources.r121472)
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim sProcessDescription As String = My.Resources.r121595
            Dim strMetaDescrption As String = Me.IGPFunction_DisplayName
            Dim bSuppressMsg As Boolean = True 'function will write a message to the process dialog
            ' Writes the start entry, with the display name as the description.
            DialogHelper.writeToProgressFile(My.Resources.r121639, strMetaDescrption, bSuppressMsg)
            bProgressOpen = True
            ' DisperseFC signals failure by returning Nothing rather than throwing.
            Dim outFC As IFeatureClass = OutputBuilder.DisperseFC(pFeatureClass, outpointfc, mindist, planar)
            ' On failure, the error and two progress entries are written, the last with
            ' suppression off. The same closing resource ends the success and Catch paths, so
            ' every path after the start entry closes the progress file.
            If outFC Is Nothing Then
                message.AddError(2, My.Resources.r121666 & strMetaDescrption & " " & sProcessDescription)
                bSuppressMsg = True
                DialogHelper.writeToProgressFile(My.Resources.r121675, " ", bSuppressMsg)
                bSuppressMsg = False
                DialogHelper.writeToProgressFile(My.Resources.r121693, "", bSuppressMsg)
                Return
            End If
            bSuppressMsg = True
            DialogHelper.writeToProgressFile(My.Resources.r121705, strMetaDescrption, bSuppressMsg)
            bSuppressMsg = False
            DialogHelper.writeToProgressFile(My.Resources.r121693, "", bSuppressMsg)
        Catch
            ' Any exception, including one raised by DisperseFC, is reported as a single error
            ' carrying Err.Description.
            message.AddError(2, My.Resources.r121700 & Err.Description)
            If bProgressOpen Then DialogHelper.writeToProgressFile(My.Resources.r121693, "", False)
        End Try
    End Sub
End Class
End Namespace
