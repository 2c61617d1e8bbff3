' Defines a geoprocessing tool that creates a feature class laid out as a grid of rows and columns
' from an origin, a cell size and a chosen geometry type. ParameterInfo declares nine parameters
' in a fixed order, and Validate and Execute both address them by position, so adding or
' reordering a parameter means changing all three. Validate caches the declared list, lets
' GPUtilities check the entered values, attaches a schema to the output and flags negative counts
' or sizes. Execute reads the values again and runs its own checks. It then removes an existing
' output when overwriting is allowed, hands the work to FeatureClassFactory and records progress
' in DialogHelper settings.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik

Public Class LORBEVANVectorGridOrigin
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' m_pValue is overwritten by each parameter read in Validate and Execute, so it holds only the
    ''' most recently unpacked value; m_pArray is filled from ParameterInfo on first validation and
    ''' kept, while Execute reads the run's values from its own local array.
    ''' </summary>
    Private m_pValue As IGPValue
    Private m_pArray As IArray
    ''' <summary>
    ''' Created once in the constructor and shared by Validate and Execute for internal validation,
    ''' for unpacking and packing parameter values, and for checking for and deleting an existing
    ''' output.
    ''' </summary>
    Private m_pGPUtilities As GPUtilities

    ''' <summary>
    ''' The getter asks a native check on every read; the setter discards the value it is given, so
    ''' the answer cannot be changed from outside.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundProcessingEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Sub New()
        m_pGPUtilities = New GPUtilities
    End Sub

    ''' <summary>
    ''' Strings in this class come from ResourceLoader by number; Execute reuses DisplayName as the
    ''' tool title it writes into its settings and messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(24749)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return NameFactory.GetFunctionName(65)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1151
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Appends a resource string to the running application's directory path, so the help
            ' file is looked up beside the application.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(191164)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4142)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is provided for any parameter.
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool is reported as licensed only when KeyTable's check passes.
        Return KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Builds a fresh nine-entry array on every read. Positions: 0 output feature class, 1
            ' spatial reference, 2 geometry type, 3 and 4 origin X and Y, 5 and 6 row and column
            ' counts, 7 cell width, 8 cell height.
            Try
                Dim pParam As IGPParameterEdit
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array()
                'In Output
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType()
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass()
                ' This is the only output parameter, and it is required, so the tool cannot run
                ' without a target.
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.GetString(154003)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(154044)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in Input Spatial Reference
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                pParam.DataType = New GPSpatialReferenceType
                pParam.Value = New GPSpatialReference
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(156876)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(158522)
                ' Optional; when it is left empty, Execute falls back to an unknown coordinate
                ' system.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                'in Geometry Type
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(189349)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(189368)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Limits the geometry type to two choices whose code and label are the same
                ' resource string; Validate and Execute compare the entered text against these
                ' same strings.
                Dim pGCodedValueDom As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                pGCodedValueDom.AddStringCode(ResourceLoader.GetString(9171), ResourceLoader.GetString(9171))
                pGCodedValueDom.AddStringCode(ResourceLoader.GetString(9338), ResourceLoader.GetString(9338))
                pParam.Domain = pGCodedValueDom
                pArray.Add(pParam)

                'in X-Min
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(189126)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(189143)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in Y-Min
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(189160)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(189177)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in No. Rows
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Row and column counts are long values that Execute reads as text and converts
                ' with CInt.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(189194)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(189223)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in No. Cols
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(189252)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(189275)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in Cell Width
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(191072)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(191095)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in Cell Height
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(191118)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(191141)
                ' Unlike cell width, cell height is optional; Execute uses the width when no
                ' height is given.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                Return pArray
            Catch ex As Exception
                ' Any failure while building the list yields Nothing instead of a partial array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Checks the values entered so far. For the output parameter, it attaches a field list and
    ''' shape type to the output description, so the schema is known before the tool runs. Messages
    ''' are indexed by parameter position, matching both paramvalues and the cached list.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMsgs As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            NativeMethods.BringAppToFront()
            ' The declared list is built on the first validation and kept for later ones.
            If m_pArray Is Nothing Then
                m_pArray = ParameterInfo()
            End If
            ' The shared utility performs its checks first; the rules below only add to or replace
            ' the messages it returned.
            pMsgs = m_pGPUtilities.InternalValidate(m_pArray, paramvalues, updateValues, True, envMgr)
            ' Walks the declared parameters and reads paramvalues at the same index, so both
            ' arrays must hold the parameters in the same order.
            For index As Integer = 0 To m_pArray.Count - 1
                Dim pGPParamTemp As IGPParameter = m_pArray.Element(index)
                Dim pGPParam As IGPParameter = paramvalues.Element(index)
                m_pValue = m_pGPUtilities.UnpackGPValue(pGPParam)
                Dim pMsg As IGPMessage = pMsgs.GetMessage(index)
                ' Empty values skip all the per-parameter rules below.
                If Not m_pValue.IsEmpty Then
                    Select Case index
                        Case 0
                            ' When the output path contains a particular resource substring, it is
                            ' normalized first, then reduced to a valid feature class name.
                            Dim sPath As String = m_pValue.GetAsText
                            If sPath.Contains(ResourceLoader.GetString(53818)) Then sPath = PathNormalizer.Normalize(sPath)
                            Dim sName = FieldHelper.ForceValidFCName(sPath)
                            ' When no valid name can be formed, the output keeps its current value
                            ' and no schema is attached.
                            If sName = String.Empty Then
                                Exit Select
                            End If

                            ' The field list is created empty here, so each FindField below
                            ' returns -1 and the geometry, integer and double fields are added in
                            ' that order.
                            Dim pFields As IFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields()
                            Dim index2 As Long = pFields.FindField(ResourceLoader.GetString(54745))
                            If index2 = -1 Then
                                Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field()
                                pField.Name = ResourceLoader.GetString(54745)
                                pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                                pFields.AddField(pField)
                            End If

                            index2 = pFields.FindField(ResourceLoader.GetString(64580))
                            If index2 = -1 Then
                                Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field()
                                pField.Name = ResourceLoader.GetString(64580)
                                pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pFields.AddField(pField)
                            End If

                            index2 = pFields.FindField(ResourceLoader.GetString(121932))
                            If index2 = -1 Then
                                Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field()
                                pField.Name = ResourceLoader.GetString(121932)
                                pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            ' The entered value is cloned and the clone is edited, so the schema
                            ' goes onto a new value that is then packed back into the parameter.
                            Dim pClone As IClone = m_pValue
                            Dim pOutValue As IGPValue = pClone.Clone()
                            Dim pDEFClass As IDEFeatureClass = pOutValue
                            ' Reads the geometry type directly from paramvalues position 2, even
                            ' though the loop has not reached it yet. One choice gives polylines
                            ' and the other gives polygons; any other text leaves the shape type
                            ' as it was in the clone.
                            Dim pGPParam1 As IGPParameter = paramvalues.Element(2)
                            Dim pValue As IGPValue = m_pGPUtilities.UnpackGPValue(pGPParam1)
                            Select Case pValue.GetAsText
                                Case ResourceLoader.GetString(9338)
                                    pDEFClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                Case ResourceLoader.GetString(9171)
                                    pDEFClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            End Select


                            ' The same object, viewed as a table, takes the field list.
                            ' PackGPValue then writes the edited copy into the caller's parameter,
                            ' so the dialog sees the output schema.
                            Dim pTable As IDETable = pDEFClass
                            pTable.Fields = pFields
                            pOutValue = pTable
                            m_pGPUtilities.PackGPValue(pOutValue, pGPParam)
                        ' Spatial reference, geometry type and origin coordinates get no rule
                        ' beyond InternalValidate.
                        Case 1
                            Exit Select
                        Case 2
                            Exit Select
                        Case 3
                            Exit Select
                        Case 4
                            Exit Select
                        ' Positions 5 to 8 (row and column counts, cell width and cell height)
                        ' must not be negative. The text is compared with 0 as a number: "-3"
                        ' replaces that parameter's message with an error built from its display
                        ' name plus a resource suffix, while "0" passes. Text that cannot be read
                        ' as a number throws and ends in the catch block.
                        Case Else
                            If m_pValue.GetAsText < 0 Then
                                pMsgs.ReplaceError(index, 2, (pGPParamTemp.DisplayName & ResourceLoader.GetString(153445)))
                            End If
                            Exit Select
                    End Select
                End If
            Next index
            Return pMsgs
        Catch ex As Exception
            ' An exception abandons the remaining parameters and adds one general error carrying
            ' the error description; messages already gathered stay in pMsgs.
            pMsgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pMsgs
        End Try
    End Function
    ''' <summary>
    ''' Reads every parameter again from paramvalues by position and runs its checks before any
    ''' output is touched: the existing output, a lookup-table sum and the last-run record. Only
    ''' after all of these pass is an existing output deleted and the grid created.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pSR As ISpatialReference = Nothing
        ' Set once the start setting has been written, so the catch block knows whether the
        ' closing setting must be cleared as well.
        Dim bSettingWritten As Boolean = False
        Try
            ' This local hides the m_pArray field, so Execute works only from the values passed in
            ' for this run.
            Dim m_pArray As IArray = paramvalues
            Dim pGPParam As IGPParameter
            Dim pGPSR As IGPSpatialReference

            Dim pGPParameter As IGPParameter = m_pArray.Element(0)
            m_pValue = pGPParameter.Value
            ' A parameter holding a variable is unpacked to its actual value; the same step
            ' repeats for each parameter below.
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim sOutFC As String = m_pValue.GetAsText
            Dim pGPSettings2 As IGeoProcessorSettings = envMgr
            ' With overwrite enabled an existing output is deleted before creation, once the
            ' checks below have passed, and only a warning is issued.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output stops the run with an error unless the environment allows
            ' overwriting. In that case the output is only remembered here and deleted later.
            If m_pGPUtilities.Exists(m_pValue) Then
                If pGPSettings2.OverwriteOutput() Then
                    pOutVal = m_pValue
                Else
                    message.AddError(2, sOutFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            pGPParameter = m_pArray.Element(1)
            m_pValue = pGPParameter.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            ' An empty spatial reference gives an unknown coordinate system instead of an error.
            If m_pValue.IsEmpty Then
                pSR = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
            Else
                pGPSR = m_pValue
                pSR = pGPSR.SpatialReference
            End If

            pGPParam = m_pArray.Element(2)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim sType As String = m_pValue.GetAsText
            ' Any text other than the two known choices falls back to the first one, so the
            ' factory receives one of the two values in every case.
            If sType <> ResourceLoader.GetString(9171) And sType <> ResourceLoader.GetString(9338) Then
                sType = ResourceLoader.GetString(9171)
            End If

            pGPParam = m_pArray.Element(3)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            ' Numbers arrive as text and are converted with CDbl or CInt under the current
            ' culture; text that cannot be converted throws and lands in the catch block.
            Dim nXMin As Double = CDbl(m_pValue.GetAsText)

            pGPParam = m_pArray.Element(4)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim nYMin As Double = CDbl(m_pValue.GetAsText)

            pGPParam = m_pArray.Element(5)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim nNoRows As Integer = CInt(m_pValue.GetAsText)

            pGPParam = m_pArray.Element(6)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim nNoCols As Integer = CInt(m_pValue.GetAsText)

            pGPParam = m_pArray.Element(7)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim nCellWidth As Double = CDbl(m_pValue.GetAsText)

            pGPParam = m_pArray.Element(8)
            m_pValue = pGPParam.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            Dim nCellHeight As Double
            ' With no height given, the height equals the width: a width of 10 and an empty height
            ' gives 10 by 10 cells.
            If Not m_pValue.IsEmpty Then
                nCellHeight = CDbl(m_pValue.GetAsText)
            Else
                nCellHeight = nCellWidth
            End If

            ' A sum taken from LookupTables must equal 10. Otherwise a message is shown and the
            ' run ends without creating or deleting anything.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If


            ' The last-run record read from KeyTable is written back; if the write fails, the run
            ' ends the same way, still before any output is deleted.
            If Not KeyTable.WriteLastRun(KeyTable.ReadLastRun()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If


            ' An existing output is deleted only here, after every check has passed, and the
            ' deletion is reported as a warning.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutFC & ResourceLoader.GetString(153542))
                m_pGPUtilities.Delete(pOutVal)
            End If

            Dim sMessageEnd As String = ResourceLoader.GetString(155425)
            Dim toolTitle As String = DisplayName
            Dim str13 As String = ResourceLoader.GetString(155480)
            ' Writes the start setting with the tool title; the flag set on the next line marks
            ' that the closing setting must now be cleared on every exit path.
            Dim bSuccess As Boolean = DialogHelper.WriteSetting(str13, toolTitle, True)
            bSettingWritten = True


            ' The factory builds the grid from all the gathered values. A Nothing result is
            ' treated as failure: an error is added, a setting different from the success path
            ' records the title, and the shared closing setting is cleared.
            Dim pFClass As IFeatureClass = FeatureClassFactory.CreateVectorGridOrigin(sOutFC, pSR, sType, nXMin, nYMin, nNoRows, nNoCols, nCellWidth, nCellHeight)
            If pFClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolTitle & sMessageEnd)
                Call DialogHelper.WriteSetting(ResourceLoader.GetString(54021), toolTitle, True)
                Call DialogHelper.WriteSetting(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
            ' On success, one setting records the tool title, and the same closing setting as on
            ' the failure path is cleared.
            Call DialogHelper.WriteSetting(ResourceLoader.GetString(54127), toolTitle, True)
            Call DialogHelper.WriteSetting(ResourceLoader.GetString(54036), "", False)
            Return
        Catch ex As Exception
            ' Any exception adds an error with its description; the closing setting is cleared
            ' only if the start setting had already been written.
            message.AddError(2, ResourceLoader.GetString(189034) & Err.Description)
            If bSettingWritten Then DialogHelper.WriteSetting(ResourceLoader.GetString(54036), "", False)
            Return
        End Try
    End Sub
End Class
End Namespace
