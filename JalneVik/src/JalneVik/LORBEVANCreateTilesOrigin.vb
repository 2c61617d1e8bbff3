' Defines a geoprocessing tool that builds a grid of square, hexagonal or diamond tiles from an
' origin point, a column and row count, a tile size and an orientation. ParameterInfo declares ten
' parameters in a fixed order, and both Validate and Execute read them by that index, so the order
' must stay in step across all three. Validate runs the shared utility validation and, once an
' output path is set, attaches a polygon schema to the output value so later tools can see its
' fields. Execute unpacks each value, replaces unrecognised choices with defaults, runs the key
' checks, removes an existing output when overwrite is on, and passes everything to the feature
' class factory that creates the grid.
#Region "Imports"
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing

Imports ETWorkbench.ETUtilities
Imports ETWorkbench.ETGeodatabaseUtilities
Imports ETGeoWizards.ETGeodatabaseFunctionsGP

#End Region

Namespace JalneVik
''' <summary>
''' LORBEVANCreateTilesOrigin - Creates Tiling Based on Origin point
''' </summary>

Public Class LORBEVANCreateTilesOrigin
    Implements IGPFunction, IGPToolBackground

#Region "Class Level Variable"

    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each method assigns it before every read, so
    ''' nothing carries over from one call to the next.
    ''' </summary>
    Private inputGPValue As IGPValue
    ''' <summary>
    ''' Validate fills this with the parameter definitions only when it is Nothing. Execute reads
    ''' the runtime values from a local array, so Validate always loops over the definitions.
    ''' </summary>
    Private args As IArray
    ''' <summary>
    ''' One utility instance serves the object's whole lifetime; it validates, unpacks variables,
    ''' packs values, checks existence and deletes outputs.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilities

