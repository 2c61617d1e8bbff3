' Defines a geoprocessing tool that adds coordinate values to the features of a polyline layer.
' ParameterInfo builds six parameters in a fixed order: input layer, a unit value from 0 to 1, a
' content choice, a number from 0 to 8, a flag, and a derived output. Validate relies on that
' order. It reads positions 0 and 1 first and uses them to name the new fields when it reaches
' position 2, then packs the extended schema into position 5. Execute reads the same positions and
' passes them to LengthCalculator.ConvertPolylineToPointCoordinates, which works on the input
' feature class.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ET_SpecialTools1019
Imports App

Namespace JalneVik
''' <summary>
''' Validate and Execute both index the parameter array by position, so any parameter added or
''' reordered in ParameterInfo must be matched in both loops.
''' </summary>
Public Class LORBEVANPolylineCoordinates
    Implements IGPFunction, IGPToolBackground  'Objetos que deben implementarse para crear un geoproceso
    '###############################################################################################################
    '# CLASS: LORBEVANPolylineCoordinates
    '# Adds coordinates to polyline features
    '###############################################################################################################
    Private m_Value As IGPValue
    ''' <summary>
    ''' This holds the parameter definitions for Validate. Execute reads the runtime values from
    ''' its own local array.
    ''' </summary>
    Private m_ParamsArray As IArray
    ''' <summary>
    ''' A single helper instance serves every unpack, decode, validate and pack call on this tool.
    ''' </summary>
    Private m_GPUtilities As GPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The getter defers to NativeMethods, and the setter below discards any value
            ' assigned, so callers cannot change this setting.
            Return NativeMethods.GetCanRunInBackground()
        End Get
        Set(ByVal Value As Boolean)
            Exit Property
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinatesCapt
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            ' Add IName interface to metadata class.
            Return CType(NameFactory.ToolFullName(44), IName)
        End Get

    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1143
        End Get

    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The directory and the resource file name are joined with no separator, so the
            ' resource value must supply any needed path separator.
            Return My.Application.Info.DirectoryPath & JalneVik.Resources.StringsRes.HelpFileName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinatesMetadataFile
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinatesName
        End Get

    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing means no custom dialog class is supplied, so the geoprocessing
            ' framework shows its standard parameter dialog.
            Return Nothing
        End Get

    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool reports itself as licensed in every case, so license handling is left to later
        ' checks.
        Return True

    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' If building any parameter throws, the property returns Nothing rather than a partial
            ' array. Validate then fails when it reads Count and reports the error through its own
            ' catch block.
            Try

                Dim Out_Params As IArray = New ArrayClass
                'Polylines input
                Dim paramPolylines As IGPParameterEdit = New GPParameterClass
                Dim featureclassdomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Only polyline layers are accepted as input, so the tool dialog rejects point and
                ' polygon layers before Validate runs.
                featureclassdomain.AddType(esriGeometryType.esriGeometryPolyline)

                paramPolylines.DataType = New GPFeatureLayerType

                paramPolylines.Domain = featureclassdomain
                paramPolylines.Value = New GPFeatureLayer

                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.ET_GPBUFFER_InPolylines
                paramPolylines.Name = JalneVik.Resources.StringsRes.ET_GPBUFFER_InPolylines_par
                paramPolylines.Enabled = True
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The position added here is index 0, which Validate and Execute read as the input
                ' layer.
                Out_Params.Add(paramPolylines) 'paramPolylines
                ' Out position #0 - in_polyline

                'Length Unit
                paramPolylines = New GPParameterClass
                paramPolylines.DataType = New GPDoubleType
                paramPolylines.Value = New GPDouble
                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_LengthUnit_Esri
                paramPolylines.Enabled = True
                paramPolylines.Name = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_LengthUnit_Esri_par
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Add domain
                Dim Domain As IGPNumericDomain = New GPNumericDomain
                Domain.AllowEmpty = False
                Domain.LowLimit = 0
                Domain.LowLimitInclusive = True
                ' The value is limited to the closed range 0 to 1. Validate multiplies it by 100
                ' and rounds it, so field-name suffixes run from 0 to 100.
                Domain.SetHighLimit(True, 1)
                paramPolylines.Domain = CType(Domain, IGPDomain)
                Out_Params.Add(paramPolylines)
                ' Out position #1 LengthUnit_

                'Coordinate content 
                paramPolylines = New GPParameterClass
                paramPolylines.DataType = New GPStringType
                paramPolylines.Value = New GPString
                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_Content_Esri
                paramPolylines.Enabled = True
                paramPolylines.Name = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_Content_Esri_par
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' This depends on the input layer parameter, so the framework revalidates this
                ' choice whenever the layer changes.
                paramPolylines.AddDependency(JalneVik.Resources.StringsRes.ET_GPBUFFER_InPolylines_par)
                'add coded domains
                Dim codedValues As IGPCodedValueDomain = New GPCodedValueDomain()
                codedValues.AddStringCode(JalneVik.Resources.StringsRes.From1, JalneVik.Resources.StringsRes.From1)
                codedValues.AddStringCode(JalneVik.Resources.StringsRes.From2, JalneVik.Resources.StringsRes.From2)
                codedValues.AddStringCode(JalneVik.Resources.StringsRes.FromELevation, JalneVik.Resources.StringsRes.FromELevation)
                ' The empty code lets the choice be left blank. Validate and Execute both treat
                ' blank the same as From1.
                codedValues.AddStringCode("", "")
                paramPolylines.Domain = codedValues
                Out_Params.Add(paramPolylines)
                ' Out position #2 Content

                'Elevation raster input
                paramPolylines = New GPParameterClass
                paramPolylines.DataType = New GPDoubleType
                paramPolylines.Value = New GPDouble
                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_InputELevationRaster_Esri
                paramPolylines.Enabled = True
                paramPolylines.Name = JalneVik.Resources.StringsRes.LORBEVANPolylineCoordinates_InputELevationRaster_Esri_par
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Add domain
                Dim Domain2 As IGPNumericDomain = New GPNumericDomain
                ' Unlike the unit parameter, this one may be left empty. Execute substitutes 2
                ' when the text is blank.
                Domain2.AllowEmpty = True
                Domain2.LowLimit = 0
                Domain2.LowLimitInclusive = True
                ' Execute converts this value with CInt, so any fractional value in the 0 to 8
                ' range is rounded to an integer.
                Domain2.SetHighLimit(True, 8)
                paramPolylines.Domain = CType(Domain2, IGPDomain)
                Out_Params.Add(paramPolylines)
                ' Out position #3 InputELevationRaster_

                paramPolylines = New GPParameterClass
                paramPolylines.DataType = New GPBooleanType
                paramPolylines.Value = New GPBooleanClass
                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.Z10
                paramPolylines.Enabled = True
                paramPolylines.Name = JalneVik.Resources.StringsRes.Z11
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Position 4 is read by Execute as an IGPBoolean and passed on as the Z flag.
                Out_Params.Add(paramPolylines)
                ' Out position #4 Z_

                'Out feature class
                paramPolylines = New GPParameterClass
                paramPolylines.DataType = New GPFeatureLayerType
                paramPolylines.Value = New GPFeatureLayer
                paramPolylines.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paramPolylines.DisplayName = JalneVik.Resources.StringsRes.ET_GPBUFFER_OutLinesProp
                paramPolylines.Enabled = True
                paramPolylines.Name = JalneVik.Resources.StringsRes.ET_GPBUFFER_OutLinesProp_par
                ' The output is derived, so the user never types it in. Validate fills it at
                ' position 5 with a copy of the input that carries the extra fields.
                paramPolylines.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                Out_Params.Add(paramPolylines)

                Return Out_Params
            Catch
                Return Nothing
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Validate uses local variables that act as state across loop passes. pVariable is set at
    ''' index 0 and sTablename at index 1, and the output schema is built at index 2. Because of
    ''' this, the loop must visit the indices in ascending order.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessagesClass()
        Dim gpParameter As IGPParameter, pVariable As IGPValue = Nothing
        Dim tableParameter As IGPParameter, sTablename As String = String.Empty
        Dim pClone As IClone = Nothing, pOutput As IGPValue = Nothing, pTable As IDETable = Nothing

        Try
            NativeMethods.Initialize()
            ' The parameter definitions are built once and cached on the instance, so later
            ' Validate calls reuse them.
            If m_ParamsArray Is Nothing Then
                m_ParamsArray = IGPFunction_ParameterInfo
            End If
            ' The framework's standard checks run first, so gpMessages already holds one message
            ' per parameter before the custom handling below.
            gpMessages = m_GPUtilities.InternalValidate(m_ParamsArray, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_ParamsArray.Count - 1
                gpParameter = CType(m_ParamsArray.Element(i), IGPParameter)
                tableParameter = CType(paramvalues.Element(i), IGPParameter)

                m_Value = m_GPUtilities.UnpackGPValue(tableParameter)

                ' This message is fetched for each position but is not changed by any branch
                ' below.
                Dim gpMessage As IGPMessage = gpMessages.GetMessage(i)

                If (i = 0) Then
                    ' When no layer is chosen, pVariable stays Nothing, and the index 2 branch
                    ' then skips building the output schema.
                    If Not m_Value.IsEmpty Then
                        If m_GPUtilities.Exists(m_Value) Then
                            Dim sInputFile As String = m_Value.GetAsText()
                            If sInputFile.Contains(strEscapeString) Then
                                sInputFile = PathNormalizer.strDec(sInputFile)
                            End If
                        End If
                        pVariable = m_Value
                        pTable = m_GPUtilities.DecodeDETable(pVariable)
                    End If


                ElseIf (i = 1) Then
                    If Not m_Value.IsEmpty Then
                        If m_Value.GetAsText <> String.Empty Then
                            ' The field-name prefix comes from the unit value. For example, 0.25
                            ' times 100 rounds to 25, giving strPolyline followed by "25".
                            ' Math.Round uses banker's rounding, so 0.125 becomes 12.5 and rounds
                            ' to 12.
                            sTablename = strPolyline & CStr(Math.Round(CDbl(m_Value.GetAsText) * 100))
                        Else
                            sTablename = String.Empty
                        End If
                    End If

                ElseIf (i = 2) Then   'output X

                    ' Both the input value and a non-blank prefix are needed. If either is
                    ' missing, the derived output at position 5 is not updated on this pass.
                    If (pVariable IsNot Nothing) And (sTablename <> String.Empty) Then

                        pClone = CType(pVariable, IClone)
                        ' The input value is cloned so that the fields added below go into the
                        ' output's schema only and leave the input parameter's schema unchanged.
                        pOutput = CType(pClone.Clone(), IGPValue)
                        Dim pOutTable As IDETable = m_GPUtilities.DecodeDETable(pOutput)
                        Dim sContent As String = m_Value.GetAsText
                        Dim pFieldsEdit As IFieldsEdit = CType(pOutTable.Fields, IFieldsEdit)

                        ' A blank choice follows the same path as From1 and produces the
                        ' strX1/strY1 pair, in line with the default Execute applies.
                        If sContent = JalneVik.Resources.StringsRes.From1 Or sContent = String.Empty Then
                            Dim lFieldIndex As Integer = pFieldsEdit.FindField(sTablename & strX1)
                            ' Each field is added only when FindField returns -1, so repeated
                            ' Validate calls with the same prefix do not create duplicate fields.
                            If lFieldIndex = -1 Then
                                Dim xField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                xField.Name = sTablename & strX1
                                xField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(xField)
                            End If
                            lFieldIndex = pFieldsEdit.FindField(sTablename & strY1)
                            If lFieldIndex = -1 Then
                                Dim yField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                yField.Name = sTablename & strY1
                                yField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(yField)
                            End If

                        ElseIf sContent = JalneVik.Resources.StringsRes.From2 Then
                            Dim lFieldIndex As Integer = pFieldsEdit.FindField(sTablename & strX2)
                            If lFieldIndex = -1 Then
                                Dim xField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                xField.Name = sTablename & strX2
                                xField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(xField)
                            End If
                            lFieldIndex = pFieldsEdit.FindField(sTablename & strY2)
                            If lFieldIndex = -1 Then
                                Dim yField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                yField.Name = sTablename & strY2
                                yField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(yField)
                            End If

                        ElseIf sContent = JalneVik.Resources.StringsRes.FromELevation Then
                            Dim lFieldIndex As Integer = pFieldsEdit.FindField(sTablename & strXbis)
                            If lFieldIndex = -1 Then
                                Dim xField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                xField.Name = sTablename & strXbis
                                ' The FromELevation choice adds its pair as string fields, while
                                ' the other two choices add double fields.
                                xField.Type = esriFieldType.esriFieldTypeString
                                pFieldsEdit.AddField(xField)
                            End If
                            lFieldIndex = pFieldsEdit.FindField(sTablename & strYbis)
                            If lFieldIndex = -1 Then
                                Dim yField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                yField.Name = sTablename & strYbis
                                yField.Type = esriFieldType.esriFieldTypeString
                                pFieldsEdit.AddField(yField)
                            End If

                        End If

                        ' Position 5 is the derived output defined last in ParameterInfo, so this
                        ' index must follow any change to the parameter order.
                        Dim pOutputParameter As IGPParameter = CType(paramvalues.Element(5), IGPParameter)
                        pOutTable.Fields = pFieldsEdit
                        'Pack the tool execution result into the derived output parameter (number=5) 
                        m_GPUtilities.PackGPValue(pOutput, pOutputParameter)

                    End If
                    '############################################
                ElseIf (i = 3) Then

                ElseIf (i = 4) Then

                ElseIf (i = 5) Then
                End If


            Next

            Return gpMessages
        Catch ex As Exception
            ' Any exception during validation is reported as a single error with code 2, and the
            ' messages gathered so far are returned.
            gpMessages.AddError(2, "Cannot create output feature class (" + Err.Description + ")")
            Return gpMessages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim bProjected As Boolean
        Dim bZ As Boolean
        Dim pInLinesFC As IFeatureClass = Nothing
        Try
            ' A local array holds the runtime values, so the cached definitions stay for a later
            ' Validate on this instance.
            Dim m_ParamsArray As IArray = paramvalues

            '###############################################################
            'polyline input
            Dim gpParameter As IGPParameter = CType(m_ParamsArray.Element(0), IGPParameter)
            ' Each parameter value may come in as a model variable, so it is unpacked before its
            ' text or object is read.
            m_Value = gpParameter.Value

            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            End If

            ' Decoding the layer fills pInLinesFC. That feature class, not a separate output, is
            ' the one handed to the conversion call.
            Call m_GPUtilities.DecodeFeatureLayer(m_Value, pInLinesFC, Nothing)

            '#####################################################################     
            'String Length unit
            Dim m As Double
            gpParameter = CType(m_ParamsArray.Element(1), IGPParameter)
            m_Value = gpParameter.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            End If
            '####################################################################

            If Len(m_Value.GetAsText()) = 0 Then
                ' A blank unit text becomes 0. Otherwise CDbl parses it, and text that does not
                ' parse throws into the catch block.
                m = 0
            Else
                m = CDbl(m_Value.GetAsText())
            End If

            'String Content
            Dim sContents As String
            gpParameter = m_ParamsArray.Element(2)
            m_Value = gpParameter.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            End If
            sContents = m_Value.GetAsText()
            If Len(sContents) = 0 Then
                ' A blank content choice is replaced with From1, matching the fields Validate adds
                ' for a blank choice.
                sContents = JalneVik.Resources.StringsRes.From1
            End If

            Dim intZ As Integer
            gpParameter = m_ParamsArray.Element(3)
            m_Value = gpParameter.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            End If

            'Elevation Raster input
            If Len(m_Value.GetAsText()) = 0 Then
                ' A blank value becomes 2. A value of, for example, 3.6 becomes 4 through CInt,
                ' which is then passed as intZ.
                intZ = 2
            Else
                intZ = CInt(m_Value.GetAsText())
            End If

            gpParameter = m_ParamsArray.Element(4)
            m_Value = gpParameter.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            End If
            ' The cast assumes position 4 holds a GPBoolean value, as defined in ParameterInfo.
            ' Any other value type throws into the catch block.
            Dim GPBooleanS As IGPBoolean = CType(m_Value, IGPBoolean)
            bZ = GPBooleanS.Value
            '###############################################################

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                Dim bShown As Boolean = NativeMethods.ShowUnregisteredMessage(NativeMethods.strUnregistered)
            Else
                Dim sError As String = String.Empty

                ' The conversion receives the feature class, unit value, content choice, Z flag
                ' and intZ. It reports failure through its return value and explains it in sError.
                bProjected = LengthCalculator.ConvertPolylineToPointCoordinates(pInLinesFC, m, sContents, bZ, intZ, sError)

                If bProjected = False Then
                    ' A failed conversion adds an error with the text from sError and ends the
                    ' tool.
                    message.AddError(2, JalneVik.Resources.StringsRes.Cannotprojectline & sError)
                    Exit Sub
                End If
            End If

        Catch eArcObjects As Exception
            ' Any exception raised while reading parameters or converting is turned into an error
            ' message that includes Err.Description.
            message.AddError(2, JalneVik.Resources.StringsRes.Cannot2 & Err.Description)
        End Try

    End Sub

End Class
End Namespace
