' Defines a geoprocessing tool that builds Thiessen polygons from an input feature layer into an
' output feature class. ParameterInfo declares five parameters in a fixed order, and both Validate
' and Execute read values by that same index, so the order is a contract between all three.
' Validate runs the framework's generic checks first and then adds per-parameter checks: it
' normalizes paths, prebuilds a polygon schema for an output that has an alias name, and rejects a
' negative or missing number. Execute unpacks the values, applies the overwrite setting and the
' license checks, and only then deletes any existing output. It then calls BuildTheissenPolygons
' and reports the outcome through messages and the status bar.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' Exposes its metadata through the IGPFunction properties, while the work happens in Validate and
''' Execute.
''' </summary>
Public Class LORBEVANBuildThiessen
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value that Validate and Execute both overwrite for each parameter they read, so
    ''' nothing in it outlives the current parameter.
    ''' </summary>
    Dim pParameter As IGPValue
    ''' <summary>
    ''' Set by Validate from ParameterInfo when empty. Execute reads the values array of the run
    ''' from a local array.
    ''' </summary>
    Dim paraArray As IArray
    ''' <summary>
    ''' Shared helper that unpacks, packs, decodes, tests existence of and deletes geoprocessing
    ''' values for both Validate and Execute.
    ''' </summary>
    Dim m_Utilities As New GPUtilities


#Region "IGPToolBackground Members"

    ''' <summary>
    ''' Any value assigned is discarded, so the getter's answer always comes from the native call.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#End Region