#End Region

    ''' <summary>
    ''' The setter discards the assigned value, so the getter always returns what the native method
    ''' reports.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.GetCanRunInBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Create Tile Grid Origin (ET GeoWizards)"
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            ' The function name object comes from the application's name factory, built from a
            ' fixed identifier.
            Return CType(App.NameFactory.CreateFunctionName(122), IName)
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Dim path As String
            ' Path.Combine puts the separator between DirectoryPath and the help file's path.
            path = System.IO.Path.Combine(App.AppServices.ApplicationInstance.Info.DirectoryPath, "Documentation\ETgeoWizards.chm")
            Return path
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "LORBEVANCreateTilesOrigin.xml"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "CreateTileGridOrigin_etgeowizards"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No parameter has a custom renderer.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The result comes from the key table's license check; when it returns False the framework
        ' does not run the tool.
        IsLicensed = App.KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1040
        End Get
    End Property

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get

            ' Any exception while building the definitions makes the property return Nothing
            ' instead of a partial array.
            Try
                ' A new array is built on every read, which is why Validate caches the result in
                ' args instead of reading this property on every pass.
                Dim paramAray As IArray = New ArrayClass

                '0 Out Feature Class
                Dim param As IGPParameterEdit = New GPParameter
                ' The output feature class: Validate attaches its field schema, and Execute uses
                ' its text as the path of the dataset to create.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ET_RES.strLabelDeviationOutputFC
                param.Enabled = True
                param.Name = "StreamData_Name"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)

                '1 Reference Layer
                param = New GPParameter
                param.DataType = New GPSpatialReferenceType
                ' Optional; when it is left empty, Execute falls back to an unknown coordinate
                ' system.
                param.Value = New GPSpatialReference
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_RES.strReferenceDatasetDisplayName
                param.Enabled = True
                param.Name = "Reference_Layer"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramAray.Add(param)
                '2 Geometry Type
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Tile Geometry Type"
                param.Enabled = True
                param.Name = "Geometry_Type"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code uses the same string as both value and name, so the text Execute reads
                ' back is exactly the resource string it compares against.
                Dim domain As IGPCodedValueDomain = New GPCodedValueDomain
                domain.AddStringCode(ET_RES.strOptionSquare, ET_RES.strOptionSquare)
                domain.AddStringCode(ET_RES.strOptionHexagon, ET_RES.strOptionHexagon)
                domain.AddStringCode(ET_RES.strOptionDiamond, ET_RES.strOptionDiamond)
                param.Domain = domain
                paramAray.Add(param)

                '3 Origin_Coord X
                param = New GPParameter
                ' Execute converts this value's text with CDbl, so text that does not convert
                ' throws and lands in Execute's Catch block.
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Origin Coordinate - X"
                param.Enabled = True
                param.Name = "Origin_Coord_X"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)
                '4 Origin_Coord Y
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Origin Coordinate - Y"
                param.Enabled = True
                param.Name = "Origin_Coord_Y"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)
                '5 Number of Columns
                param = New GPParameter
                ' Declared as a long, but Execute narrows it with CInt, so counts beyond the Int32
                ' range raise an overflow there.
                param.DataType = New GPLongType
                param.Value = New GPLong
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Number of Columns"
                param.Enabled = True
                param.Name = "n_Columns"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)
                '6 Number of Rows
                param = New GPParameter
                param.DataType = New GPLongType
                param.Value = New GPLong
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Number of Rows"
                param.Enabled = True
                param.Name = "n_Rows"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)

                '7 Orientation
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Angular Orientation"
                param.Enabled = True
                param.Name = "Orientation"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Execute accepts these three strings and replaces any other text with the third
                ' choice.
                Dim domain2 As IGPCodedValueDomain = New GPCodedValueDomain
                domain2.AddStringCode(ET_RES.strInputOrientationTip1, ET_RES.strInputOrientationTip1)
                domain2.AddStringCode(ET_RES.strInputOrientationTip2, ET_RES.strInputOrientationTip2)
                domain2.AddStringCode(ET_RES.strInputOrientationTip3, ET_RES.strInputOrientationTip3)
                param.Domain = domain2
                paramAray.Add(param)

                '8 Size
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Size"
                param.Enabled = True
                param.Name = "Size"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramAray.Add(param)

                '9 SizeFormat
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Size Format"
                param.Enabled = True
                param.Name = "Size Format"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Only two choices are offered here, while Execute also accepts the map units
                ' option and defaults any other text to decimal degrees.
                Dim domain3 As IGPCodedValueDomain = New GPCodedValueDomain
                domain3.AddStringCode(ET_RES.strOptionDecimalDegrees, ET_RES.strOptionDecimalDegrees)
                domain3.AddStringCode(ET_RES.strReadingUnitDisplayName, ET_RES.strReadingUnitDisplayName)
                param.Domain = domain3
                paramAray.Add(param)

                Return (paramAray)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As IArray, _
                      ByVal updateValues As Boolean, _
                      ByVal envMgr As IGPEnvironmentManager) _
                      As IGPMessages Implements IGPFunction.Validate

        Dim returnErrors As IGPMessages = New GPMessages
        Dim intControl As Int32

        Try
            App.NativeMethods.CheckState()

            ' The definitions are fetched once and reused on later validation calls.
            If args Is Nothing Then args = ParameterInfo
            ' The utility validation produces the message set that this method returns, after the
            ' loop below has adjusted the output value.
            returnErrors = m_gpUtilities.InternalValidate(args, paramvalues, updateValues, True, envMgr)

            ' The loop walks the definitions by index, so paramvalues must hold at least as many
            ' elements as ParameterInfo declares.
            For intControl = 0 To args.Count - 1

                Dim parameter As IGPParameter = CType(args.Element(intControl), IGPParameter)
                Dim paramVar As IGPParameter = CType(paramvalues.Element(intControl), IGPParameter)

                inputGPValue = m_gpUtilities.UnpackGPValue(paramVar)

                Dim iMessage As IGPMessage = returnErrors.GetMessage(intControl)

                ' Empty values are skipped, so the schema is attached only after an output path
                ' has been entered.
                If inputGPValue.IsEmpty = False Then
                    If intControl = 0 Then
                        Dim strOutputLayer As String
                        strOutputLayer = inputGPValue.GetAsText
                        ' Text with a backslash is treated as a full path and normalized before
                        ' the workspace lookup.
                        If strOutputLayer.Contains("\") Then
                            strOutputLayer = App.PathNormalizer.GetPathFromInputDataset(strOutputLayer)
                        End If
                        Dim strPrefix As String = App.FieldHelper.GetWorkspaceFromShapeFile(strOutputLayer)
                        ' With an empty workspace prefix no schema is attached and the output
                        ' value stays as entered.
                        If strPrefix <> String.Empty Then
                            ' The collection starts empty, so each FindField below returns -1 and
                            ' all three fields are added: a geometry field, an integer ID field
                            ' and a double area field.
                            Dim fieldsFields As IFieldsEdit = New FieldsClass
                            Dim lngFieldIndex As Long 'Index of Field

                            lngFieldIndex = fieldsFields.FindField(ET_RES.strFieldNameCOOR_X)
                            If lngFieldIndex = -1 Then
                                Dim fieldFieldX As IFieldEdit = New FieldClass
                                fieldFieldX.Name_2 = ET_RES.strFieldNameCOOR_X
                                fieldFieldX.Type_2 = esriFieldType.esriFieldTypeGeometry
                                fieldsFields.AddField(fieldFieldX)
                            End If

                            lngFieldIndex = fieldsFields.FindField(ET_RES.strFieldNameID)
                            If lngFieldIndex = -1 Then
                                Dim fieldLabel As IFieldEdit = New FieldClass
                                fieldLabel.Name_2 = ET_RES.strFieldNameID
                                fieldLabel.Type_2 = esriFieldType.esriFieldTypeInteger
                                fieldsFields.AddField(fieldLabel)
                            End If

                            lngFieldIndex = fieldsFields.FindField(ET_RES.strFieldNameArea)
                            If lngFieldIndex = -1 Then
                                Dim fieldLabel As IFieldEdit = New FieldClass
                                fieldLabel.Name_2 = ET_RES.strFieldNameArea
                                fieldLabel.Type_2 = esriFieldType.esriFieldTypeDouble
                                fieldsFields.AddField(fieldLabel)
                            End If

                            ' The value is cloned, so the edits below do not touch the object the
                            ' parameter holds until the clone is packed back.
                            Dim pGPValue As IClone = inputGPValue
                            Dim pGPDEFeatureClass As IGPValue = pGPValue.Clone
                            Dim outputPolys As IDEFeatureClass = pGPDEFeatureClass

                            Dim GeometryTypeParam = CType(paramvalues.Element(2), IGPParameter)
                            Dim inputPolyTypeVariable As IGPValue = m_gpUtilities.UnpackGPValue(GeometryTypeParam)
                            Dim polyType As String = inputPolyTypeVariable.GetAsText
                            ' Both branches set polygon, so any geometry text other than the three
                            ' options leaves the clone's shape type unchanged.
                            If polyType = ET_RES.strOptionSquare Then
                                outputPolys.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                            ElseIf polyType = ET_RES.strOptionHexagon OrElse polyType = ET_RES.strOptionDiamond Then
                                outputPolys.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                            End If

                            ' The same object is viewed through its table interface to assign the
                            ' field collection.
                            Dim outputPolyTable As IDETable = outputPolys
                            outputPolyTable.Fields = fieldsFields
                            pGPDEFeatureClass = outputPolyTable
                            ' Packing writes the described feature class, schema included, back
                            ' into the parameter value the framework holds.
                            m_gpUtilities.PackGPValue(pGPDEFeatureClass, paramVar)
                        End If

                    ElseIf intControl = 1 Then
                    ElseIf intControl = 2 Then
                    ElseIf intControl = 3 Then
                    ElseIf intControl = 4 Then
                    End If
                End If

            Next intControl

            Validate = returnErrors
        Catch
            ' Any exception becomes a single error, with the runtime error description appended
            ' directly after the fixed text.
            returnErrors.AddError(2, "Unexpected Error" & Err.Description)
            Validate = returnErrors
        End Try

    End Function

    ''' <summary>
    ''' Reads parameters 0 to 9 in the order ParameterInfo declares them, using the runtime array
    ''' passed in rather than the cached definitions; errors go into message, and early returns stop
    ''' the tool without creating output.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, _
                ByVal trackcancel As ITrackCancel, _
                ByVal envMgr As IGPEnvironmentManager, _
                ByVal message As IGPMessages) _
                Implements IGPFunction.Execute

        Dim fSize As Double = 0
        Dim iOrientation As Integer = 0
        Dim strOriginX As Double
        Dim strOriginY As Double
        Dim strColumns As Integer
        Dim strRows As Integer
        Dim cSpatialReference As ISpatialReference = Nothing
        Dim strOrientation As String = ""
        Dim strFormNgon As String = ""
        Dim strSizeFormat As String = ""

        ' Set only after the status display is opened, so the Catch block closes the display only
        ' when it was actually opened.
        Dim bProgressOpen As Boolean = False
        Try

            'Need the parameter array
            Dim args As IArray = paramvalues

            'Get the firstparam
            Dim inputParam As IGPParameter = CType(args.Element(0), IGPParameter)
            ' Every parameter follows the same steps: take its value and, if it is a variable,
            ' unpack it to the value it refers to.
            inputGPValue = inputParam.Value
            'See if it has a variable
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If

            'Get the output layer as string
            Dim strOutputLayer As String = inputGPValue.GetAsText()
            Dim pGPEnvironMGR As IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is not deleted here; with overwrite on it is remembered in
            ' pOutVal and removed only later, otherwise the tool stops with an error before any
            ' work is done.
            If m_gpUtilities.Exists(inputGPValue) Then
                If pGPEnvironMGR.OverwriteOutput Then
                    pOutVal = inputGPValue
                Else
                    message.AddError(2, strOutputLayer & ET_RES.strInputExists)
                    Exit Sub
                End If
            End If

            'Reference coordinate system
            'Get the second param
            inputParam = CType(args.Element(1), IGPParameter)
            inputGPValue = inputParam.Value
            'See if it has a variable
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            Dim pGPSpatialRef As IGPSpatialReference
            If inputGPValue.IsEmpty Then ' Unknown Spatial Reference
                ' An empty reference yields an unknown coordinate system, so the grid is still
                ' created without a defined projection.
                cSpatialReference = New UnknownCoordinateSystem
            Else
                pGPSpatialRef = inputGPValue
                cSpatialReference = pGPSpatialRef.SpatialReference
            End If

            '3 Geometry Type:
            inputParam = CType(args.Element(2), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            strFormNgon = inputGPValue.GetAsText

            ' Text outside the three options, empty text included, becomes the hexagon option.
            Select Case LCase(strFormNgon)
                Case ET_RES.strOptionSquare, ET_RES.strOptionHexagon, ET_RES.strOptionDiamond
                Case Else
                    strFormNgon = ET_RES.strOptionHexagon
            End Select

            '4 Origin X:
            inputParam = CType(args.Element(3), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            ' CDbl parses with the current culture; non-numeric text throws an
            ' InvalidCastException, which the Catch block reports.
            strOriginX = CDbl(inputGPValue.GetAsText())

            'Origin Y:
            inputParam = CType(args.Element(4), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            strOriginY = CDbl(inputGPValue.GetAsText())

            'Number Columns:
            inputParam = CType(args.Element(5), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            ' CInt rounds half to even, so "2.5" becomes 2 columns and "3.5" becomes 4; text
            ' outside the Int32 range throws an overflow.
            strColumns = CInt(inputGPValue.GetAsText())

            'Number Rows:
            inputParam = CType(args.Element(6), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            strRows = CInt(inputGPValue.GetAsText())

            'Orientation
            inputParam = CType(args.Element(7), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            strOrientation = inputGPValue.GetAsText

            ' Any unrecognised orientation text is replaced by the third orientation option.
            Select Case LCase(strOrientation)
                Case ET_RES.strInputOrientationTip1, ET_RES.strInputOrientationTip3, ET_RES.strInputOrientationTip2
                Case Else
                    strOrientation = ET_RES.strInputOrientationTip3
            End Select

            'Size:
            inputParam = CType(args.Element(8), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            ' Non-numeric size text adds an error message, but execution carries on with fSize
            ' still at its initial 0.
            If IsNumeric(inputGPValue.GetAsText()) = True Then
                fSize = CDbl(inputGPValue.GetAsText())
            Else
                message.AddError(2, ET_RES.strInputsizeError)
            End If

            Select Case LCase(strFormNgon)
                Case ET_RES.strOptionSquare
                    iOrientation = 3
                Case ET_RES.strOptionHexagon
                    iOrientation = 4
                Case ET_RES.strOptionDiamond
                    iOrientation = 6
            End Select

            Dim dOffsetAngle As Double = 360 / iOrientation
            Dim dOffsetAngle2 As Double = dOffsetAngle / 2

            Dim strSwitch As String = LCase(strOrientation)
            Dim dDistanceA, dRadiusHexa, dDistanceBHexa As Double
            Select Case strSwitch
                Case ET_RES.strInputOrientationTip2
                    dDistanceBHexa = fSize
                    dRadiusHexa = fSize / (2 * Math.Sin(App.RandomHelpers.DegToRad(dOffsetAngle2)))
                    dDistanceA = dRadiusHexa * Math.Cos(App.RandomHelpers.DegToRad(dOffsetAngle2))
                Case ET_RES.strInputOrientationTip1
                    dDistanceA = fSize
                    dRadiusHexa = dDistanceA / Math.Cos(App.RandomHelpers.DegToRad(dOffsetAngle2))
                    dDistanceBHexa = 2 * dRadiusHexa * Math.Sin(App.RandomHelpers.DegToRad(dOffsetAngle2))
                Case ET_RES.strOptionSquare
                    dRadiusHexa = fSize
                    dDistanceBHexa = 2 * fSize * Math.Sin(App.RandomHelpers.DegToRad(dOffsetAngle2))
                    dDistanceA = dRadiusHexa * Math.Cos(App.RandomHelpers.DegToRad(dOffsetAngle2))
                Case Else
                    dDistanceBHexa = fSize
                    dRadiusHexa = fSize / (2 * Math.Sin(App.RandomHelpers.DegToRad(dOffsetAngle2)))
                    dDistanceA = dRadiusHexa * Math.Cos(App.RandomHelpers.DegToRad(dOffsetAngle2))
            End Select

            'Size format
            inputParam = CType(args.Element(9), IGPParameter)
            inputGPValue = inputParam.Value
            If TypeOf inputGPValue Is IGPVariable Then
                inputGPValue = m_gpUtilities.UnpackGPValue(inputGPValue)
            End If
            strSizeFormat = inputGPValue.GetAsText
            'Default Case. If none of the above
            Select Case LCase(strSizeFormat)
                Case ET_RES.strOptionMapUnits, ET_RES.strOptionDecimalDegrees, ET_RES.strReadingUnitDisplayName
                Case Else
                    strSizeFormat = ET_RES.strOptionDecimalDegrees
            End Select

            Dim blnResult As Boolean
            ' When this lookup check fails, a message is shown and the method returns without
            ' adding a geoprocessing error or deleting any output.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                blnResult = App.NativeMethods.ShowMessage("")
                Exit Sub
            End If

            ' A key that fails validation ends the run the same way: a message is shown and
            ' nothing is created or deleted.
            If Not App.KeyTable.ValidateKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowMessage("")
                Exit Sub
            End If

            ' Deletion happens only here, after every input has been parsed and both checks have
            ' passed, so any earlier return or exception leaves the existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutputLayer & ET_RES.strInputOverwrite)
                m_gpUtilities.Delete(pOutVal)
            End If

            'Polygons create begins:
            Dim outPolyFC As IFeatureClass
            Dim strFailed As String = ET_RES.strInputFailed
            Dim strDisplayName As String = DisplayName
            ' Opens the status display under the tool's display name; the flag on the next line
            ' records this for the Catch block.
            App.DialogHelper.SetStatus("", strDisplayName, True)
            bProgressOpen = True

            ' The factory receives every parsed value; a returned Nothing is the only failure
            ' signal checked here.
            outPolyFC = App.FeatureClassFactory.CreateTileGridOrigin(strOutputLayer, cSpatialReference, strFormNgon, strOriginX, strOriginY, strColumns, strRows, strSizeFormat, fSize, strOrientation)

            ' Both branches end with the SetStatus call that passes False, so the status display
            ' opened above is closed on either outcome.
            If outPolyFC Is Nothing Then
                message.AddError(2, "<> " & strDisplayName & strFailed)
                App.DialogHelper.SetStatus(ET_RES.strJobFail, strDisplayName, True)
                App.DialogHelper.SetStatus(ET_RES.strJobSuccess, "", False)
                Exit Sub
            Else
                App.DialogHelper.SetStatus(ET_RES.strJobName, strDisplayName, True)
                App.DialogHelper.SetStatus(ET_RES.strJobSuccess, "", False)
            End If

        Catch ex As Exception
            message.AddError(2, ET_RES.strFunctionErrors1tip & Err.Description)
            ' Closes the status display only if it was opened before the exception occurred.
            If bProgressOpen Then App.DialogHelper.SetStatus(ET_RES.strJobSuccess, "", False)
        End Try

    End Sub

End Class

End Namespace
