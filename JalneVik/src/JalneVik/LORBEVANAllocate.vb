' Defines a geoprocessing tool that takes two point layers, three optional field names, two output
' feature class paths and two radius values, and passes them to FacilityAllocator.Allocate.
' ParameterInfo builds nine parameter definitions in a fixed order. Validate and Execute address
' parameters only by that position, so indices 0 through 8 must stay in step across all three.
' Validate runs the framework's internal checks, compares the spatial references of the two point
' layers, fills in the schemas of the polyline and point outputs, and rejects bad radius values.
' Execute unpacks every value, applies overwrite rules and two key checks, and deletes outputs it
' may overwrite. It then runs the allocation while reporting status through DialogHelper.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
''' whether the tool may run in the background. The fields below live on the instance, so successive
''' Validate and Execute calls share them.
''' </summary>
Public Class LORBEVANAllocate
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Cached parameter definitions. They are filled from ParameterInfo on the first Validate call
    ''' and reused afterwards, so the definitions are not rebuilt on every validation.
    ''' </summary>
    Private pArgArray As IArray
    ''' <summary>
    ''' Scratch slot for the value currently being examined. Validate and Execute overwrite it for
    ''' each parameter in turn, so it carries no meaning from one call to the next.
    ''' </summary>
    Private m_pParamValue As IGPValue
    ''' <summary>
    ''' A single GPUtilities instance serves every validate, unpack, pack, exists, decode and delete
    ''' call this tool makes.
    ''' </summary>
    Private m_pGPUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' 设置是否做加载ArcMap主应用程序或ArcCatalog应用程序的背景  如果True,GP工具的结果将会被序列化和加载到当前程序中
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The getter defers entirely to NativeMethods.BackgroundEnabled and the setter
            ' discards the assigned value, so assigning this property never changes what it
            ' returns.
            Return NativeMethods.BackgroundEnabled()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute reuses this same resource string as the caption for its status updates and
            ' error text.
            Return ResourceLoader.GetString(41795)
        End Get
    End Property 'DisplayName

    ''' <summary>
    ''' GP函数的名字
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from NameFactory using a numeric id rather than being
            ' assembled here.
            Return CType(NameFactory.CreateFunctionName(110), IName)
        End Get
    End Property 'FullName


    ''' <summary>
    ''' 为GP函数的帮助文件文件指定帮助文件的ContextId
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1002
        End Get
    End Property 'HelpContext

    ''' <summary>
    ''' 为GP函数指定一个已存在的帮助文件的路径
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory is concatenated directly with the resource string, so any
            ' path separator has to be part of that string.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property 'HelpFile

    ''' <summary>
    ''' 为GP函数指定元数据文件
    ''' </summary>
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(152409)
        End Get
    End Property 'MetadataFile

    ''' <summary>
    ''' GP函数的名字
    ''' </summary>
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6149)
        End Get
    End Property 'Name

    ''' <summary>
    ''' GP函数对话框的CLSID
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    ''' <summary>
    ''' 函数是否可用
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The framework sees whatever KeyTable.HasLicense returns; Execute performs its own
        ' separate key check before doing any work.
        Return KeyTable.HasLicense()

    End Function

    ''' <summary>
    ''' Builds the nine definitions in a fixed order. Positions 0 to 8 are what Validate and Execute
    ''' index by, so inserting or reordering an entry here shifts every index in both methods. Any
    ''' exception while building discards the partial array, and the property returns Nothing.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim paraArray As IArray
            Dim pFCDomain As IGPFeatureClassDomain
            Dim parameter As IGPParameterEdit
            Dim pUID As UID = New UIDClass
            Try
                ' This one UID object becomes the control CLSID of the three field parameters (1,
                ' 2 and 4), so all three use the same custom control.
                pUID.Value = ResourceLoader.GetString(152444)

                paraArray = New ArrayClass

                '==================0 输入参数------------点层
                parameter = New GPParameterClass
                ' Restricting the domain to point geometry makes the framework reject line or
                ' polygon layers for this input.
                pFCDomain = New GPFeatureClassDomainClass
                pFCDomain.AddType(esriGeometryType.esriGeometryPoint)
                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Domain = pFCDomain
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(152521)
                parameter.Enabled = True
                ' Parameters 1 and 2 use this name as their dependency key, so it must match the
                ' string passed to their AddDependency calls.
                parameter.Name = ResourceLoader.GetString(152558)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(parameter)

                '==================1 输入参数------------字段
                parameter = New GPParameterClass
                parameter.DataType = New FieldTypeClass
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Only integer, single, small integer and string fields are offered; double and
                ' other field types are left out of the list.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                parameter.Domain = pFieldDomain
                parameter.Value = New FieldClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(152595)
                parameter.Enabled = True
                ' Depending on parameter 0 lets the framework draw this field list from the first
                ' point layer.
                parameter.AddDependency(ResourceLoader.GetString(152558))
                parameter.Name = ResourceLoader.GetString(152634)
                ' Optional; Execute still reads its text and passes it to the allocator without
                ' any check of its own.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = pUID
                paraArray.Add(parameter)

                '==================2 输入参数------------字段
                parameter = New GPParameterClass
                parameter.DataType = New FieldTypeClass
                ' The exact domain object built for parameter 1 is reused, not a copy, so both
                ' parameters share one set of allowed field types.
                parameter.Domain = pFieldDomain
                parameter.Value = New FieldClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(152673)
                parameter.Enabled = True
                parameter.AddDependency(ResourceLoader.GetString(152558))
                parameter.Name = ResourceLoader.GetString(152712)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = pUID
                paraArray.Add(parameter)

                '==================3 输入参数------------点层
                parameter = New GPParameterClass
                ' A fresh domain object is created for the second point layer instead of reusing
                ' the first one.
                pFCDomain = New GPFeatureClassDomainClass
                pFCDomain.AddType(esriGeometryType.esriGeometryPoint)
                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Domain = pFCDomain
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(152751)
                parameter.Enabled = True
                ' Parameter 4 names this as its dependency, so its field list follows the second
                ' point layer.
                parameter.Name = ResourceLoader.GetString(152786)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(parameter)

                '==================4 输入参数------------字段
                parameter = New GPParameterClass
                parameter.DataType = New FieldTypeClass
                ' Parameter 4 gets its own domain object, holding the same four field types as
                ' parameters 1 and 2.
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                parameter.Domain = pFieldDomain
                parameter.Value = New FieldClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(152821)
                parameter.Enabled = True
                parameter.AddDependency(ResourceLoader.GetString(152786))
                parameter.Name = ResourceLoader.GetString(152860)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = pUID
                paraArray.Add(parameter)

                '==================5 输出参数------------线要素类
                parameter = New GPParameterClass
                ' The value is only a feature class description at this point; Validate later sets
                ' its shape type to polyline and attaches its field list.
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(152899)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(152952)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(parameter)

                '==================6 输出参数------------点要素类
                parameter = New GPParameterClass
                ' Validate later sets this output's shape type to point and attaches a different
                ' field list from the polyline output.
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(152999)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(153074)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(parameter)

                '==================7 输入参数 搜索半径---------长整型
                parameter = New GPParameterClass
                ' Validate rejects zero and negative values here, and Execute converts the text to
                ' an Integer.
                parameter.DataType = New GPLongTypeClass
                parameter.Value = New GPLongClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153125)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(153180)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(parameter)

                '==================8 输入参数 最大分配半径---------双精度
                parameter = New GPParameterClass
                ' Validate allows zero but rejects negative values. Execute falls back to
                ' 1000000000 when the text is not numeric, which includes leaving this optional
                ' parameter empty.
                parameter.DataType = New GPDoubleTypeClass
                parameter.Value = New GPDoubleClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153215)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(153246)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paraArray.Add(parameter)

                Return paraArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' 在调用Execute方法之前的用户输入验证参数，是为了设置工具的默认行为，一般卸载IgpUI接口 不应该在Validate中设置错误，用GetMessags机制返回错误，
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pGPMessage As IGPMessage
        ' InternalValidate below replaces this collection; the initial instance only matters when
        ' an exception occurs before that call.
        Dim pGPMessages As IGPMessages = New GPMessagesClass

        Dim pFC As IFeatureClass = Nothing
        Dim pFC2 As IFeatureClass = Nothing
        Dim pFields As IFieldsEdit
        Dim _Param As IGPParameter
        Dim _GPVal As IGPParameter
        Dim strInFeatureClass As String = String.Empty
        Try
            ' If this throws, the Catch reports the error through the initial message collection.
            NativeMethods.EnsureInitialized()

            ' Definitions are built once per instance and then kept in the field for later
            ' Validate calls.
            If pArgArray Is Nothing Then
                pArgArray = IGPFunction_ParameterInfo
            End If

            'Validate the value
            pGPMessages = m_pGPUtilities.InternalValidate(pArgArray, paramvalues,
                                                          updateValues, True, envMgr)

            ' InternalValidate has already produced one message per parameter, so message i
            ' belongs to parameter i. Definitions and runtime values are walked with the same
            ' index.
            For i As Integer = 0 To pArgArray.Count - 1
                _Param = pArgArray.Element(i)
                _GPVal = paramvalues.Element(i)

                ' Model variables are resolved to their underlying value before any check, and an
                ' empty value skips every case below.
                m_pParamValue = m_pGPUtilities.UnpackGPValue(_GPVal)
                pGPMessage = pGPMessages.GetMessage(i)

                If Not m_pParamValue.IsEmpty() Then
                    Select Case i
                        Case 0 '输入要素集
                            ' Only an existing layer is decoded; otherwise pFC stays Nothing,
                            ' which later switches off the spatial reference comparison in case 3.
                            If m_pGPUtilities.Exists(m_pParamValue) Then

                                strInFeatureClass = m_pParamValue.GetAsText()
                                If strInFeatureClass.Contains(ResourceLoader.GetString(53818)) Then
                                    strInFeatureClass = PathNormalizer.Normalize(strInFeatureClass)
                                End If
                                Dim pQFilter As IQueryFilter = Nothing
                                ' pFC is filled here for use when the loop reaches index 3, which
                                ' works because index 0 is always visited first.
                                m_pGPUtilities.DecodeFeatureLayer(m_pParamValue, pFC, pQFilter)
                            End If
                        ' Cases 1, 2 and 4 get no checks beyond those InternalValidate already
                        ' applied.
                        Case 1


                        Case 2

                        Case 3

                            If m_pGPUtilities.Exists(m_pParamValue) Then
                                strInFeatureClass = m_pParamValue.GetAsText()
                                If strInFeatureClass.Contains(ResourceLoader.GetString(53818)) Then
                                    strInFeatureClass = PathNormalizer.Normalize(strInFeatureClass)
                                End If
                                Dim pQFilter As IQueryFilter = Nothing
                                m_pGPUtilities.DecodeFeatureLayer(m_pParamValue, pFC2, pQFilter)
                                ' The comparison needs both layers. When the first layer was empty
                                ' or missing, no spatial reference error is raised.
                                If pFC IsNot Nothing Then
                                    Dim pDS As IGeoDataset = CType(pFC, IGeoDataset)
                                    Dim pSpRef As ISpatialReference = pDS.SpatialReference
                                    pDS = CType(pFC2, IGeoDataset)
                                    Dim pSpRef2 As ISpatialReference = pDS.SpatialReference
                                    ' A mismatch replaces parameter 3's message with an error of
                                    ' severity 2, which blocks the tool until both point layers
                                    ' share a spatial reference.
                                    If NativeMethods.SpatialReferencesEqual(pSpRef, pSpRef2) = False Then
                                        pGPMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                    End If
                                End If
                            End If


                        Case 4

                        Case 5

                            ' The output schema is filled in during validation, so the framework
                            ' knows the output's shape and fields before Execute creates it.
                            strInFeatureClass = m_pParamValue.GetAsText()
                            If strInFeatureClass.Contains(ResourceLoader.GetString(53818)) Then
                                strInFeatureClass = PathNormalizer.Normalize(strInFeatureClass)
                            End If
                            ' When FieldHelper returns an empty dataset name, the output value is
                            ' left untouched.
                            Dim Sheet4 As String = FieldHelper.GetDatasetName(strInFeatureClass)
                            If Sheet4 <> String.Empty Then

                                ' A new, empty field collection is built every time, so each
                                ' FindField below returns -1 and all six fields are added: one
                                ' geometry field, two integer fields, two string fields and one
                                ' double field.
                                pFields = New FieldsClass
                                Dim lngIndex4 As Long = pFields.FindField(ResourceLoader.GetString(54745))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(54745)
                                    newField.Type = esriFieldType.esriFieldTypeGeometry
                                    pFields.AddField(CType(newField, IField))
                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133079))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133079)
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    pFields.AddField(CType(newField, IField))
                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133100))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133100)
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    pFields.AddField(CType(newField, IField))
                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133045))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133045)
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    pFields.AddField(CType(newField, IField))
                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133062))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133062)
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    pFields.AddField(CType(newField, IField))
                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(64635))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(64635)
                                    newField.Type = esriFieldType.esriFieldTypeDouble
                                    pFields.AddField(CType(newField, IField))
                                End If

                                ' The parameter value is cloned rather than edited in place, and
                                ' the clone becomes a polyline feature class description carrying
                                ' the fields above.
                                Dim pClone As IClone = CType(m_pParamValue, IClone)

                                Dim pOutValue As IGPValue = CType(pClone.Clone(), IGPValue)
                                Dim Obj_FeaClass As IDEFeatureClass = CType(pOutValue, IDEFeatureClass)
                                Obj_FeaClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                Dim Obj_Table4 As IDETable = CType(Obj_FeaClass, IDETable)
                                Obj_Table4.Fields = CType(pFields, IFields)
                                pOutValue = CType(Obj_Table4, IGPValue)
                                ' Packing writes the described clone back into the parameter
                                ' value, which is how the schema reaches the framework.
                                m_pGPUtilities.PackGPValue(pOutValue, _GPVal)
                            End If

                        Case 6

                            ' Follows the same pattern as case 5, but produces a point feature
                            ' class description.
                            strInFeatureClass = m_pParamValue.GetAsText()
                            If strInFeatureClass.Contains(ResourceLoader.GetString(53818)) Then
                                strInFeatureClass = PathNormalizer.Normalize(strInFeatureClass)
                            End If
                            Dim Sheet5 As String = FieldHelper.GetDatasetName(strInFeatureClass)
                            If Sheet5 <> String.Empty Then

                                ' Seven fields are added here: one geometry field, two integer
                                ' fields, two string fields and two double fields. The geometry
                                ' field, one integer field and one string field reuse names from
                                ' the polyline output.
                                pFields = New FieldsClass
                                Dim lngIndex4 As Long = pFields.FindField(ResourceLoader.GetString(54745))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(54745)
                                    newField.Type = esriFieldType.esriFieldTypeGeometry
                                    pFields.AddField(CType(newField, IField))

                                End If
                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133079))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133079)
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    pFields.AddField(CType(newField, IField))

                                End If
                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133045))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133045)
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    pFields.AddField(CType(newField, IField))

                                End If
                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(102097))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(102097)
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    pFields.AddField(CType(newField, IField))

                                End If

                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133596))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133596)
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    pFields.AddField(CType(newField, IField))

                                End If
                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133615))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133615)
                                    newField.Type = esriFieldType.esriFieldTypeDouble
                                    pFields.AddField(CType(newField, IField))

                                End If
                                lngIndex4 = pFields.FindField(ResourceLoader.GetString(133632))
                                If lngIndex4 = -1 Then
                                    Dim newField As IFieldEdit = New FieldClass
                                    newField.Name = ResourceLoader.GetString(133632)
                                    newField.Type = esriFieldType.esriFieldTypeDouble
                                    pFields.AddField(CType(newField, IField))

                                End If
                                Dim pClone As IClone = CType(m_pParamValue, IClone)

                                Dim pOutValue As IGPValue = CType(pClone.Clone(), IGPValue)
                                Dim Obj_FeaClass As IDEFeatureClass = CType(pOutValue, IDEFeatureClass)
                                ' The point shape type is what separates this description from the
                                ' polyline one built in case 5.
                                Obj_FeaClass.ShapeType = esriGeometryType.esriGeometryPoint
                                Dim Obj_Table4 As IDETable = CType(Obj_FeaClass, IDETable)
                                Obj_Table4.Fields = CType(pFields, IFields)
                                pOutValue = CType(Obj_Table4, IGPValue)
                                m_pGPUtilities.PackGPValue(pOutValue, _GPVal)
                            End If

                        Case 7 '搜索半径
                            ' The text is compared with 0 through VB's implicit conversion, so "0"
                            ' and "-3" produce an error while "5" passes. The message is the
                            ' parameter's display name followed by a resource string.
                            If m_pParamValue.GetAsText <= 0 Then
                                pGPMessages.ReplaceError(i, 2, _Param.DisplayName & ResourceLoader.GetString(153445))
                            End If

                        Case 8 '最大分配半径
                            ' Unlike the search radius, zero passes here: "0" is accepted and "-1"
                            ' gets an error.
                            If m_pParamValue.GetAsText < 0 Then
                                pGPMessages.ReplaceError(i, 2, _Param.DisplayName & ResourceLoader.GetString(153445))
                            End If
                    End Select
                End If
            Next i

            Return pGPMessages
        Catch ex As Exception
            ' Any exception during validation becomes one error that places Err.Description
            ' between two resource strings. The partly filled messages are still returned.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try
    End Function


    ''' <summary>
    ''' 当工具执行时
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        ' The environment manager is cast so OverwriteOutput can be read when an output path
        ' already exists.
        Dim EnvSetting As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

        ' Records whether a status caption has been shown, so the Catch only closes a status that
        ' was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            ' A local array holds the runtime values; the field keeps the definitions from
            ' ParameterInfo.
            Dim pArgArray As IArray = paramvalues

            ' Values are read strictly by position from the runtime array, matching the order
            ' built in ParameterInfo.
            Dim _Param As IGPParameter = CType(pArgArray.Element(0), IGPParameter)
            m_pParamValue = _Param.Value

            Dim pFC_setInFeature As IFeatureClass = Nothing
            Dim _qfilter As IQueryFilter = Nothing

            ' A value bound to a model variable is unpacked to the concrete value before decoding;
            ' every parameter below repeats this step.
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            ' Decoding yields the first point feature class. The query filter filled here is
            ' overwritten by the second decode and is never passed to the allocator.
            m_pGPUtilities.DecodeFeatureLayer(m_pParamValue, pFC_setInFeature, _qfilter)

            '=====================================================================================
            _Param = CType(pArgArray.Element(1), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            ' The field name arrives as plain text, and an empty optional parameter is passed on
            ' without a check.
            Dim strsetKeyField As String = m_pParamValue.GetAsText
            '=====================================================================================
            _Param = CType(pArgArray.Element(2), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim strshareField As String = m_pParamValue.GetAsText
            '=====================================================================================
            _Param = CType(pArgArray.Element(3), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim pFC_masterInFeature As IFeatureClass = Nothing
            ' The same filter variable is reused for the second layer's decode.
            m_pGPUtilities.DecodeFeatureLayer(m_pParamValue, pFC_masterInFeature, _qfilter)

            '=====================================================================================
            _Param = CType(pArgArray.Element(4), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim strmasterKeyField As String = m_pParamValue.GetAsText
            '=====================================================================================
            _Param = CType(pArgArray.Element(5), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            ' The path text of the polyline output serves both as the allocator's argument and in
            ' messages.
            Dim strOutFC_outJoinedDataset As String = m_pParamValue.GetAsText
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered for deletion when overwriting is allowed;
            ' otherwise the tool stops with an error before touching any data.
            If m_pGPUtilities.Exists(m_pParamValue) Then
                If EnvSetting.OverwriteOutput Then
                    ' Deletion is deferred until after the key checks below, so a failed check
                    ' leaves the existing data in place.
                    pOutVal = m_pParamValue
                Else
                    message.AddError(2, strOutFC_outJoinedDataset & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            '=====================================================================================
            _Param = CType(pArgArray.Element(6), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim strOutFC_matchTableDataset As String = m_pParamValue.GetAsText
            Dim pOutVal2 As IGPValue = Nothing
            ' The point output follows the same overwrite rule.
            If m_pGPUtilities.Exists(m_pParamValue) Then
                If EnvSetting.OverwriteOutput Then
                    pOutVal2 = m_pParamValue
                Else
                    message.AddError(2, strOutFC_matchTableDataset & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            '=====================================================================================
            _Param = CType(pArgArray.Element(7), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim searchRadius As Integer
            ' When the text is not numeric, an error is added and execution stops. Numeric text
            ' outside the Integer range throws on assignment and is handled by the Catch.
            If IsNumeric(m_pParamValue.GetAsText()) Then
                ' The assignment relies on VB's implicit conversion: "250" becomes 250, and
                ' numeric text with a fraction is rounded to a whole number by that conversion.
                searchRadius = m_pParamValue.GetAsText
            Else
                message.AddError(2, ResourceLoader.GetString(153791))
                Exit Sub
            End If

            '=====================================================================================
            _Param = CType(pArgArray.Element(8), IGPParameter)
            m_pParamValue = _Param.Value
            If TypeOf m_pParamValue Is IGPVariable Then
                m_pParamValue = m_pGPUtilities.UnpackGPValue(m_pParamValue)
            End If
            Dim maxAllocationRadius As Double
            If IsNumeric(m_pParamValue.GetAsText()) Then
                ' Implicit conversion turns numeric text such as "1500.5" into 1500.5.
                maxAllocationRadius = m_pParamValue.GetAsText
            Else
                ' An empty or non-numeric value falls back to 1000000000 instead of stopping the
                ' tool.
                maxAllocationRadius = 1000000000
            End If
            '开始处理
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim _EvtMsg As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            '===================================================================================
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then
                Dim _EvtMsg As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Existing outputs are deleted only here, after every check has passed, and each
            ' deletion is preceded by a warning naming the path.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutFC_outJoinedDataset & ResourceLoader.GetString(153542))
                m_pGPUtilities.Delete(pOutVal)
            End If
            If pOutVal2 IsNot Nothing Then
                message.AddWarning(strOutFC_matchTableDataset & ResourceLoader.GetString(153542))
                m_pGPUtilities.Delete(pOutVal2)
            End If

            '===================================================================================

            Dim strLayerName As String = String.Empty
            Dim pDSTName As String = ResourceLoader.GetString(41795)
            Dim sCategory As String = ResourceLoader.GetString(54010)
            Dim bCategory As Boolean = True
            ' The status caption opens just before the allocation, and bProgressOpen lets the
            ' Catch close it if an exception follows.
            DialogHelper.UpdateStatus(sCategory, pDSTName, bCategory)
            bProgressOpen = True

            ' FacilityAllocator.Allocate does the actual work. It receives both feature classes,
            ' both output paths, both radii and the three field names, and a Nothing result is
            ' treated as failure.
            Dim pOutFC As IFeatureClass =
                FacilityAllocator.Allocate(pFC_setInFeature, pFC_masterInFeature, strOutFC_outJoinedDataset, strOutFC_matchTableDataset,
                   searchRadius, strsetKeyField, strshareField, strmasterKeyField, maxAllocationRadius,
                   strLayerName)
            If pOutFC Is Nothing Then
                ' On failure the error carries the tool title and strLayerName. The status is then
                ' updated twice, the second call closing it, before the method returns.
                message.AddError(2, ResourceLoader.GetString(153836) & pDSTName & strLayerName)

                sCategory = ResourceLoader.GetString(54021)
                bCategory = True
                DialogHelper.UpdateStatus(sCategory, pDSTName, bCategory)

                sCategory = ResourceLoader.GetString(54036)
                bCategory = False
                DialogHelper.UpdateStatus(sCategory, "", bCategory)

                Exit Sub
            End If
            ' On success a completion caption is shown and the status is then closed; the returned
            ' feature class is not used any further.
            sCategory = ResourceLoader.GetString(54127)
            bCategory = True
            DialogHelper.UpdateStatus(sCategory, pDSTName, bCategory)


            sCategory = ResourceLoader.GetString(54036)
            bCategory = False
            DialogHelper.UpdateStatus(sCategory, "", bCategory)

        Catch
            ' Exceptions become a single error carrying Err.Description, and the status is closed
            ' only if it had been opened.
            message.AddError(2, ResourceLoader.GetString(153871) & Err.Description)
            If bProgressOpen Then DialogHelper.UpdateStatus(ResourceLoader.GetString(54036), "", False)
            Exit Sub
        End Try
    End Sub

End Class
End Namespace
