' Defines a geoprocessing tool that takes an input feature layer, an output feature class path and
' a table of field and sort-order pairs, and hands them to BufferBuilder.SortShapes to produce the
' output. ParameterInfo builds the three parameters in a fixed order: input layer, output feature
' class, then a two-column value table whose field column depends on the input. The framework
' calls Validate repeatedly. It tidies the value table and rebuilds the output parameter's schema
' from the input's fields. Execute unpacks the same three values by index, collects the
' field-to-order pairs into a dictionary, checks licensing and overwrite rules, and reports
' progress through DialogHelper.
Option Strict Off
Option Explicit On
Option Compare Binary
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Namespace JalneVik
''' <summary>
''' Implements the function interface, which the framework calls for parameters, validation and
''' execution, and the background interface, whose flag always comes from native code.
''' </summary>
Public Class LORBEVANSortShapes
    Implements IGPFunction
    Implements IGPToolBackground

#Region "Property Gets and Sets"

    ''' <summary>
    ''' Scratch value shared by Validate and Execute. Each overwrites it for every parameter it
    ''' unpacks, so it only holds the last value read and carries nothing useful between calls.
    ''' </summary>
    Private inputValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate; Execute reads the live values it receives from
    ''' its own local array.
    ''' </summary>
    Private pArray As ESRI.ArcGIS.esriSystem.IArray

    ''' <summary>
    ''' One helper instance used for unpacking, packing, decoding, existence tests and deletion in
    ''' both Validate and Execute.
    ''' </summary>
    Private gpUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = _
        New ESRI.ArcGIS.Geoprocessing.GPUtilities

    ''' <summary>
    ''' The setter discards what it is given, and every read asks NativeMethods again, so the flag
    ''' cannot be changed from outside.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(value As Boolean)
        End Set
    End Property
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Execute also reads this name and uses it as the label in its progress and error
            ' messages.
            Return ResourceLoader.GetString(20508)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(49), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1120
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' No separator is inserted between the application directory and the resource text, so
            ' the resource string itself must begin where the directory path ends.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(159936)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3586)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable. Execute repeats its own license check before
        ' doing any work.
        Return KeyTable.IsLicensed()
    End Function
    ''' <summary>
    ''' Builds a new array on every read. Validate and Execute address parameters purely by
    ''' position, so the order input layer (0), output feature class (1), sort table (2) must not
    ''' change. Any exception returns Nothing, which would make Validate fail when it reads the
    ''' array's count.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Dim clsid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID

            Dim paramvalues As ESRI.ArcGIS.esriSystem.IArray
            Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3
            Try
                ' This control UID is only attached to the sort-table parameter, at ControlCLSID
                ' below.
                clsid.Value = ResourceLoader.GetString(158667)
                paramvalues = New ESRI.ArcGIS.esriSystem.Array

                '//////////////////////////////////////////////////////////////////
                'Define/Create the in_features parameter
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                ' An empty typed value is set so the parameter carries the right kind of value
                ' before the user picks a layer.
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer

                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                ' The sort-table parameter's AddDependency uses this same resource string, so the
                ' two must stay equal or the field column loses its link to the input.
                parameter.Name = ResourceLoader.GetString(153976)
                parameter.Enabled = True
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                paramvalues.Add(parameter)
                '//////////////////////////////////////////////////////////////////

                '//////////////////////////////////////////////////////////////////
                'Define the out_features feature class parameter
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput

                parameter.DisplayName = ResourceLoader.GetString(154003)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(154044)
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paramvalues.Add(parameter)
                '//////////////////////////////////////////////////////////////////

                '//////////////////////////////////////////////////////////////////
                'define the table field sort parameter as a value table
                '//////////////////////////////////////////////////////////////////

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter

                ' The same UID is passed as the control for both value-table columns.
                Dim pFieldCVT As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
                pFieldCVT.Value = ResourceLoader.GetString(152444)

                '// Define the coded value domain with text and values
                Dim pCVD As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                ' Each code uses one string as both name and value, so the text the user picks is
                ' exactly what Execute receives. The first code is also the default Validate
                ' writes into blank order cells.
                pCVD.AddStringCode(ResourceLoader.GetString(96361), ResourceLoader.GetString(96361))
                pCVD.AddStringCode(ResourceLoader.GetString(159975), ResourceLoader.GetString(159975))

                Dim pFieldDom As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                ' Only double, integer, single, string, small integer and date fields can be
                ' offered in the field column. Other field types are filtered out.
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeString)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDate)

                ' Combines the field-type filter and the order codes into one domain, which is
                ' applied to the whole sort-table parameter further down.
                Dim pSortCVD As ESRI.ArcGIS.Geoprocessing.IGPCompositeDomain = New ESRI.ArcGIS.Geoprocessing.GPCompositeDomain
                pSortCVD.AddDomain(pFieldDom)
                pSortCVD.AddDomain(pCVD)

                Dim pSortVT As IGPValueTableType = New GPValueTableType
                Dim pFieldType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geodatabase.FieldType
                ' Column 0 holds the field and column 1 the order string, each given a width of
                ' 10. Validate and Execute read the columns by these indexes.
                pSortVT.AddDataType(pFieldType, ResourceLoader.GetString(75831), 10, pFieldCVT)
                Dim pStringType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pSortVT.AddDataType(pStringType, ResourceLoader.GetString(159996), 10, pFieldCVT)

                parameter.DataType = pSortVT

                ' The value object gets the same two data types in the same order, so its columns
                ' line up with the declared table type.
                Dim pVT As ESRI.ArcGIS.Geoprocessing.IGPValueTable = New ESRI.ArcGIS.Geoprocessing.GPValueTable
                pVT.AddDataType(pFieldType)
                pVT.AddDataType(pStringType)

                parameter.Value = pVT

                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput

                parameter.DisplayName = ResourceLoader.GetString(160019)

                parameter.Enabled = True

                ' The dependency on the input parameter's name is what lets the field column list
                ' the input layer's fields.
                parameter.AddDependency(ResourceLoader.GetString(153976))

                parameter.Name = ResourceLoader.GetString(160042)

                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                parameter.ControlCLSID = clsid

                parameter.Domain = pSortCVD

                paramvalues.Add(parameter)
                '//////////////////////////////////////////////////////////////////

                Return paramvalues
            Catch
                ' Errors are swallowed here, so callers only see a Nothing array and never the
                ' cause.
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Starts from the framework's internal validation and then edits its messages in place. The
    ''' message at index i belongs to parameter i. Only the sort table (index 2) gets real extra
    ''' work: removing bad rows and pushing a rebuilt schema into the output parameter.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                  ByVal updateValues As Boolean, _
                                  ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim messages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            NativeMethods.CheckDocument()
            ' The parameter definitions are built once per instance on first use and reused on
            ' later validations.
            If pArray Is Nothing Then pArray = CType(ParameterInfo, IArray)
            ' InternalValidate returns one message per parameter. That is why GetMessage,
            ' ReplaceMessage and ReplaceError are all indexed by the parameter position i.
            messages = gpUtil.InternalValidate(pArray, paramvalues, updateValues, True, envMgr)

            Dim gpParam As IGPParameter
            Dim inValueParam As IGPParameter
            Dim gpMessage As IGPMessage
            Dim theFl As String
            Dim fcList As String
            Dim m As Integer
            Dim fcObj As IDETable
            Dim fldObj As IFieldsEdit

            Dim theFC As String
            Dim theSortFieldGpValue As IGPValue

            Dim i As Integer
            ' Iterates by the count of the definitions, so paramvalues is expected to hold at
            ' least as many elements.
            For i = 0 To pArray.Count - 1
                gpParam = pArray.Element(i)
                inValueParam = CType(paramvalues.Element(i), IGPParameter)

                inputValue = gpUtil.UnpackGPValue(inValueParam)
                Dim cloneObj As IClone
                gpMessage = messages.GetMessage(i)

                ' Parameters with no value are skipped entirely. In particular, the schema rebuild
                ' below only runs once the sort table has at least some value.
                If Not inputValue.IsEmpty() Then

                    Select Case i
                        Case 0

                            '// Check input value
                            If gpUtil.Exists(inputValue) Then
                                theFl = inputValue.GetAsText
                                If theFl.Contains(ResourceLoader.GetString(53818)) Then theFl = PathNormalizer.TrimLayerName(theFl)
                            End If

                        Case 1
                            theFC = inputValue.GetAsText

                            '//Ensure feature class name is fully qualified prior to listing fields
                            If theFC.Contains(ResourceLoader.GetString(53818)) Then theFC = PathNormalizer.TrimLayerName(theFC)
                            fcList = FieldHelper.GetSourceDatasetAndType(theFC)

                        ' Re-reads parameters 0 and 1 straight from paramvalues instead of relying
                        ' on earlier loop passes, since those passes are skipped when their values
                        ' are empty.
                        Case 2

                            Dim p0 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                            Dim p1 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)

                            Dim inputVal0 As IGPValue = gpUtil.UnpackGPValue(p0)
                            Dim inputVal1 As IGPValue = gpUtil.UnpackGPValue(p1)

                            theFC = inputVal1.GetAsText
                            If theFC.Contains(ResourceLoader.GetString(53818)) Then theFC = PathNormalizer.TrimLayerName(theFC)

                            fcList = FieldHelper.GetSourceDatasetAndType(theFC)

                            ' If the input cannot be decoded as a table, validation ends early and
                            ' the output schema is left as it was.
                            fcObj = gpUtil.DecodeDETable(inputVal0)
                            If fcObj Is Nothing Then Return messages

                            Dim pFLIn As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = fcObj
                            fldObj = fcObj.Fields
                            cloneObj = fldObj
                            ' The input's field set is cloned so that trimming fields for the
                            ' output never edits the input's own definition.
                            Dim fieldClone As IFieldsEdit = cloneObj.Clone

                            Dim vt As ESRI.ArcGIS.Geoprocessing.IGPValueTable = inputValue
                            Dim sortFName As String
                            Dim nameOrder As String = String.Empty

                            'Validate sort field names and remove invalid fields from the VT
                            Dim fieldList As New Generic.Dictionary(Of String, String)
                            Dim sfNm As ESRI.ArcGIS.Geodatabase.IGPValue
                            Dim keyIndex As Integer

                            m = 0
                            ' Uses a manual index because RemoveRecord shifts later rows down, so
                            ' m only advances when a row is kept. Example with rows [A, B, A],
                            ' where both fields exist: m=0 keeps A, m=1 keeps B, m=2 removes the
                            ' duplicate A, the count drops to 2 and the loop ends. A row whose
                            ' field is not in the input is removed the same way. A row with an
                            ' empty field cell is kept.
                            Do While m < vt.RecordCount
                                sfNm = vt.GetValue(m, 0)
                                If Not sfNm.IsEmpty Then
                                    sortFName = sfNm.GetAsText
                                    keyIndex = fieldClone.FindField(sortFName)
                                    If keyIndex <> -1 Then
                                        theSortFieldGpValue = vt.GetValue(m, 1)
                                        ' A blank order cell is filled with the first order code
                                        ' and this parameter's message is cleared, so a missing
                                        ' order does not block validation.
                                        If theSortFieldGpValue.IsEmpty Then
                                            Dim newGPSortStringValue As ESRI.ArcGIS.Geoprocessing.IGPString = New ESRI.ArcGIS.Geoprocessing.GPString
                                            newGPSortStringValue.Value = ResourceLoader.GetString(96361)
                                            vt.SetValue(m, 1, newGPSortStringValue)
                                            messages.ReplaceMessage(i, "")
                                        End If

                                        If Not fieldList.ContainsKey(sortFName) Then
                                            ' The stored value is always the empty string. The
                                            ' dictionary only serves as a set of names already
                                            ' seen, compared with the default case-sensitive
                                            ' string comparer.
                                            fieldList.Add(sortFName, nameOrder)
                                        Else
                                            vt.RemoveRecord(m)
                                            Continue Do
                                        End If
                                    Else
                                        vt.RemoveRecord(m)
                                        Continue Do
                                    End If
                                End If
                                m += 1
                            Loop

                            'Limit output behavior to the default behavior for feature class input
                            Dim cfld As IFields = Nothing

                            ' The kind returned by FieldHelper decides the output schema. One kind
                            ' keeps the default shape fields. Two other kinds have their shape
                            ' fields stripped after an ObjectID check. Any other kind puts an
                            ' error on this parameter and stops validation.
                            If fcList = ResourceLoader.GetString(62093) Then
                                cfld = _
                                    FieldHelper.DefaultShapeFieldsOnly(CType(fieldClone, ESRI.ArcGIS.Geodatabase.IFields), Nothing)

                            ElseIf fcList = ResourceLoader.GetString(66182) Or fcList = ResourceLoader.GetString(62112) Then

                                '// limit table inputs to remove shape fields
                                Dim retValue As Boolean = True

                                ' An error is raised only when CheckObjectID reports that it
                                ' applied and set retValue to False.
                                If FieldHelper.CheckObjectID(theFC, retValue) Then
                                    If Not retValue Then
                                        messages.ReplaceError(i, 2, gpParam.DisplayName & ResourceLoader.GetString(155214))
                                        Return messages
                                    End If
                                End If

                                cfld = _
                                        FieldHelper.RemoveAllShapeFields(CType(fieldClone, ESRI.ArcGIS.Geodatabase.IFields))
                            Else
                                messages.ReplaceError(i, 2, gpParam.DisplayName & ResourceLoader.GetString(155366))
                                Return messages
                            End If

                            ' When the helper returns Nothing, the full cloned field set is kept
                            ' for the output.
                            If cfld IsNot Nothing Then
                                fieldClone = CType(cfld, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            End If

                            ' The output value is cloned so that the copy, not the object held by
                            ' the parameter, receives the new shape type and fields. PackGPValue
                            ' then writes that copy back into parameter 1, so the output's schema
                            ' preview follows the input.
                            cloneObj = inputVal1
                            inputVal1 = cloneObj.Clone
                            Dim geoParam As ESRI.ArcGIS.Geodatabase.IGPValue
                            Dim dFL As ESRI.ArcGIS.Geodatabase.IDEFeatureClass

                            dFL = inputVal1
                            ' The output takes the geometry type of the input feature class.
                            dFL.ShapeType = pFLIn.ShapeType
                            fcObj = dFL
                            fcObj.Fields = fieldClone

                            geoParam = fcObj
                            gpUtil.PackGPValue(geoParam, p1)
                    End Select

                End If
            Next

            Return messages
        Catch
            ' Any exception becomes a single error with Err.Description wrapped between two
            ' resource strings. Message edits made before the failure remain in the returned set.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            'Error Message
            Return messages

        End Try
    End Function
    ''' <summary>
    ''' Reads the three parameters by position and unpacks any that arrive wrapped as variables. It
    ''' then runs the overwrite, value-table and license steps in that order, before deleting or
    ''' writing anything.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray,
                                    ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel,
                                    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager,
                                    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim bMessageShown As Boolean = False
        Try

            Dim pArray As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim parameter As IGPParameter = pArray.Element(0)
            inputValue = parameter.Value

            If TypeOf inputValue Is IGPVariable Then
                inputValue = gpUtil.UnpackGPValue(inputValue)
            End If
            Dim queryfilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' Fills inputFeatureClass and queryfilter through their by-reference arguments.
            gpUtil.DecodeFeatureLayer(inputValue, inputFeatureClass, queryfilter)

            parameter = pArray.Element(1)
            inputValue = parameter.Value
            If TypeOf inputValue Is IGPVariable Then
                inputValue = gpUtil.UnpackGPValue(inputValue)
            End If

            Dim pathname As String
            pathname = inputValue.GetAsText
            ' The environment manager is cast to read the overwrite flag used just below.
            Dim gpTools As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the overwrite setting is on, once the checks
            ' below have passed; otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            If gpUtil.Exists(inputValue) Then
                If gpTools.OverwriteOutput Then
                    pOutVal = inputValue
                Else
                    message.AddError(2, pathname & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            parameter = pArray.Element(2)
            inputValue = parameter.Value
            If TypeOf inputValue Is IGPVariable Then
                inputValue = gpUtil.UnpackGPValue(inputValue)
            End If

            Dim sfields As Dictionary(Of String, String)
            sfields = New Dictionary(Of String, String)
            Dim sorttable As ESRI.ArcGIS.Geoprocessing.IGPValueTable
            sorttable = inputValue

            Dim fieldName As String
            Dim sortOrder As String
            Dim m As Integer
            Dim inValue0 As IGPValue
            Dim objGPStringValue As IGPValue
            Dim inputOrder As Boolean
            Dim outputDS As IFeatureClass
            Dim messageText As String
            Dim exitCode As String

            ' Rows with an empty field or an empty order are skipped. For a repeated field the
            ' first order wins, e.g. rows (F, o1) and (F, o2) yield F mapped to o1.
            For m = 0 To sorttable.RecordCount - 1
                inValue0 = sorttable.GetValue(m, 0)
                If Not inValue0.IsEmpty Then
                    fieldName = inValue0.GetAsText
                    objGPStringValue = sorttable.GetValue(m, 1)
                    If Not objGPStringValue.IsEmpty Then
                        sortOrder = objGPStringValue.GetAsText
                        If Not sfields.ContainsKey(fieldName) Then
                            sfields.Add(fieldName, sortOrder)
                        End If
                    End If
                End If
            Next

            ' If either this arithmetic check on lookup table entries or the license validation
            ' fails, an exit code message is shown and the run stops before any existing output is
            ' deleted.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Error Message
                inputOrder = NativeMethods.ShowExitCode(ResourceLoader.GetString(148))

                Exit Sub

            ElseIf Not KeyTable.ValidateLicense(KeyTable.LicenseKey()) Then

                'Error Message
                Dim retCode As Boolean = NativeMethods.ShowExitCode(ResourceLoader.GetString(148))
                Exit Sub

            End If

            ' Deletion happens only after every check has passed, so a run stopped earlier leaves
            ' an existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pathname & ResourceLoader.GetString(153542))
                gpUtil.Delete(pOutVal)
            End If

            messageText = ResourceLoader.GetString(155425)
            exitCode = DisplayName
            ' bMessageShown is set right after the first dialog call, so the catch block only
            ' sends the closing message when a dialog was actually started.
            inputOrder = DialogHelper.ShowOperationMessage(ResourceLoader.GetString(155480), exitCode, True)
            bMessageShown = True

            ' SortShapes receives the decoded feature class, the output path text and the
            ' field-to-order dictionary.
            outputDS = BufferBuilder.SortShapes(inputFeatureClass, pathname, sfields)

            ' A Nothing result is treated as failure: an error is added and the failure message is
            ' shown. The same closing call (resource 54036, empty label, False) follows both
            ' outcomes.
            If outputDS Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & exitCode & messageText)
                inputOrder = DialogHelper.ShowOperationMessage(ResourceLoader.GetString(54021), exitCode, True)
                inputOrder = DialogHelper.ShowOperationMessage(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                inputOrder = DialogHelper.ShowOperationMessage(ResourceLoader.GetString(54127), exitCode, True)
                inputOrder = DialogHelper.ShowOperationMessage(ResourceLoader.GetString(54036), "", False)
            End If


        Catch
            ' Any exception becomes one error carrying Err.Description, and the closing dialog
            ' call is repeated only if the progress message was already shown.
            message.AddError(2, ResourceLoader.GetString(160065) & Err.Description)
            If bMessageShown Then DialogHelper.ShowOperationMessage(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

#End Region


End Class
End Namespace