#Region "IGPFunction Members"

    ''' <summary>
    ''' The display name reads "Generate Thiessen polygons".
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "生成Thiessen多边形"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(App.NameFactory.GetFunctionName(19), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1132
        End Get
    End Property

    ''' <summary>
    ''' The help file is looked up in the application's own directory, so the path depends on where
    ''' the assembly runs from.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath + "\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "/metadata/GP/FunctionsDefaultZh.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "BuildThiessen"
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
        Return App.KeyTable.CheckGPLicense()
    End Function

    ''' <summary>
    ''' Builds a fresh array on every read, holding the input layer, output feature class, a
    ''' boolean, a double and a second boolean, at indexes 0 to 4. If any step throws, the caller
    ''' gets Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim arparameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' Index 0 is the only parameter whose value type is a feature layer, and Execute
                ' decodes it into a feature class plus a query filter.
                Dim paraInputLayer As IGPParameterEdit = New GPParameter
                paraInputLayer.DataType = New GPFeatureLayerType
                paraInputLayer.Value = New GPFeatureLayer
                paraInputLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paraInputLayer.DisplayName = "代码文件"
                paraInputLayer.Name = "in_codefeatureclass"
                paraInputLayer.Enabled = True
                paraInputLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                arparameters.Add(paraInputLayer)

                ' Index 1 is the output. Validate may repack its value with a polygon schema, and
                ' Execute reads its text as the target path.
                Dim paraoucpfeafile As IGPParameterEdit = New GPParameter
                paraoucpfeafile.DataType = New DEFeatureClassType
                paraoucpfeafile.Value = New DEFeatureClass
                paraoucpfeafile.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paraoucpfeafile.DisplayName = "输出泰森多边形文件"
                paraoucpfeafile.Enabled = True
                paraoucpfeafile.Name = "out_buildfeatureclass"
                paraoucpfeafile.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                arparameters.Add(paraoucpfeafile)

                ' Index 2 decides in Execute whether index 3 must hold a number, and in Validate
                ' whether an empty index 3 is an error.
                Dim parabooeffset As IGPParameterEdit = New GPParameter
                parabooeffset.DataType = New GPBooleanType
                parabooeffset.Value = New GPBoolean
                parabooeffset.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parabooeffset.DisplayName = "是否进行字段更新"
                parabooeffset.Enabled = True
                parabooeffset.Name = "boolean_addselect"
                parabooeffset.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arparameters.Add(parabooeffset)

                ' Index 3 is the number handed to the polygon builder. Validate rejects negative
                ' values, and Execute replaces it with 0 when index 2 is false.
                Dim paradouoffset As IGPParameterEdit = New GPParameter
                paradouoffset.DataType = New GPDoubleType
                paradouoffset.Value = New GPDouble
                paradouoffset.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paradouoffset.DisplayName = "更新数字大小"
                paradouoffset.Enabled = True
                paradouoffset.Name = "double_updatebuff"
                paradouoffset.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arparameters.Add(paradouoffset)

                ' Index 4 is passed to the polygon builder as its boolean argument. Validate also
                ' uses it to choose between copying the input fields and creating a minimal field
                ' set.
                Dim parabooeffsetside As IGPParameterEdit = New GPParameter
                parabooeffsetside.DataType = New GPBooleanType
                parabooeffsetside.Value = New GPBoolean
                parabooeffsetside.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parabooeffsetside.DisplayName = "是否将代码文件加入地图"
                parabooeffsetside.Enabled = True
                parabooeffsetside.Name = "boolean_addlayer"
                parabooeffsetside.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arparameters.Add(parabooeffsetside)

                Return arparameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Starts from the framework's validation messages and then replaces the message for a single
    ''' parameter wherever a local rule fails. Any exception, including CDbl failing on non-numeric
    ''' text at index 3, is turned into one generic error message.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim ret As IGPMessages = New GPMessages
        Try
            'System Integry Check
            App.NativeMethods.CheckResolve()

            ' paraArray keeps the parameter definitions; Execute does not replace it.
            If paraArray Is Nothing Then paraArray = Me.IGPFunction_ParameterInfo
            ' Checks the values against the stored definitions and returns one message per
            ' parameter, which the loop below overwrites by index through ReplaceError.
            ret = m_Utilities.InternalValidate(paraArray, paramvalues, updateValues, True, envMgr)

            'Initial Parameter
            Dim in_codefeaclass, out_buildfea As String
            Dim boolean_addlayer As Boolean
            Dim aliasName As String
            Dim bEdgeMatch As Boolean
            Dim gpboolean As IGPBoolean
            Dim dFeatureDataset As IGPParameter
            Dim edgeMatchValue As IGPValue
            Dim indataset As IDETable
            Dim copyFields As IClone
            Dim fieldIndex As Long
            Dim pNewField As IFieldEdit
            Dim pOutFields As IFieldsEdit
            Dim pOutFeaClass As IDEFeatureClass
            Dim pOutValue As IGPValue

            ' Walks the parameters in index order. Index 2 is read before index 3, so
            ' boolean_addlayer is already set by the time the empty check on index 3 needs it.
            For i As Integer = 0 To paraArray.Count - 1
                Dim para As IGPParameter = paraArray.Element(i)
                Dim parameter As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                ' Values may arrive wrapped as variables, so each one is unpacked before being
                ' tested for emptiness or read.
                pParameter = m_Utilities.UnpackGPValue(parameter)


                Dim currentGPMessage As IGPMessage = ret.GetMessage(i)
                If Not pParameter.IsEmpty Then


                    If i = 0 Then
                        ' The text is read only if the dataset exists. Otherwise in_codefeaclass
                        ' stays unset and is not used later in the loop.
                        If m_Utilities.Exists(pParameter) Then
                            in_codefeaclass = pParameter.GetAsText
                            ' Only text containing a semicolon goes through the normalizer; plain
                            ' paths are kept as typed.
                            If in_codefeaclass.Contains(";") Then in_codefeaclass = App.PathNormalizer.Normalize(in_codefeaclass)
                        End If

                    ElseIf i = 1 Then
                        'If the out_put_feaclass has an alias,get the exactfeaclass anme
                        out_buildfea = pParameter.GetAsText
                        If out_buildfea.Contains(";") Then out_buildfea = App.PathNormalizer.Normalize(out_buildfea)
                        ' Schema prebuilding is skipped entirely when no alias name is found, and
                        ' the output value is then left as the user entered it.
                        aliasName = App.FieldHelper.GetAliasFeatureClassName(out_buildfea)
                        If Not aliasName = String.Empty Then
                            ' Reads index 4 directly from paramvalues, out of loop order, because
                            ' the output schema for index 1 depends on it.
                            dFeatureDataset = paramvalues.Element(4)
                            edgeMatchValue = m_Utilities.UnpackGPValue(dFeatureDataset)
                            gpboolean = CType(edgeMatchValue, IGPBoolean)
                            bEdgeMatch = gpboolean.Value
                            ' When the flag is true, the output takes a clone of the input table's
                            ' field collection, so editing the output fields cannot change the
                            ' input definition.
                            If bEdgeMatch = True Then
                                Dim inputParam As IGPParameter = paramvalues.Element(0)
                                Dim inputValue As IGPValue = m_Utilities.UnpackGPValue(inputParam)
                                indataset = m_Utilities.DecodeDETable(inputValue)
                                Dim indatasetclass As IDEFeatureClass = indataset
                                Dim inFields As IFieldsEdit = indataset.Fields
                                copyFields = inFields
                                pOutFields = copyFields.Clone
                            Else
                                ' A new Fields collection is empty, so FindField returns -1 and
                                ' the single integer field named by the resource string is always
                                ' added.
                                pOutFields = New Fields
                                fieldIndex = pOutFields.FindField(App.ResourceLoader.GetString(64580))
                                If fieldIndex = -1 Then
                                    pNewField = New Field
                                    pNewField.Name = App.ResourceLoader.GetString(64580)
                                    pNewField.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFields.AddField(pNewField)
                                End If
                            End If
                            ' Clones the output value rather than editing it in place, sets the
                            ' shape type to polygon, attaches the chosen fields and packs the
                            ' clone back into the parameter.
                            copyFields = pParameter
                            pOutValue = copyFields.Clone
                            pOutFeaClass = pOutValue
                            pOutFeaClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            indataset = pOutFeaClass
                            indataset.Fields = pOutFields
                            pOutValue = indataset
                            m_Utilities.PackGPValue(pOutValue, parameter)
                        End If

                    ElseIf i = 2 Then
                        ' The value is kept in a local so that the later check on index 3 can use
                        ' it.
                        boolean_addlayer = CType(pParameter, IGPBoolean).Value

                    ElseIf i = 3 Then
                        ' For example, "-1" triggers the error, while "0" and "2.5" pass.
                        If CDbl(pParameter.GetAsText) < 0 Then
                            ret.ReplaceError(i, 2, para.DisplayName + ":更新数字的值不能为负数，请重新输入")
                        End If

                    ElseIf i = 4 Then
                    End If
                Else
                    ' An empty index 3 is reported only when index 2 is true. With index 2 false,
                    ' Execute uses 0, so an empty value is allowed.
                    If i = 3 Then
                        If boolean_addlayer Then
                            ret.ReplaceError(i, 2, "更新数字的值不能为空，请重新输入")
                        End If
                    End If
                End If
            Next


            Return ret
        Catch ex As Exception
            ' Err.Description gives the text of the caught exception, so the message names the
            ' actual failure.
            ret.AddError(2, "验证单元参数发生错误:" + Err.Description + "请检查参数设置")
            Return ret
        End Try
    End Function

    ''' <summary>
    ''' Reads the values through a local array that shadows the field, unpacks every parameter
    ''' before any side effect, and returns early with an error message when a check fails. The
    ''' order of steps keeps an existing output intact until every check has passed.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Records whether the status bar was opened, so that the exception handler closes it only
        ' in that case.
        Dim bProgressOpen As Boolean = False
        Try
            'Initial Parameter
            Dim in_codefeaclass As IFeatureClass = Nothing
            Dim in_codefeaclassName As String
            Dim out_buildname As IFeatureClass = Nothing
            Dim boolean_updatelength As Boolean
            Dim double_updatelength As Double
            Dim boolean_addlayer As Boolean

            Dim paraArray As IArray = paramvalues

            'Extract paramvalue 1 in_node
            pParameter = CType(paraArray.Element(0), IGPParameter).Value
            ' Each parameter value is unpacked only when it is a variable; literal values are used
            ' directly.
            If TypeOf pParameter Is IGPVariable Then pParameter = m_Utilities.UnpackGPValue(pParameter)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills in_codefeaclass and pQueryFilter through ByRef arguments. The filter is not
            ' used afterwards.
            m_Utilities.DecodeFeatureLayer(pParameter, in_codefeaclass, pQueryFilter)

            'CheckEvnSet
            pParameter = CType(paraArray.Element(1), IGPParameter).Value
            If TypeOf pParameter Is IGPVariable Then pParameter = m_Utilities.UnpackGPValue(pParameter)
            ' Despite the name, this holds the output path from index 1, and it is passed to the
            ' builder as the name of the output.
            in_codefeaclassName = pParameter.GetAsText
            Dim GPEnvmt As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only noted here. Deleting it waits until the remaining
            ' parameters and the license have passed.
            If m_Utilities.Exists(pParameter) Then

                ' With overwrite disabled, the run stops before anything is changed.
                If GPEnvmt.OverwriteOutput = True Then
                    pOutVal = pParameter
                Else
                    message.AddError(2, in_codefeaclassName + "  文件已存在，且环境设置为不能覆盖文件，请检查！")
                    Return
                End If
            End If

            'Extract paramvalue 2 copy boolean
            pParameter = CType(paraArray.Element(2), IGPParameter).Value
            If TypeOf pParameter Is IGPVariable Then pParameter = m_Utilities.UnpackGPValue(pParameter)
            ' Read as a boolean without any further check, which relies on Validate and the
            ' parameter type having produced an IGPBoolean.
            Dim gp_Boolean_addlayer As IGPBoolean = pParameter
            boolean_addlayer = gp_Boolean_addlayer.Value

            'Extract paramvalue 3 copyfield
            pParameter = CType(paraArray.Element(3), IGPParameter).Value
            If TypeOf pParameter Is IGPVariable Then pParameter = m_Utilities.UnpackGPValue(pParameter)
            ' For example, index 2 true with text "2.5" gives 2.5, while "abc" ends the run with
            ' an error. With index 2 false, 0 is used regardless of the text.
            If boolean_addlayer Then
                If Not IsNumeric(pParameter.GetAsText) Then
                    message.AddError(2, "更新数字的值应为数字，请重新输入")
                    Return
                Else
                    double_updatelength = pParameter.GetAsText
                End If
            Else
                double_updatelength = 0
            End If

            'Extract paramvalue 4 editcopyboolean
            pParameter = CType(paraArray.Element(4), IGPParameter).Value
            If TypeOf pParameter Is IGPVariable Then pParameter = m_Utilities.UnpackGPValue(pParameter)
            ' This flag is passed unchanged as the fourth argument to BuildTheissenPolygons.
            Dim gp_Boolean_update As IGPBoolean = pParameter
            boolean_updatelength = gp_Boolean_update.Value

            ' Both branches can end the run after showing the same resource message. The second
            ' branch runs only when the lookup sum equals 10.
            If Not (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10) Then
                Dim issl As Boolean = App.NativeMethods.ShowLicenseMessage(App.ResourceLoader.GetString(148))
                Return

            Else
                If Not App.KeyTable.IsValidLicense(App.KeyTable.GetLicense()) Then
                    Dim tSet As Boolean = App.NativeMethods.ShowLicenseMessage(App.ResourceLoader.GetString(148))
                    Return
                End If
            End If

            ' Reached only after every check above has passed, so an existing output is removed
            ' only when a build is about to start.
            If pOutVal IsNot Nothing Then
                message.AddWarning(in_codefeaclassName + "  文件已存在，将覆盖该文件")
                m_Utilities.Delete(pOutVal)
            End If

            Dim StatusString As String = String.Empty
            Dim caption As String = "生成泰森多边形"

            ' Sets bProgressOpen right after opening the status bar, so any later exception still
            ' gets the bar closed.
            App.DialogHelper.SetGeoprocessStatusBar(App.ResourceLoader.GetString(54010), caption, True)
            bProgressOpen = True
            Dim blean As Boolean
            ' StatusString is passed ByRef and collects the builder's detail text, which is
            ' appended to the error message on failure.
            out_buildname = App.AppPaths.BuildTheissenPolygons(in_codefeaclass, in_codefeaclassName, double_updatelength, boolean_updatelength, StatusString)
            ' A Nothing result means the build failed. The error is logged and the status bar is
            ' updated, then closed, before returning.
            If out_buildname Is Nothing Then
                message.AddError(2, "导入文件失败!" + caption + StatusString)
                blean = App.DialogHelper.SetGeoprocessStatusBar("导入文件失败!", caption, True)
                blean = App.DialogHelper.SetGeoprocessStatusBar(App.ResourceLoader.GetString(54036), "", False)
                Return
            Else

                ' On success, a completion text is shown before the bar is closed, matching the
                ' sequence used on the failure path.
                blean = App.DialogHelper.SetGeoprocessStatusBar("完成导入", caption, True)
                blean = App.DialogHelper.SetGeoprocessStatusBar(App.ResourceLoader.GetString(54036), "", False)

            End If
        Catch ex As Exception
            message.AddError(2, "生成Thiessen多边形异常" + Err.Description)
            ' Closes the bar only if it was opened, and the error text comes from Err.Description
            ' of the caught exception.
            If bProgressOpen Then App.DialogHelper.SetGeoprocessStatusBar(App.ResourceLoader.GetString(54036), "", False)
            Return
        End Try
    End Sub


#End Region
End Class
End Namespace
