' Defines a geoprocessing tool that turns a point feature class into a polygon feature class of
' rectangles. ParameterInfo builds six parameters: the input point layer, the output feature
' class, three numeric fields of the input, and a choice from a coded list. Validate caches that
' list, lets the GP utilities run the generic checks, and then rewrites the output's schema as
' polygons that carry the input's fields. Execute reads the same six values by position, handles
' an output that already exists, checks the license and passes everything to
' App.OutputBuilder.CreateRectanglesFromPoints. All three rely on the parameter order fixed in
' ParameterInfo, and m_pParamFeatureLayer is reused as a scratch slot for whichever value is being
' read.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' Geoprocessing function to create rectangles from points.
''' </summary>
Public Class LORBEVANPointsToRectangles
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

#Region "Private variables"

    ' The featurelayer parameter value
    Private m_pParamFeatureLayer As IGPValue

    ' The parameterinfo
    Private m_paramvalues As IArray

    ' The GP utilities
    Private m_gpUtilities As IGPUtilities = New GPUtilities

#End Region

#Region "Function properties"

    ''' <summary>
    ''' Determines if the GP tool can be ran in background.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The value is fetched from App.NativeMethods on every read; the setter below discards
            ' whatever is assigned, so the framework cannot change the flag.
            Return App.NativeMethods.IsBackgroundEnabled()
        End Get
        Set(value As Boolean)
        End Set
    End Property

#End Region

#Region "IGPFunction Properties"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute reuses this display name as the tool name in its status texts and error
            ' messages.
            IGPFunction_DisplayName = App.ResourceLoader.GetString(39600)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return App.NameFactory.GetToolNameObject(103)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1099
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory with a resource string appended directly,
            ' so no separator is added here; the resource string must begin with any separator it
            ' needs.
            IGPFunction_HelpFile = App.AppServices.ApplicationInstance.Info.DirectoryPath + App.ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = App.ResourceLoader.GetString(179583)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = App.ResourceLoader.GetString(5836)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing gives the tool no custom dialog class, so the framework's standard
            ' dialog is used.
            Return Nothing
        End Get
    End Property

#End Region

#Region "IGPFunction Methods"


    Private Function IGPFunction_GetRenderer(pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing here depends only on App.KeyTable; Execute runs its own separate license check
        ' before it does any work.
        Return App.KeyTable.IsLicensed()
    End Function

    'Sets up the dialog for the tool
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This one UID instance becomes the control CLSID of all three field parameters, so
            ' they share the same control.
            Dim UIDx As UID = New UID
            Try
                UIDx.Value = App.ResourceLoader.GetString(152444)

                ' The order of the Add calls fixes indexes 0 to 5, and Validate and Execute read
                ' parameters by those positions. Inserting or reordering a parameter means
                ' changing both methods.
                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit = New GPParameter
                Dim pParam1 As IGPParameterEdit
                Dim pParam2 As IGPParameterEdit
                Dim pParam3 As IGPParameterEdit
                Dim pParam4 As IGPParameterEdit
                Dim pDEFeatureClassDomain As IGPFieldDomain

                'Input point featureclass
                Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain limits the input to point geometry, so line and polygon layers are
                ' rejected before Execute runs.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFeatureClassDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(153949)
                ' This name is the same resource string that the three field parameters pass to
                ' AddDependency, so the two must stay equal for their field lists to fill.
                pParam.Name = App.ResourceLoader.GetString(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'Output featureclass
                pParam1 = New GPParameter
                ' The output is a DE feature class value; Validate replaces its shape type and
                ' fields once the input is known.
                pParam1.DataType = New DEFeatureClassType
                pParam1.Value = New DEFeatureClass
                pParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam1.DisplayName = App.ResourceLoader.GetString(154003)
                pParam1.Enabled = True
                pParam1.Name = App.ResourceLoader.GetString(154044)
                pParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam1)

                'First field
                pParam2 = New GPParameter
                pParam2.DataType = New FieldType
                pDEFeatureClassDomain = New GPFieldDomain
                ' Each field parameter accepts only the four numeric field types: double, integer,
                ' single and small integer.
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pParam2.Domain = pDEFeatureClassDomain
                pParam2.Value = New Field
                pParam2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam2.DisplayName = App.ResourceLoader.GetString(179638)
                pParam2.Enabled = True
                ' Depending on the input parameter's name makes the field picker list the input
                ' layer's fields and refresh when the input changes.
                pParam2.AddDependency(App.ResourceLoader.GetString(153976))
                pParam2.Name = App.ResourceLoader.GetString(179661)
                pParam2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam2.ControlCLSID = UIDx
                pParamArray.Add(pParam2)

                'Second field
                pParam3 = New GPParameter
                pParam3.DataType = New FieldType
                ' A new domain object is created for each field parameter, so each parameter has
                ' its own domain.
                pDEFeatureClassDomain = New GPFieldDomain
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pParam3.Domain = pDEFeatureClassDomain
                pParam3.Value = New Field
                pParam3.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam3.DisplayName = App.ResourceLoader.GetString(179684)
                pParam3.Enabled = True
                pParam3.AddDependency(App.ResourceLoader.GetString(153976))
                pParam3.Name = App.ResourceLoader.GetString(179709)
                pParam3.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam3.ControlCLSID = UIDx
                pParamArray.Add(pParam3)

                'Third field
                pParam4 = New GPParameter
                pParam4.DataType = New FieldType
                pDEFeatureClassDomain = New GPFieldDomain
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pDEFeatureClassDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pParam4.Domain = pDEFeatureClassDomain
                pParam4.Value = New Field
                pParam4.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam4.DisplayName = App.ResourceLoader.GetString(179734)
                pParam4.Enabled = True
                pParam4.AddDependency(App.ResourceLoader.GetString(153976))
                pParam4.Name = App.ResourceLoader.GetString(174441)
                pParam4.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam4.ControlCLSID = UIDx
                pParamArray.Add(pParam4)

                'Option list
                Dim pParam6 As IGPParameterEdit = New GPParameter
                pParam6.DataType = New GPStringType
                pParam6.Value = New GPString
                pParam6.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam6.DisplayName = App.ResourceLoader.GetString(179757)
                pParam6.Enabled = True
                pParam6.Name = App.ResourceLoader.GetString(179774)
                pParam6.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim pcvDomain As IGPCodedValueDomain = New GPCodedValueDomain
                ' Each code equals its display text, so the chosen value's text matches these same
                ' resource strings, and Execute compares against them. There are five choices in
                ' all.
                pcvDomain.AddStringCode(App.ResourceLoader.GetString(57565), App.ResourceLoader.GetString(57565))
                pcvDomain.AddStringCode(App.ResourceLoader.GetString(57584), App.ResourceLoader.GetString(57584))
                pcvDomain.AddStringCode(App.ResourceLoader.GetString(57603), App.ResourceLoader.GetString(57603))
                pcvDomain.AddStringCode(App.ResourceLoader.GetString(57624), App.ResourceLoader.GetString(57624))
                pcvDomain.AddStringCode(App.ResourceLoader.GetString(9158), App.ResourceLoader.GetString(9158))
                pParam6.Domain = pcvDomain
                pParamArray.Add(pParam6)
                Return pParamArray
            Catch
                ' Any failure while building the list returns Nothing. Validate then stores no
                ' definitions, fails on them and reports the fault through its own Catch.
                Return Nothing
            End Try
        End Get
    End Property

    'Validates the values

    Private Function IGPFunction_Validate(paramvalues As IArray, ByVal updateValues As Boolean, pEnvMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFeatClass As IFeatureClass = Nothing
        Dim retval As IGPMessages = New GPMessages
        Try
            ' The license is initialised on every validation call, before any parameter is
            ' examined.
            App.NativeMethods.InitializeLicense()

            'Update the parameters
            If m_paramvalues Is Nothing Then m_paramvalues = Me.IGPFunction_ParameterInfo
            ' The definitions are built only once and kept in m_paramvalues. InternalValidate
            ' checks the caller's values against them and returns one message per parameter, and
            ' the ReplaceError calls below overwrite those messages by index.
            retval = m_gpUtilities.InternalValidate(Me.m_paramvalues, paramvalues, updateValues, True, pEnvMgr)

            'Check each parameter
            For i = 0 To m_paramvalues.Count - 1
                ' The index i addresses both the cached definitions and the caller's values, so
                ' both arrays must follow the ParameterInfo order.
                Dim pParam As IGPParameter = m_paramvalues.Element(i)
                Dim pValue As IGPParameter = paramvalues.Element(i)
                ' Unpacking resolves a variable into its underlying value. m_pParamFeatureLayer is
                ' overwritten on every pass and keeps no meaning between iterations.
                m_pParamFeatureLayer = m_gpUtilities.UnpackGPValue(pValue)
                Dim pMes As IGPMessage = retval.GetMessage(i)

                'Check the existence prior to using the parameter value
                If Not m_pParamFeatureLayer.IsEmpty Then
                    ' Empty values skip all specific checks, and only indexes 0 and 1 have any.
                    ' Branches 2 to 5 are empty.
                    If i = 0 Then
                        If Me.m_gpUtilities.Exists(m_pParamFeatureLayer) Then
                            Dim strInput As String = m_pParamFeatureLayer.GetAsText
                            If strInput.Contains(App.ResourceLoader.GetString(53818)) Then strInput = App.PathNormalizer.AddQuote(strInput)
                        End If
                    ElseIf i = 1 Then
                        Dim strOutput As String = m_pParamFeatureLayer.GetAsText
                        If strOutput.Contains(App.ResourceLoader.GetString(53818)) Then strOutput = App.PathNormalizer.AddQuote(strOutput)

                        ' The name taken from the output text decides which field rule applies. An
                        ' empty name leaves the output value untouched.
                        Dim outname As String = App.FieldHelper.GetNameFromString(strOutput)
                        If outname <> String.Empty Then
                            Dim pParam99 As IGPParameter = paramvalues.Element(0)
                            Dim pParamFeatureLayer99 As IGPValue = Me.m_gpUtilities.UnpackGPValue(pParam99)
                            ' The input is decoded from parameter 0 while index 1 is checked, so
                            ' the output schema always follows the current input.
                            Dim inDETable As IDETable = Me.m_gpUtilities.DecodeDETable(pParamFeatureLayer99)

                            ' When the input cannot be decoded as a DE table, Exit For ends the
                            ' loop and the InternalValidate messages are returned unchanged.
                            If inDETable Is Nothing Then
                                'Empty table get out of here
                                Exit For
                            End If

                            Dim inDEFeatureClass As IDEFeatureClass = inDETable
                            Dim fieldsEdit As IFieldsEdit = inDETable.Fields
                            ' The input's field set is cloned, so the edits below change only the
                            ' copy and never the input's own fields.
                            Dim clone As IClone = fieldsEdit
                            Dim outFieldsEdit As IFieldsEdit = clone.Clone

                            Dim pOutFields As IFields = Nothing
                            ' There are three outcomes. One name uses EnsureRequiredFields. Two
                            ' other names go through the append check and CopyRequiredFields. Any
                            ' other name marks the output parameter as an error and stops
                            ' validation.
                            If outname = App.ResourceLoader.GetString(62093) Then
                                pOutFields = App.FieldHelper.EnsureRequiredFields(outFieldsEdit, Nothing)
                            Else
                                If outname = App.ResourceLoader.GetString(66182) Or outname = App.ResourceLoader.GetString(62112) Then
                                    Dim canappend As Boolean = True

                                    ' CanAppend fills canappend by reference. The error is raised
                                    ' only when the call returns True and the flag is False; if
                                    ' the call returns False, copying continues as if appending
                                    ' were allowed.
                                    If App.FieldHelper.CanAppend(strOutput, canappend) Then
                                        If canappend = False Then
                                            ' The InternalValidate message at index i is replaced
                                            ' by an error of severity code 2, whose text is the
                                            ' parameter's display name plus a resource suffix.
                                            retval.ReplaceError(i, 2, pParam.DisplayName + App.ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pOutFields = App.FieldHelper.CopyRequiredFields(outFieldsEdit)
                                Else
                                    retval.ReplaceError(i, 2, pParam.DisplayName + App.ResourceLoader.GetString(155366))
                                    Exit For
                                End If
                            End If

                            ' When the helper returns Nothing, the cloned input fields are kept as
                            ' the output fields.
                            If (pOutFields IsNot Nothing) Then
                                outFieldsEdit = pOutFields
                            End If

                            'Create a new table and just edit the schema to be polygon
                            Dim pIdx As Long = outFieldsEdit.FindField(App.ResourceLoader.GetString(64580))
                            If (pIdx = -1) Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name = App.ResourceLoader.GetString(64580)
                                pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                outFieldsEdit.AddField(pField)
                            End If
                            ' The output value is cloned, the clone's shape type is set to polygon
                            ' and the new fields are applied. PackGPValue then writes it back into
                            ' the caller's parameter, so the updated schema is visible downstream
                            ' before Execute runs.
                            clone = CType(m_pParamFeatureLayer, IClone)
                            Dim outParamFeatureLayer As IGPValue = clone.Clone

                            inDEFeatureClass = outParamFeatureLayer
                            inDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            inDETable = inDEFeatureClass

                            inDETable.Fields = outFieldsEdit
                            outParamFeatureLayer = inDETable
                            m_gpUtilities.PackGPValue(outParamFeatureLayer, pValue)
                        End If

                    ElseIf i = 2 Then
                        'Add parameter specific validation 
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                    ElseIf i = 5 Then
                    End If
                End If
            Next
            Return (retval)
        Catch
            ' Any exception becomes one error of code 2, with Err.Description between two resource
            ' strings. It is returned along with any messages already gathered.
            retval.AddError(2, App.ResourceLoader.GetString(153516) + Err.Description + App.ResourceLoader.GetString(153523))
            Return (retval)
        End Try
    End Function

    'Executes the script
    Private Sub IGPFunction_Execute(paramvalues As IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFeatureClass As IFeatureClass = Nothing
        Try
            ' This local array shadows the field of the same name, so Execute uses only the values
            ' passed in and does not depend on Validate having cached definitions.
            Dim m_paramvalues As IArray = paramvalues
            Dim pParam As IGPParameter = m_paramvalues.Element(0)
            m_pParamFeatureLayer = pParam.Value
            Dim pQueryFilter As IQueryFilter = Nothing
            ' A value may arrive as a GP variable. Unpacking first gives the real value, and every
            ' parameter below follows the same pattern.
            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)
            ' DecodeFeatureLayer fills pInputFeatureClass and pQueryFilter by reference; the
            ' filter is not used afterwards.
            m_gpUtilities.DecodeFeatureLayer(m_pParamFeatureLayer, pInputFeatureClass, pQueryFilter)

            'Output
            pParam = m_paramvalues.Element(1)
            m_pParamFeatureLayer = pParam.Value
            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)

            ' strMeasureUnit holds the output's text. It is passed on as the output argument and
            ' used in messages about the output.
            Dim strMeasureUnit As String = m_pParamFeatureLayer.GetAsText
            Dim gpSettings As IGeoProcessorSettings
            gpSettings = envMgr

            'Make sure the output does not exist already
            Dim pOutVal As IGPValue = Nothing
            ' If the output already exists and overwriting is on, it is only remembered here and
            ' deleted later, after both license checks pass. Without overwrite, an error is added
            ' and Execute returns before the remaining parameters are read.
            If Me.m_gpUtilities.Exists(m_pParamFeatureLayer) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = m_pParamFeatureLayer
                Else
                    message.AddError(2, strMeasureUnit + App.ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            pParam = m_paramvalues.Element(2)
            m_pParamFeatureLayer = pParam.Value
            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)
            ' Indexes 2, 3 and 4 each give one field name as text, in the order the three field
            ' parameters were defined.
            Dim strImpfield1 As String = m_pParamFeatureLayer.GetAsText

            pParam = m_paramvalues.Element(3)
            m_pParamFeatureLayer = pParam.Value

            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)
            Dim strPointsSelected As String = m_pParamFeatureLayer.GetAsText

            pParam = m_paramvalues.Element(4)
            m_pParamFeatureLayer = pParam.Value
            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)
            Dim pFeatureClassName As String = m_pParamFeatureLayer.GetAsText

            pParam = m_paramvalues.Element(5)
            m_pParamFeatureLayer = pParam.Value
            If TypeOf m_pParamFeatureLayer Is IGPVariable Then m_pParamFeatureLayer = Me.m_gpUtilities.UnpackGPValue(m_pParamFeatureLayer)
            Dim strUnit As String = m_pParamFeatureLayer.GetAsText

            ' The chosen option's text is mapped to a second resource string. Any text not
            ' matching the first four options, the fifth option included, ends in the else branch
            ' and keeps the fifth option's own string.
            If strUnit = App.ResourceLoader.GetString(57565) Then
                strUnit = App.ResourceLoader.GetString(63444)
            ElseIf strUnit = App.ResourceLoader.GetString(57584) Then
                strUnit = App.ResourceLoader.GetString(63449)
            ElseIf strUnit = App.ResourceLoader.GetString(57603) Then
                strUnit = App.ResourceLoader.GetString(63454)
            ElseIf strUnit = App.ResourceLoader.GetString(57624) Then
                strUnit = App.ResourceLoader.GetString(63459)
            Else
                strUnit = App.ResourceLoader.GetString(9158)
            End If

            ' When twice the entry at position 5 plus the entries at positions 2 and 9 of
            ' App.LookupTables.Offsets does not equal 10, a message box is shown and Execute exits
            ' without adding any GP message.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The license key check also ends with a message box and no GP error. Both checks run
            ' before any existing output is deleted, so a failed check leaves that output in
            ' place.
            If App.KeyTable.CheckLicense(App.KeyTable.GetLicenseKey()) = False Then
                App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(strMeasureUnit + App.ResourceLoader.GetString(153542))
                ' The existing output is deleted only after a warning is logged, and before the
                ' new output is built, so a failed build leaves no output at all.
                Me.m_gpUtilities.Delete(pOutVal)
            End If

            Dim pOutFeatureClass As IFeatureClass

            Dim strErrorSuffix As String = App.ResourceLoader.GetString(155425)
            Dim pName2 As String = Me.IGPFunction_DisplayName
            Dim pDesc As String = App.ResourceLoader.GetString(155480)
            ' The status display opened here is closed on each path below by a ShowStatus call
            ' whose last argument is False.
            App.DialogHelper.ShowStatus(pDesc, pName2, True)

            Try
                ' The three field names, the output text, the class name and the mapped option are
                ' passed together with fixed literal 0 and True arguments. A result of Nothing
                ' means failure.
                pOutFeatureClass = App.OutputBuilder.CreateRectanglesFromPoints(pInputFeatureClass, strMeasureUnit, 0, True, strImpfield1, 0, True, strPointsSelected, 0, True, pFeatureClassName, strUnit)
            Catch
                ' On an exception the status display is closed first and the exception is
                ' rethrown, so the outer Catch records it as a GP error.
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
                Throw
            End Try
            ' A Nothing result adds an error built from the tool's display name, then shows a
            ' final status message and closes the display.
            If pOutFeatureClass Is Nothing Then
                message.AddError(2, App.ResourceLoader.GetString(153836) + pName2 + strErrorSuffix)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54021), pName2, True)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' On success a completion status is shown before the display is closed; no GP
                ' message is added.
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54127), pName2, True)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
            End If
        Catch
            ' Any exception from the steps above, including the rethrown one, is reduced to a
            ' single error of code 2 that carries Err.Description.
            message.AddError(2, App.ResourceLoader.GetString(179791) + Err.Description)
        End Try
    End Sub


#End Region

End Class

End Namespace
