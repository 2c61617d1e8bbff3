' Implements a geoprocessing tool that builds a spatial index on the feature class behind an input
' feature layer. ParameterInfo defines two positional parameters, a required input layer at index
' 0 and a derived output feature class at index 1, and both Validate and Execute read them by
' position. Validate runs the framework's internal validation against a template cached in
' pParamvalues, then, when the input exists and decodes to a table, copies the input value into
' the output parameter. Execute decodes the layer into a feature class and passes it to
' FieldHelper.AttachSpatialIndex. Failures in either method are reported as error messages instead
' of exceptions.
Imports System
Imports System.Text
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' This tool creates or modifies a spatial index on all features of a feature class.
''' </summary>
Public Class LORBEVANSpatialIndex
	'implements the ESRI.ArcGIS.Geoprocessing.IGPFunction interface

    Implements IGPFunction
    Implements IGPToolBackground

#Region "class member variables"
    ''' <summary>
    ''' Last unpacked input value, overwritten by each Validate loop pass and by each Execute call.
    ''' </summary>
    Private pInputValue As IGPValue
    ''' <summary>
    ''' Parameter template from ParameterInfo, filled on the first Validate call and reused
    ''' afterwards.
    ''' </summary>
    Private pParamvalues As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every unpack, decode, exists and pack call for the object's
    ''' lifetime.
    ''' </summary>
    Private pGPUtilities As GPUtilities = New GPUtilitiesClass
#End Region


    Public Sub New()

    End Sub


#Region "IGPToolBackground Members"

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The getter reports the result of NativeMethods.CheckLicense, and the setter discards
            ' any assigned value.
            Return NativeMethods.CheckLicense
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction Members"

	
    Private ReadOnly Property displayname() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(15902)
        End Get
    End Property
    Private ReadOnly Property fullname As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName

        Get
            Dim LngRes As Int32 = 32
            Return NameFactory.CreateFunctionName(LngRes)
        End Get
    End Property


	
    Private ReadOnly Property helpcontext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1146
		End Get
	End Property

	
    Private ReadOnly Property helpfile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory, with no path
            ' separator inserted between them.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

	
    Private ReadOnly Property metadatafile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(169815)
        End Get
    End Property

    
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3006)
        End Get
    End Property
	
    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the dialog choice to the geoprocessing framework.
            Return Nothing 'No GP dialog provided here
        End Get
    End Property
	
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

	
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is not checked here, so the tool always reports itself as licensed.
        Return True
    End Function

	
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every read, so callers that need a stable template must
                ' keep their own reference, as Validate does through pParamvalues.
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Input parameter
                Dim parameter11 As IGPParameterEdit = New GPParameter
                With parameter11
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                ' The input layer must be added first, because Validate's i = 0 branch and
                ' Execute's Element(0) both depend on this order.
                parameterArray.Add(parameter11)

                'Output - New Spatial Index
                parameter11 = New GPParameter
                With parameter11
                    .DataType = New DEFeatureClassType
                    .Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    ' Being derived, this output is never typed in by the user; Validate fills it
                    ' from the input when a table can be decoded.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                End With
                parameterArray.Add(parameter11)

                Return parameterArray
            Catch
                ' Any failure while building the parameters yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

	
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim messages As IGPMessages = New GPMessages
        Try
            NativeMethods.Initialize()

            ' The template is created only once, on the first Validate call, and later calls reuse
            ' it.
            If pParamvalues Is Nothing Then pParamvalues = ParameterInfo

            'Let the toolvalidator do its initial validation that does not require a call back presense
            messages = pGPUtilities.InternalValidate(pParamvalues, paramvalues, updateValues, True, envMgr)

            'Check if all input layers exist also check geodatabase tables w/o Domains/Subtypes/relationships
            'as GPLayer would need to take here direct references to the related tables too which would otherwise be
            'dragged into the TOC getting nasty error messages

            For i As Integer = 0 To pParamvalues.Count - 1
                Dim pParamP As IGPParameter = pParamvalues.Element(i)
                Dim ipRV As IGPParameter = paramvalues.Element(i)
                ' Unpacking resolves variables to the value they hold, so the checks below see the
                ' real data.
                pInputValue = pGPUtilities.UnpackGPValue(ipRV)
                Dim aMessage As IGPMessage = messages.GetMessage(i)

                If Not pInputValue.IsEmpty Then
                    ' Only the input parameter is inspected; the derived output at index 1 is only
                    ' written, never checked.
                    If i = 0 Then
                        If pGPUtilities.Exists(pInputValue) Then
                            Dim strThis As String = pInputValue.GetAsText
                            If strThis.Contains(ResourceLoader.GetString(53818)) Then
                                ' When the text contains the configured marker, it is normalised
                                ' through PathNormalizer.
                                strThis = PathNormalizer.CleanUpString(strThis)
                            End If
                            pGPUtilities.DecodeFeatureLayer(pInputValue, pInputFeatureClass, Nothing)

                            'In case of (reg.)DETable Table and no subtypes,domains or relationships, we just pass through to the layer value
                            'If it gets messy concerning Records etc then the user must use a layer

                            Dim ipOriginalValue As IClone = pInputValue
                            ' A clone, not the input object itself, is what gets packed into the
                            ' output parameter.
                            Dim ipValue As IGPValue = ipOriginalValue.Clone
                            Dim pDETable As IDETable = pGPUtilities.DecodeDETable(ipValue)
                            If Not pDETable Is Nothing Then
                                Dim ipSecondInput As IGPParameter = paramvalues.Element(1)
                                ' Packing sets the derived output to the same data as the input,
                                ' since the index is built in place on that feature class.
                                pGPUtilities.PackGPValue(ipValue, ipSecondInput)
                            End If

                        End If
                    End If
                End If
            Next
            Return messages
        Catch
            ' Any exception, including one from InternalValidate, becomes a single error that
            ' embeds Err.Description between two resource strings.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messages
        End Try

    End Function

	
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim ifeatcl As IFeatureClass = Nothing
        Try
            ' A local array holds the values supplied for this run; the template cached by
            ' Validate stays.
            Dim pParamvalues As IArray = paramvalues
            ' The feature layer is always read from position 0, matching the order set in
            ' ParameterInfo.
            Dim pParam As IGPParameter = pParamvalues.Element(0)
            pInputValue = pParam.Value
            If TypeOf pInputValue Is IGPVariable Then pInputValue = pGPUtilities.UnpackGPValue(pInputValue)

            pGPUtilities.DecodeFeatureLayer(pInputValue, ifeatcl, Nothing)
            ' When 2 * Offsets(5) + Offsets(2) + Offsets(9) is not exactly 10, a warning is issued
            ' and the run ends without touching the spatial index.
            If Not 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10 Then
                NativeMethods.WarnStatus(ResourceLoader.GetString(148))
                Exit Sub
            End If
            Dim sReason As String = String.Empty
            ' On failure, sReason holds the reason, which is appended to the error.
            If FieldHelper.AttachSpatialIndex(ifeatcl, sReason) = False Then
                ' A False return becomes an error, and the sub exits without throwing.
                message.AddError(2, ResourceLoader.GetString(169858) & sReason)
                Exit Sub
            End If
        Catch
            ' Exceptions from decoding or from index creation end up here as an error that carries
            ' Err.Description.
            message.AddError(2, ResourceLoader.GetString(169947) & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
