Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Geoprocessing
Imports Microsoft.Win32
Imports System.Windows.Forms
Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground to report whether the tool
''' may run in the background; the fields below hold state that persists between calls on one
''' instance.
''' </summary>
Public Class LORBEVANCalculateArea
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being read; Validate and Execute both
    ''' overwrite it once per parameter, so it holds no meaning between steps.
    ''' </summary>
    Private pInputFeatures As IGPValue
    ''' <summary>
    ''' Set by Validate on its first call and reused after that; Execute declares a local with the
    ''' same name bound to paramvalues, so Execute does not read this field.
    ''' </summary>
    Private m_parameterInfo As IArray
    ''' <summary>
    ''' One helper instance serves every unpack, decode, pack and internal-validation call made by
    ''' this class.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilities
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Assignments through the setter are discarded, so the value always comes from
            ' IsBackgroundAllowed at the moment it is read.
            CanRunInBackground = App.NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = "Calculate Area by Deed"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Dim i As Integer

            i = 37

            ' The name object the factory returns for this index is cast to IName; there is no
            ' handler here, so a failed cast surfaces to the caller.
            IGPFunction_FullName = CType(App.NameFactory.gFullName_dim(i), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic id looked up inside the help file returned by HelpFile.
            IGPFunction_HelpContext = 1138
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved against the application's install directory rather than
            ' the current directory.
            IGPFunction_HelpFile = System.IO.Path.Combine(App.AppServices.ApplicationInstance.Info.DirectoryPath, "119.chm")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = "Calculate_Area_by_Deed.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = "Calculate_Area_by_Deed"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing makes the framework use its standard generated dialog for the
            ' parameters below.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Always reports licensed; Execute applies its own gate before computing anything.
        IGPFunction_IsLicensed = True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pUID As UID
            ' The parameter array is rebuilt on every read; Validate caches the first result, so
            ' later changes here only apply to new instances.
            pUID = New UID

            Try
                '0
                pUID.Value = "{6a33ed59-adcc-11d3-8808-006008e75e0c}"

                ' parameter array
                Dim pParameterArray As IArray
                ' The order of the Add calls below fixes the indices that Validate and Execute
                ' use: 0 layer, 1 spatial reference, 2 units, 3 area field, 4 output.
                pParameterArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'Feature Layer gp parameter
                Dim pFeatureLayerParam As IGPParameterEdit
                pFeatureLayerParam = New ESRI.ArcGIS.Geoprocessing.GPParameter

                Dim pDomain As IGPFeatureClassDomain
                pDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' Restricting the domain to polygons means the layer picker only offers polygon
                ' feature layers.
                pDomain.AddType(esriGeometryType.esriGeometryPolygon)

                'name parameter
                pFeatureLayerParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pFeatureLayerParam.Domain = pDomain
                pFeatureLayerParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pFeatureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureLayerParam.DisplayName = "Input Feature Layer"
                pFeatureLayerParam.Name = "Input_Feature_Layer"
                pFeatureLayerParam.Enabled = True
                pFeatureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pFeatureLayerParam)


                'input projection
                pFeatureLayerParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Optional; when left empty, Execute falls back to the input dataset's own spatial
                ' reference.
                pFeatureLayerParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceType
                pFeatureLayerParam.Value = New ESRI.ArcGIS.Geoprocessing.GPSpatialReference
                pFeatureLayerParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureLayerParam.DisplayName = "Input Projection System (optional)"
                pFeatureLayerParam.Enabled = True
                pFeatureLayerParam.Name = "Input_Projection_System_(optional)"
                pFeatureLayerParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParameterArray.Add(pFeatureLayerParam)

                '2
                ' units gp parameter
                pFeatureLayerParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pFeatureLayerParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pFeatureLayerParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pFeatureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureLayerParam.DisplayName = "Units"
                pFeatureLayerParam.Enabled = True
                pFeatureLayerParam.Name = "Units"
                pFeatureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Depending on the input layer makes the framework revalidate this parameter
                ' whenever the layer changes.
                pFeatureLayerParam.AddDependency("Input_Feature_Layer")
                Dim pCodedDomain As IGPCodedValueDomain
                pCodedDomain = New GPCodedValueDomain
                pCodedDomain.AddStringCode("Square Feet", "Square Feet")
                pCodedDomain.AddStringCode("Square Meters", "Square Meters")
                pCodedDomain.AddStringCode("Square Yards", "Square Yards")
                pCodedDomain.AddStringCode("Acres", "Acres")
                pCodedDomain.AddStringCode("Ares", "Ares")
                pCodedDomain.AddStringCode("Hectares", "Hectares")
                pCodedDomain.AddStringCode("Square Miles", "Square Miles")
                ' The empty entry lets the user leave the unit blank; Execute turns an empty unit
                ' into Square Feet.
                pCodedDomain.AddStringCode("", "")
                pFeatureLayerParam.Domain = pCodedDomain
                pParameterArray.Add(pFeatureLayerParam)

                ' 3 ---------------------------------------------------------------
                ' write to field parameter
                pFeatureLayerParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pFeatureLayerParam.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                Dim pFieldDomain As IGPFieldDomain
                pFieldDomain = New GPFieldDomain
                ' Integer and Single fields can be chosen here, but Validate warns whenever the
                ' chosen field is not Double.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFeatureLayerParam.Domain = pFieldDomain
                pFeatureLayerParam.Value = New Field
                pFeatureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureLayerParam.DisplayName = "Optional Area Field (optional)"
                pFeatureLayerParam.Enabled = True
                ' The dependency makes the field list come from the chosen input layer.
                pFeatureLayerParam.AddDependency("Input_Feature_Layer")
                pFeatureLayerParam.Name = "Optional_Area_Field"
                pFeatureLayerParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' The field chooser uses the control identified by the UID assigned at the start
                ' of this getter.
                pFeatureLayerParam.ControlCLSID = pUID
                pParameterArray.Add(pFeatureLayerParam)

                '4
                'output feature class
                pFeatureLayerParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pFeatureLayerParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pFeatureLayerParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pFeatureLayerParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pFeatureLayerParam.DisplayName = "Output Feature Class"
                pFeatureLayerParam.Enabled = True
                pFeatureLayerParam.Name = "Output_Feature_Class"
                ' Derived, so the user never sets it; Validate fills it with a clone of the input
                ' that carries the area field.
                pFeatureLayerParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeDerived
                pParameterArray.Add(pFeatureLayerParam)


                IGPFunction_ParameterInfo = pParameterArray

            Catch

                ' Any exception while building yields Nothing, and Validate then caches Nothing as
                ' its parameter list.
                IGPFunction_ParameterInfo = Nothing
                Exit Property
            End Try

        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim n As Integer
        Dim pSpatialReference As ISpatialReference


        Dim msgs As IGPMessages
        msgs = New GPMessages
        Dim param As IGPParameter
        Dim paramvar As IGPParameter
        Dim gpMsg As IGPMessage
        Dim pSource As IFeatureClass = Nothing
        Dim sFieldName As String = String.Empty
        Dim pCopy As IGPValue
        Try
            ' Runs before any checks on every validation pass.
            App.NativeMethods.InitializeExtension()

            If m_parameterInfo Is Nothing Then
                m_parameterInfo = IGPFunction_ParameterInfo
            End If

            ' First let the utilities validate for us. This will take care of a bunch of issues for us.
            msgs = gpUtilities.InternalValidate(m_parameterInfo, paramvalues, updateValues, True, envMgr)

            ' Parameters must be visited in index order: pSource is only set while handling index
            ' 0, and index 1 depends on it in the same pass.
            For n = 0 To m_parameterInfo.Count - 1
                param = m_parameterInfo.Element(n)
                paramvar = paramvalues.Element(n)
                ' Unpacks variables into concrete values so the IsEmpty and type tests below act
                ' on real data.
                pInputFeatures = gpUtilities.UnpackGPValue(paramvar)
                gpMsg = msgs.GetMessage(n)

                ' For empty values, only index 1 gets special handling, in the ElseIf at the end
                ' of the loop.
                If Not pInputFeatures.IsEmpty Then
                    If n = 0 Then
                        ' lets process output parameter for when running from dialog
                        If gpUtilities.Exists(pInputFeatures) Then
                            sFieldName = pInputFeatures.GetAsText

                            If sFieldName.Contains("FeatureLayer") Then
                                sFieldName = App.PathNormalizer.GetLayerName(sFieldName)
                            End If
                            gpUtilities.DecodeFeatureLayer(pInputFeatures, pSource, Nothing)
                        Else

                        End If

                        ' Cloning means the field added below goes onto the copy, not onto the
                        ' value that parameter 0 holds.
                        Dim pClone As IClone = CType(pInputFeatures, IClone)

                        pCopy = CType(pClone.Clone, IGPValue)

                        ' When the copy cannot be decoded as a table element, nothing is packed
                        ' into the output parameter in this pass.
                        Dim dataElement As IDETable = gpUtilities.DecodeDETable(pCopy)
                        If Not dataElement Is Nothing Then
                            Dim loFields As IFieldsEdit = CType(dataElement.Fields, IFieldsEdit)

                            ' Reads the area field parameter at index 3 directly, ahead of the
                            ' loop reaching it, because the output schema depends on it.
                            paramvar = paramvalues.Element(3)
                            Dim pAreaFieldValue As IGPValue = gpUtilities.UnpackGPValue(paramvar)
                            ' The default name Area_Calc1 matches the one Execute uses when the
                            ' field text is empty, so the schema shown and the field written
                            ' agree.
                            If pAreaFieldValue.IsEmpty Then

                                Dim lFld As Integer
                                Dim pField As IFieldEdit
                                lFld = loFields.FindField("Area_Calc1")
                                ' FindField returns -1 for a missing field; the field is only
                                ' added when absent, so repeated validations do not add it twice.
                                If lFld = -1 Then
                                    pField = New FieldClass
                                    pField.Name = "Area_Calc1"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    loFields.AddField(pField)
                                End If
                            Else

                                Dim strFld As String = pAreaFieldValue.GetAsText
                                Dim lFld As Integer
                                Dim pExistField As IField
                                Dim pField As IFieldEdit

                                lFld = dataElement.Fields.FindField(strFld)
                                If lFld = -1 Then

                                    ' A missing named field is only a warning; the field is still
                                    ' added to the copy as Double, so the output schema shows it.
                                    msgs.ReplaceWarning(3, "Output Area Field Does Not Exist")

                                    pField = New FieldClass
                                    pField.Name = strFld
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    loFields.AddField(pField)
                                Else
                                    pExistField = dataElement.Fields.Field(lFld)
                                    ' An existing non-Double field produces a warning, not an
                                    ' error, so validation alone does not stop the tool from
                                    ' running.
                                    If Not pExistField.Type = esriFieldType.esriFieldTypeDouble Then

                                        msgs.ReplaceWarning(3, "Output Area Field Exists but is Wrong Type. It cannot be processed. You Will have to Rename it, or use drop down list")


                                    End If
                                End If
                            End If

                            ' Writes the edited field collection back to the cloned element before
                            ' it is packed.
                            dataElement.Fields = loFields

                            ' finally set the field value
                            Dim paramvar3 As IGPParameter = paramvalues.Element(4)
                            ' Packs the modified copy into the derived output at index 4, so the
                            ' schema reported downstream includes the area field.
                            gpUtilities.PackGPValue(pCopy, paramvar3)
                        End If
                        ' second parameter
                    ElseIf n = 1 Then
                        If TypeOf pInputFeatures Is IGPVariable Then
                            pInputFeatures = gpUtilities.UnpackGPValue(pInputFeatures)
                        End If
                        Dim pGPSR As IGPSpatialReference = pInputFeatures
                        Dim psrDataProposed As ESRI.ArcGIS.Geometry.ISpatialReference
                        Dim pGeoDataset As IGeoDataset
                        psrDataProposed = pGPSR.SpatialReference

                        ' Needs pSource from the index 0 step in this same pass; without it no
                        ' comparison is made.
                        If Not pSource Is Nothing Then
                            pGeoDataset = CType(pSource, IGeoDataset)
                            pSpatialReference = pGeoDataset.SpatialReference

                            ' ensure that the input spatial ref equals the dataset spatial ref
                            If Not App.NativeMethods.pEqualCoordinateSystem(pSpatialReference, psrDataProposed) Then
                                msgs.ReplaceError(n, 2, "Input Dataset and Proposed Spatial References Are Not Equal; Cannot Proceed.")

                            ElseIf TypeOf psrDataProposed Is IGeographicCoordinateSystem Then
                                msgs.ReplaceWarning(n, "Area Calculations May Be Incorrect as the Input Dataset Is in a Geographic Coordinate System (Latitude and Longitude) Not a Projected One")
                            ElseIf TypeOf psrDataProposed Is IUnknownCoordinateSystem Then
                                msgs.ReplaceWarning(n, "Spatial Reference Unknown. Please Ensure Proposed Spatial Reference Is a Projected Coordinate System")
                            End If

                        End If
                    ElseIf n = 2 Then

                    ElseIf n = 3 Then

                    ElseIf n = 4 Then

                    End If
                ElseIf n = 1 Then
                    ' lets warn user if input is in Geographic Coordinate System
                    If Not pSource Is Nothing Then
                        Dim pGeoDataset As IGeoDataset
                        Dim pDatasetSpatialRef As ISpatialReference
                        pGeoDataset = CType(pSource, IGeoDataset)
                        pDatasetSpatialRef = pGeoDataset.SpatialReference
                        If TypeOf pDatasetSpatialRef Is IGeographicCoordinateSystem Then
                            msgs.ReplaceWarning(n, "Area Calculations May Be Incorrect as the Input Dataset Is in a Geographic Coordinate System (Latitude and Longitude) Not a Projected One")
                        End If
                    End If
                End If
            Next


            Return msgs
        Catch
            ' Any exception in validation becomes error code 2 carrying Err.Description, and the
            ' messages gathered so far are still returned.
            msgs.AddError(2, "Error in Validate Function: " & Err.Description & " ")
            Return msgs
        End Try

    End Function

    ''' <summary>
    ''' Reads the five parameters by index, resolves defaults, applies the lookup-table gate and
    ''' runs the area calculation; it reports problems only through the message object and never
    ''' throws.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        'Cancel Argument: No need have test for possible user cancellation
        Dim pSource As IFeatureClass = Nothing
        Dim sFieldEnter As String
        Dim retVal As Boolean
        Dim _ISpatialReference As ISpatialReference

        _ISpatialReference = Nothing
        Try
            '****************************************************************************
            'Note that arguments are 0 based - really convenient for vb developer
            '****************************************************************************

            Dim m_parameterInfo As IArray = paramvalues

            '0
            ' get feature layer
            Dim compSelParam As IGPParameter
            ' Select feature layer from project
            compSelParam = m_parameterInfo.Element(0)
            ' Each parameter value is read and then unpacked if it is a variable, the same pattern
            ' repeated for indices 1 to 3 below.
            pInputFeatures = compSelParam.Value

            'lets do this twice in case we classed this as a variable
            If TypeOf pInputFeatures Is IGPVariable Then
                pInputFeatures = gpUtilities.UnpackGPValue(pInputFeatures)
            End If

            ' lets ensure that pInputFeatures is poly and open
            gpUtilities.DecodeFeatureLayer(pInputFeatures, pSource, Nothing)

            ' get projection system
            compSelParam = m_parameterInfo.Element(1)
            pInputFeatures = compSelParam.Value

            'lets do this twice in case we classed this as a variable
            If TypeOf pInputFeatures Is IGPVariable Then
                pInputFeatures = gpUtilities.UnpackGPValue(pInputFeatures)
            End If
            If Not pInputFeatures.IsEmpty Then
                Dim pGPSR As IGPSpatialReference = pInputFeatures
                _ISpatialReference = pGPSR.SpatialReference

                ' ensure that the input spatial ref equals the dataset spatial ref
                Dim pGeoDataset As IGeoDataset

                pGeoDataset = CType(pSource, IGeoDataset)
                Dim pSpatialReference As ISpatialReference = pGeoDataset.SpatialReference

                ' If the user picks a reference other than the dataset's, for example a different
                ' projected system, a warning is logged and the dataset's own reference is used,
                ' so the calculation always runs in a reference equal to the dataset's.
                If Not App.NativeMethods.pEqualCoordinateSystem(pSpatialReference, _ISpatialReference) Then
                    message.AddWarning("Input Spatial Reference is being modified manually and your data frame is being ignored")
                    _ISpatialReference = pSpatialReference
                End If
            Else
                Dim pGeoDataset As IGeoDataset

                pGeoDataset = CType(pSource, IGeoDataset)
                ' An empty projection parameter means the dataset's own spatial reference is used.
                _ISpatialReference = pGeoDataset.SpatialReference



            End If


            '2
            ' get units
            compSelParam = m_parameterInfo.Element(2)
            pInputFeatures = compSelParam.Value


            'lets do this twice in case we classed this as a variable
            If TypeOf pInputFeatures Is IGPVariable Then
                pInputFeatures = gpUtilities.UnpackGPValue(pInputFeatures)
            End If
            sFieldEnter = pInputFeatures.GetAsText
            ' An empty unit, including the blank choice in the coded domain, defaults to Square
            ' Feet.
            If Len(sFieldEnter) = 0 Then
                sFieldEnter = "Square Feet"
            End If
            '3
            ' get area field to write area to
            compSelParam = m_parameterInfo.Element(3)
            pInputFeatures = compSelParam.Value


            'lets do this twice in case we classed this as a variable
            If TypeOf pInputFeatures Is IGPVariable Then
                pInputFeatures = gpUtilities.UnpackGPValue(pInputFeatures)
            End If
            Dim sFieldArea As String = pInputFeatures.GetAsText
            ' Same default as Validate, so an unnamed field is written to the Area_Calc1 field
            ' that Validate added to the output schema.
            If Len(sFieldArea) = 0 Then
                sFieldArea = "Area_Calc1"
            End If
            ' The total 2×Offsets(5)+Offsets(2)+Offsets(9) must equal 10; entries of 3, 2 and 2
            ' give 6+2+2=10 and pass. Any other total calls gCheckLicAsMsg and leaves before any
            ' area is computed, adding no message here.
            If Not 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10 Then
                Dim Msg1 As Boolean
                Msg1 = App.NativeMethods.gCheckLicAsMsg("C1550")
                Exit Sub
            End If

            Dim msgRes As String
            msgRes = String.Empty

            ' Receives the feature class, the resolved spatial reference, the unit text and the
            ' field name, and returns True on success.
            retVal = App.LengthCalculator.pCalculatorArea(pSource, _ISpatialReference, sFieldEnter, sFieldArea, msgRes)

            If Not retVal Then
                ' msgRes is appended to the error, so any text the calculator leaves there reaches
                ' the user together with code 2.
                message.AddError(2, "Calculate Areas Did Not complete Properly! " & msgRes)
                Exit Sub
            End If


        Catch
            ' Unexpected exceptions are reported as error code 2 with Err.Description, not
            ' rethrown to the framework.
            message.AddError(2, "Error in Execute Function: " & Err.Description)
        End Try
    End Sub

#End Region

End Class
End Namespace
