' Defines a geoprocessing tool that takes a polygon feature layer and several options and passes
' the layer's feature class and those options to LengthCalculator.WriteCoordinates. ParameterInfo
' builds six parameters in a fixed order, and Validate and Execute find each one by its position
' in that order. Validate checks values against a cached copy of those definitions. It then clones
' the input layer's description, adds two double fields named from the centre option plus
' format-specific suffixes, and packs the clone into the derived output parameter. Execute unpacks
' the first five values, fills in defaults for empty ones and makes one call to do the work. The
' field mGPValueInFlDS is scratch space that both methods overwrite.
#Region "Imports"
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
#End Region

Namespace JalneVik
Public Class LORBEVANPolygonCoordinates
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Holds whichever parameter value was unpacked most recently; both Validate and Execute
    ''' overwrite it for each parameter, so it carries nothing useful from one call to the next.
    ''' </summary>
    Dim mGPValueInFlDS As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled on the first Validate call and never reset afterwards.
    ''' </summary>
    Dim pArrayParams As IArray
    Dim m_gpUtilities As IGPUtilities

    ''' <summary>
    ''' One GPUtilities instance per tool object, used for validation, unpacking, packing and
    ''' decoding.
    ''' </summary>
    Public Sub New()
        m_gpUtilities = New GPUtilitiesClass
    End Sub

    ''' <summary>
    ''' The value comes from NativeMethods; the setter discards what it is given, so callers cannot
    ''' change the answer.
    ''' </summary>
    Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


    Private ReadOnly Property IGPFunction_CommandLine() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(18702)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.GetFunctionName(43)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1142
        End Get
    End Property

    ''' <summary>
    ''' The resource text is joined straight onto the application directory path with no separator,
    ''' so that text has to supply any separator itself.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(168344)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(3361)
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing leaves the framework to use its standard tool dialog.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports the tool as licensed without checking anything.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return True
    End Function

    ''' <summary>
    ''' Creates new objects on every call. The order of the Add calls fixes the indexes 0 to 5 that
    ''' Validate and Execute use, so reordering them breaks both methods. Any exception makes the
    ''' property return Nothing.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim inFeats As IGPParameterEdit = New GPParameter
                Dim FeaturesDT As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only polygon feature classes pass this domain.
                FeaturesDT.AddType(esriGeometryType.esriGeometryPolygon)
                inFeats.DataType = New GPFeatureLayerType
                inFeats.Domain = FeaturesDT
                inFeats.Value = New GPFeatureLayer
                inFeats.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeats.DisplayName = ResourceLoader.GetString(153949)
                inFeats.Name = ResourceLoader.GetString(153976)
                inFeats.Enabled = True
                inFeats.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(inFeats)

                Dim CentersCo As IGPParameterEdit2 = New GPParameter
                CentersCo.DataType = New GPStringType
                CentersCo.Value = New GPString
                CentersCo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                CentersCo.DisplayName = ResourceLoader.GetString(168399)
                CentersCo.Enabled = True
                CentersCo.Name = ResourceLoader.GetString(168432)
                CentersCo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The dependency uses the same name given to the input layer parameter, which
                ' links this option to that parameter.
                CentersCo.AddDependency(ResourceLoader.GetString(153976))

                Dim CenterCDomCentroid As IGPCodedValueDomain = New GPCodedValueDomain
                CenterCDomCentroid.AddStringCode(ResourceLoader.GetString(9158), ResourceLoader.GetString(9158))
                CenterCDomCentroid.AddStringCode(ResourceLoader.GetString(9147), ResourceLoader.GetString(9147))
                ' The empty code makes a blank choice valid; Execute treats a blank the same as
                ' the second centre option, setting usingCentroids to False.
                CenterCDomCentroid.AddStringCode("", "")
                CentersCo.Domain = CenterCDomCentroid
                [paramArray].Add(CentersCo)

                Dim CoordinateFormat As IGPParameterEdit2 = New GPParameter
                CoordinateFormat.DataType = New GPStringType
                CoordinateFormat.Value = New GPString
                CoordinateFormat.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                CoordinateFormat.DisplayName = ResourceLoader.GetString(164727)
                CoordinateFormat.Enabled = True
                CoordinateFormat.Name = ResourceLoader.GetString(164752)
                ' Optional; Execute replaces an empty value with the first format code, and
                ' Validate adds that format's fields for an empty value as well.
                CoordinateFormat.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                CoordinateFormat.AddDependency(ResourceLoader.GetString(153976))

                Dim CoordinateFDom As IGPCodedValueDomain = New GPCodedValueDomain
                CoordinateFDom.AddStringCode(ResourceLoader.GetString(8011), ResourceLoader.GetString(8011))
                CoordinateFDom.AddStringCode(ResourceLoader.GetString(8149), ResourceLoader.GetString(8149))
                CoordinateFDom.AddStringCode(ResourceLoader.GetString(63830), ResourceLoader.GetString(63830))
                CoordinateFDom.AddStringCode("", "")
                CoordinateFormat.Domain = CoordinateFDom
                [paramArray].Add(CoordinateFormat)

                Dim CoordPoints As IGPParameterEdit = New GPParameter
                CoordPoints.DataType = New GPDoubleType
                CoordPoints.Value = New GPDouble
                CoordPoints.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                CoordPoints.DisplayName = ResourceLoader.GetString(167946)
                CoordPoints.Enabled = True
                CoordPoints.Name = ResourceLoader.GetString(168045)
                CoordPoints.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ' Accepts an empty value or a number from 0 to 8, both ends inclusive; Execute
                ' uses 2 when the value is empty and converts anything else to Integer.
                Dim grnNumbDomain As IGPNumericDomain = New GPNumericDomain
                grnNumbDomain.AllowEmpty = True
                grnNumbDomain.LowLimit = 0
                grnNumbDomain.LowLimitInclusive = True
                grnNumbDomain.SetHighLimit(True, 8)
                CoordPoints.Domain = grnNumbDomain

                [paramArray].Add(CoordPoints)

                Dim PolyColmn As IGPParameterEdit = New GPParameter
                PolyColmn.DataType = New GPBooleanType
                PolyColmn.Value = New GPBoolean
                PolyColmn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                PolyColmn.DisplayName = ResourceLoader.GetString(168064)
                PolyColmn.Enabled = True
                PolyColmn.Name = ResourceLoader.GetString(168177)
                PolyColmn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(PolyColmn)

                ' Derived, so the user never types it; Validate fills it with a clone of the input
                ' layer that carries the extra fields.
                Dim outFeats As IGPParameterEdit = New GPParameter
                outFeats.DataType = New GPFeatureLayerType
                outFeats.Value = New GPFeatureLayer
                outFeats.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outFeats.DisplayName = ResourceLoader.GetString(154003)
                outFeats.Enabled = True
                outFeats.Name = ResourceLoader.GetString(154044)
                outFeats.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                [paramArray].Add(outFeats)

                Return [paramArray]
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first and then updates the derived output so its schema shows the
    ''' fields that will be written. Only indexes 0, 1, 2 and 5 are used; index 2 depends on state
    ''' set at indexes 0 and 1, so the loop has to run in ascending order.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Dim pVecInPerp As IGPValue = Nothing
        Dim i As Integer
        Dim pGPParameter As IGPParameter
        Dim pParam As IGPParameter
        Dim OutputFeature As String = String.Empty
        Dim pClone As IClone = Nothing
        Dim pOutFLayer As IGPValue = Nothing
        Try
            NativeMethods.Initialize()
            Dim pTable As IDETable
            Dim Name As String
            Dim pGPmessage As IGPMessage

            Dim pField As IFieldEdit
            Dim pfieldEdit As IFieldsEdit
            Dim pParam1 As IGPParameter
            Dim CordiFrm As String

            ' ParameterInfo builds new objects on every call, so the array is cached to keep
            ' InternalValidate and the loop on one definition. Execute reads the runtime values
            ' from its argument, so later Validate calls reuse the definitions.
            If (pArrayParams Is Nothing) Then pArrayParams = IGPFunction_ParameterInfo
            ' Checks each value against the cached definitions' types and domains; the
            ' per-parameter messages it returns are what this method finally gives back.
            gpMessages = m_gpUtilities.InternalValidate(pArrayParams, paramvalues, updateValues, True, envMgr)

            ' Inspect the array of parameters. For each parameter check the informational aspects of the parameter.
            For i = 0 To pArrayParams.Count - 1
                pGPParameter = TryCast(pArrayParams.Element(i), IGPParameter)

                pParam = paramvalues.Element(i)
                ' Unpacking turns model variables into their underlying values, so IsEmpty and
                ' GetAsText below see the actual input.
                mGPValueInFlDS = m_gpUtilities.UnpackGPValue(pParam)

                pGPmessage = gpMessages.GetMessage(i)

                ' Cloning keeps the field edits made at index 2 off the input's own description.
                ' When the input is empty, pOutFLayer stays Nothing and index 2 adds no fields.
                If i = 0 Then

                    If Not (mGPValueInFlDS.IsEmpty) Then
                        If (m_gpUtilities.Exists(mGPValueInFlDS)) Then
                            If (m_gpUtilities.Exists(mGPValueInFlDS)) Then
                                Name = mGPValueInFlDS.GetAsText()
                                If (Name.Contains(ResourceLoader.GetString(53818))) Then : Name = PathNormalizer.Normalize(Name) : End If
                                pVecInPerp = mGPValueInFlDS
                            End If
                        End If
                        ' The clone is taken whenever the input is non-empty, whether or not
                        ' Exists succeeded.
                        pClone = mGPValueInFlDS
                        pOutFLayer = pClone.Clone
                    End If

                ElseIf i = 1 Then

                    If Not (mGPValueInFlDS.IsEmpty) Then
                        ' The centre option's text becomes the prefix of every new field name; if
                        ' it is empty, OutputFeature stays empty and index 2 skips its work.
                        OutputFeature = mGPValueInFlDS.GetAsText()
                    End If

                ElseIf i = 2 Then

                    If Not (pOutFLayer Is Nothing) And Not (OutputFeature = String.Empty) Then

                        ' The decoded data element table exposes the Fields collection that
                        ' describes the clone's schema.
                        pTable = m_gpUtilities.DecodeDETable(pOutFLayer)

                        CordiFrm = mGPValueInFlDS.GetAsText

                        pfieldEdit = pTable.Fields


                        ' An empty format gets the same field pair as the first format. For
                        ' example, if the centre option text is T, the new fields are T followed
                        ' by each suffix. Each FindField check adds a field only when it returns
                        ' -1, so repeated Validate calls never add the same name twice.
                        If (CordiFrm = ResourceLoader.GetString(8011) Or CordiFrm = "") Then

                            Dim fieldIndex As Integer = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8683))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8683)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                            fieldIndex = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8688))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8688)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                        ElseIf (CordiFrm = ResourceLoader.GetString(8149)) Then
                            Dim fieldIndex As Integer = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8693))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8693)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                            fieldIndex = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8702))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8702)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                        ElseIf (CordiFrm = ResourceLoader.GetString(63830)) Then

                            Dim fieldIndex As Integer = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8693))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8693)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                            fieldIndex = pfieldEdit.FindField(OutputFeature & ResourceLoader.GetString(8702))
                            If (fieldIndex = -1) Then
                                pField = New Field
                                pField.Name = OutputFeature & ResourceLoader.GetString(8702)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pfieldEdit.AddField(pField)
                            End If
                        End If


                        ' Index 5 is the derived output, the sixth parameter added in
                        ' ParameterInfo.
                        pParam1 = paramvalues.Element(5)
                        ' Assigning the edited collection back makes sure the table carries the
                        ' added fields before it is packed.
                        pTable.Fields = pfieldEdit

                        ' Writes the edited clone into the output parameter, so tools that read
                        ' this output see the new fields before Execute has run.
                        m_gpUtilities.PackGPValue(pOutFLayer, pParam1)
                    End If

                ElseIf i = 3 Then

                ElseIf i = 4 Then

                ElseIf i = 5 Then

                End If
            Next

            Return gpMessages
        Catch ex As Exception
            ' On any exception, error code 2 is added with the exception text between two resource
            ' strings. If the failure happens before InternalValidate, the returned list holds
            ' only this error.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads parameters 0 to 4 by position and never reads the derived output. Every failure is
    ''' reported through message instead of being rethrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim usingCentroids As Boolean
        Dim outCoordinateFormat As String
        Dim flDEx As Boolean
        Dim cooinPoint As Integer
        Dim bolrspoly As Boolean
        Dim pInputClass As IFeatureClass = Nothing
        Try

            Dim param As IGPParameter = paramvalues.Element(0)
            Dim msgShown As Boolean
            mGPValueInFlDS = param.Value
            ' Values coming from model variables are wrapped, so they are unpacked before being
            ' decoded.
            If TypeOf mGPValueInFlDS Is IGPVariable Then
                mGPValueInFlDS = m_gpUtilities.UnpackGPValue(mGPValueInFlDS)
            End If
            ' DecodeFeatureLayer fills pInputClass through its reference argument.
            m_gpUtilities.DecodeFeatureLayer(mGPValueInFlDS, pInputClass, Nothing)

            param = paramvalues.Element(1)
            mGPValueInFlDS = param.Value
            If (TypeOf (mGPValueInFlDS) Is IGPVariable) Then : mGPValueInFlDS = m_gpUtilities.UnpackGPValue(mGPValueInFlDS) : End If

            ' usingCentroids is True only when the text exactly matches the first centre option;
            ' the second option or an empty value both give False.
            If Not (Len(mGPValueInFlDS.GetAsText) = 0) Then
                If Not (mGPValueInFlDS.GetAsText = ResourceLoader.GetString(9158)) Then
                    usingCentroids = False
                Else
                    usingCentroids = True
                End If
            Else
                usingCentroids = False
            End If

            param = paramvalues.Element(2)
            mGPValueInFlDS = param.Value
            If (TypeOf (mGPValueInFlDS) Is IGPVariable) Then : mGPValueInFlDS = m_gpUtilities.UnpackGPValue(mGPValueInFlDS) : End If
            outCoordinateFormat = mGPValueInFlDS.GetAsText()

            ' An empty format falls back to the first format code, which matches the field pair
            ' Validate adds for an empty value.
            If (Len(outCoordinateFormat) = 0) Then : outCoordinateFormat = ResourceLoader.GetString(8011) : End If

            param = paramvalues.Element(3)
            mGPValueInFlDS = param.Value
            If (TypeOf (mGPValueInFlDS) Is IGPVariable) Then : mGPValueInFlDS = m_gpUtilities.UnpackGPValue(mGPValueInFlDS) : End If

            ' An empty value gives 2; otherwise VB converts the text implicitly, so "5" becomes 5.
            If (Len(mGPValueInFlDS.GetAsText) = 0) Then
                cooinPoint = 2
            Else
                cooinPoint = mGPValueInFlDS.GetAsText
            End If

            param = paramvalues.Element(4)
            mGPValueInFlDS = param.Value
            If (TypeOf (mGPValueInFlDS) Is IGPVariable) Then : mGPValueInFlDS = m_gpUtilities.UnpackGPValue(mGPValueInFlDS) : End If

            ' The parameter was set up with a GPBoolean value, so the cast expects that type.
            bolrspoly = CType(mGPValueInFlDS, IGPBoolean).Value

            ' When 2 times Offsets(5) plus Offsets(2) plus Offsets(9) does not equal 10, a message
            ' is shown and Execute returns without adding any error to message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then : msgShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148)) : Return : End If

            Dim msg As String = String.Empty

            ' WriteCoordinates reports success as a Boolean; when it returns False, the error text
            ' is a resource prefix followed by whatever msg holds.
            flDEx = LengthCalculator.WriteCoordinates(pInputClass, usingCentroids, outCoordinateFormat, bolrspoly, cooinPoint, msg)
            If Not (flDEx) Then
                message.AddError(2, ResourceLoader.GetString(167654) & msg)
                Return
            End If


        Catch ex As Exception
            ' Any exception becomes error code 2 made of a resource prefix and the exception
            ' description.
            message.AddError(2, ResourceLoader.GetString(167747) & Err.Description)
        End Try
    End Sub
End Class
End Namespace
