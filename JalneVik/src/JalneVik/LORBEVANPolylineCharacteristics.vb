' A geoprocessing tool that takes a polyline feature layer, an optional boolean and an optional
' vertex count. It runs App.FeatureClassBuilder.PolylineDescription on the layer's feature class.
' ParameterInfo fixes four parameters in a set order, and Validate and Execute read values only by
' those positions: 0 input layer, 1 boolean, 2 vertex count, 3 derived output. Validate clones the
' input's description, adds any of nine numeric fields that are missing and packs the clone into
' the derived output, so the output's schema lists those fields before the tool runs. Execute
' decodes the inputs, passes two gate checks, then calls the builder and shows progress through
' App.DialogHelper.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase

Namespace JalneVik
Public Class LORBEVANPolylineCharacteristics
Implements Geoprocessing.IGPFunction, Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute both
    ''' overwrite it for every parameter they read, so nothing stored here is meant to carry over
    ''' between calls.
    ''' </summary>
    Private v As Geodatabase.IGPValue
    ''' <summary>
    ''' Execute declares a local variable with the same name, so only Validate reads or writes this
    ''' field.
    ''' </summary>
    Private argsArray As esriSystem.IArray
    ''' <summary>
    ''' Created once per instance. Validate and Execute share it for validating, unpacking,
    ''' decoding, existence checks and packing values.
    ''' </summary>
    Private gpUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass()

#Region "IGPFunction Members"
    ''' <summary>
    ''' The setter discards its value. The result always comes from NativeMethods.CanRunInBackground().
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements Geoprocessing.IGPFunction.DisplayName
        Get
            Return App.ResourceLoader.ane(52084)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As esriSystem.IName Implements Geoprocessing.IGPFunction.FullName
        Get
            Dim nID As Integer
            nID = 142
            ' The name object comes from App.NameFactory keyed by nID. The CType to IName throws
            ' if the returned object does not implement that interface.
            Return CType(App.NameFactory.GetFunctionName(nID), esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1540
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended straight after the application directory path with
            ' no separator added, so it must carry any leading path separator itself.
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.ane(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements Geoprocessing.IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.ane(187665)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements Geoprocessing.IGPFunction.Name
        Get
            Return App.ResourceLoader.ane(7467)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As esriSystem.UID Implements Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for this tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As Geoprocessing.IGPParameter) As Object Implements Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements Geoprocessing.IGPFunction.IsLicensed
        Return App.KeyTable.ff()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As esriSystem.IArray Implements Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while the definitions are built returns Nothing rather than a partly
            ' filled array.
            Try
                Dim [paramArray] As esriSystem.IArray
                [paramArray] = New esriSystem.Array
                Dim param As Geoprocessing.IGPParameterEdit
                Dim fcDom As Geoprocessing.IGPFeatureClassDomain

                '0 input feature class
                param = New Geoprocessing.GPParameter
                fcDom = New Geoprocessing.GPFeatureClassDomain
                ' Only feature classes with polyline geometry satisfy this domain.
                fcDom.AddType(Geometry.esriGeometryType.esriGeometryPolyline)
                param.DataType = New Geoprocessing.GPFeatureLayerType
                param.Domain = CType(fcDom, Geodatabase.IGPDomain)
                param.Value = New Geoprocessing.GPFeatureLayer
                param.Direction = Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = App.ResourceLoader.ane(153949)
                param.Name = App.ResourceLoader.ane(153976)
                param.Enabled = True
                param.ParameterType = Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                '1 input boolean
                param = New Geoprocessing.GPParameter
                param.DataType = New Geoprocessing.GPBooleanType
                ' A fresh GPBoolean gives the optional flag a default value, which Execute reads
                ' through IGPBoolean.Value.
                param.Value = CType(New Geoprocessing.GPBoolean, Geodatabase.IGPValue)
                param.Direction = Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = App.ResourceLoader.ane(184634)
                param.Enabled = True
                param.Name = App.ResourceLoader.ane(184689)
                param.ParameterType = Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param)


                '2 input number of vertices
                param = New Geoprocessing.GPParameter
                param.DataType = New Geoprocessing.GPLongType
                param.Value = CType(New Geoprocessing.GPLong, Geodatabase.IGPValue)
                param.Direction = Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = App.ResourceLoader.ane(167946)
                param.Enabled = True
                param.Name = App.ResourceLoader.ane(168045)
                param.ParameterType = Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                ' The accepted range is 0 to 8 with both ends inclusive. For example, 8 passes and
                ' 9 fails validation. AllowEmpty lets the field stay blank, and Execute then
                ' substitutes 2.
                Dim domainRange As Geoprocessing.IGPNumericDomain
                domainRange = New Geoprocessing.GPNumericDomain
                domainRange.AllowEmpty = True
                domainRange.LowLimit = 0
                domainRange.LowLimitInclusive = True
                domainRange.SetHighLimit(True, 8)
                param.Domain = CType(domainRange, Geodatabase.IGPDomain)
                [paramArray].Add(param)

                '3 output feature class
                param = New Geoprocessing.GPParameter
                param.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                param.Value = CType(New ESRI.ArcGIS.Geodatabase.DEFeatureClass, Geodatabase.IGPValue)
                param.Direction = Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = App.ResourceLoader.ane(154003)
                param.Name = App.ResourceLoader.ane(154044)
                param.Enabled = True
                ' The user does not supply a derived parameter. Validate fills it by packing the
                ' edited clone of the input into position 3.
                param.ParameterType = Geoprocessing.esriGPParameterType.esriGPParameterTypeDerived
                [paramArray].Add(param)

                ' The order of the Add calls sets the indexes that Validate and Execute depend on.
                ' Reordering these blocks would misalign every positional read.
                Return [paramArray]

            Catch ex As System.Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As esriSystem.IArray, ByVal updateValues As Boolean, _
    ByVal envMgr As Geoprocessing.IGPEnvironmentManager) As Geodatabase.IGPMessages Implements Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim updateFeatureClass As IFeatureClass = Nothing
        Dim msg As Geodatabase.IGPMessage
        Dim msgs As Geodatabase.IGPMessages
        Dim inPolyline As IFeatureClass = Nothing

        msgs = New Geodatabase.GPMessages
        Dim param, inParam As Geoprocessing.IGPParameter

        Try
            App.NativeMethods.hu()

            ' argsArray holds the parameter definitions; Execute reads its run's values from a
            ' local array. It is built from ParameterInfo only while it is still Nothing.
            If argsArray Is Nothing Then
                argsArray = IGPFunction_ParameterInfo
            End If

            ' Standard checks run against the cached definitions, and the result holds one message
            ' per parameter. The loop below reads these messages by the same index.
            msgs = gpUtils.InternalValidate(argsArray, paramvalues, updateValues, True, envMgr)

            ' The loop bound comes from the definitions, so paramvalues must hold at least that
            ' many elements or Element(i) fails and the Catch reports the error.
            For i = 0 To argsArray.Count - 1
                param = CType(argsArray.Element(i), Geoprocessing.IGPParameter)
                inParam = CType(paramvalues.Element(i), Geoprocessing.IGPParameter)

                'Unpack value so we can load up the enterprise database versions.
                v = gpUtils.UnpackGPValue(inParam)
                msg = msgs.GetMessage(i)

                ' Empty values are skipped. With no input layer chosen, the output parameter is
                ' left as it was.
                If (Not v.IsEmpty) Then
                    If (i = 0) Then
                        ' The layer is decoded into updateFeatureClass only when its dataset
                        ' exists. The schema step below still runs whenever DecodeDETable returns
                        ' a table.
                        If gpUtils.Exists(v) Then
                            Dim test1 As String = v.GetAsText()
                            If test1.Contains(App.ResourceLoader.ane(53818)) = True Then
                                test1 = App.PathNormalizer.Normalize(test1)
                            End If
                            gpUtils.DecodeFeatureLayer(v, updateFeatureClass, Nothing)
                        End If

                        ' Schema edits go onto a clone, so the user's input value keeps its
                        ' original field list.
                        Dim clone1 As esriSystem.IClone = CType(v, esriSystem.IClone)
                        Dim v1 As Geodatabase.IGPValue = CType(clone1.Clone(), Geodatabase.IGPValue)
                        Dim deTable As Geodatabase.IDETable = gpUtils.DecodeDETable(v1)
                        Dim findex As Integer
                        Dim updateFields As Geodatabase.IFieldsEdit
                        ' If the clone cannot be decoded to a table description, no fields are
                        ' added and the output parameter is not touched.
                        If deTable IsNot Nothing Then
                            updateFields = CType(deTable.Fields, Geodatabase.IFieldsEdit)

                            ' Each FindField lookup adds a field only when the result is -1.
                            ' Repeated validation passes therefore do not add duplicates. A field
                            ' that already exists under the name keeps its existing type.
                            findex = updateFields.FindField(App.ResourceLoader.ane(82458))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(82458)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeDouble
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(119054))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(119054)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeDouble
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(111333))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(111333)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeInteger
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(119229))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(119229)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeInteger
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(119392))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(119392)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeDouble
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(111312))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(111312)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeInteger
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(111278))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(111278)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeInteger
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(119555))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(119555)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeInteger
                                updateFields.AddField(fieldEdit)
                            End If

                            findex = updateFields.FindField(App.ResourceLoader.ane(111365))
                            If findex = -1 Then
                                Dim fieldEdit As Geodatabase.IFieldEdit = New Geodatabase.Field
                                fieldEdit.Name_2 = App.ResourceLoader.ane(111365)
                                fieldEdit.Type_2 = Geodatabase.esriFieldType.esriFieldTypeDouble
                                updateFields.AddField(fieldEdit)
                            End If

                            ' The edited field collection is written back to the clone's
                            ' description before the clone is packed.
                            deTable.Fields = CType(updateFields, Geodatabase.IFields)
                            ' Position 3 is the derived output declared last in ParameterInfo.
                            Dim output As Geoprocessing.IGPParameter = CType(paramvalues.Element(3), Geoprocessing.IGPParameter)
                            gpUtils.PackGPValue(v1, output)

                        End If

                    End If
                End If
            Next i
            ' The messages returned are those from InternalValidate. The loop changes only the
            ' output parameter, not the messages.
            Return msgs

        Catch ex As System.Exception
            ' The error code is 2, and Err.Description sits between two resource strings. If the
            ' failure happens before InternalValidate runs, msgs is still the empty collection
            ' created above.
            msgs.AddError(2, App.ResourceLoader.ane(153516) & Err.Description & App.ResourceLoader.ane(153523))
            Return msgs
        End Try
    End Function

    ''' <summary>
    ''' Reads the input layer, the optional boolean and the vertex count in parameter order, runs
    ''' the licence checks, then builds the attributes through FeatureClassBuilder.PolylineDescription.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As esriSystem.IArray, ByVal trackcancel As esriSystem.ITrackCancel, ByVal envMgr As Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements Geoprocessing.IGPFunction.Execute
        Dim bRes As Boolean
        Dim Nvertices As Integer
        Dim updateFeatureClass As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' This local shadows the field, so Execute reads only the values passed to this call.
            Dim argsArray As esriSystem.IArray = paramvalues
            Dim param As Geoprocessing.IGPParameter
            param = CType(argsArray.Element(0), Geoprocessing.IGPParameter)
            v = param.Value
            ' Variable values are unpacked to their underlying value before use. The same pattern
            ' repeats for each parameter.
            If (TypeOf v Is Geodatabase.IGPVariable) Then v = gpUtils.UnpackGPValue(v)
            ' updateFeatureClass is filled by reference and stays Nothing if decoding yields no
            ' feature class.
            gpUtils.DecodeFeatureLayer(v, updateFeatureClass, Nothing)

            param = CType(argsArray.Element(1), Geoprocessing.IGPParameter)
            v = param.Value
            If (TypeOf v Is Geodatabase.IGPVariable) Then v = gpUtils.UnpackGPValue(v)
            ' If the value is not an IGPBoolean, the cast throws and the run ends in the Catch
            ' with an error message.
            Dim gpFractal As Geoprocessing.IGPBoolean = CType(v, Geoprocessing.IGPBoolean)
            Dim bFractal As Boolean = gpFractal.Value

            param = CType(argsArray.Element(2), Geoprocessing.IGPParameter)
            v = param.Value
            If (TypeOf v Is Geodatabase.IGPVariable) Then v = gpUtils.UnpackGPValue(v)
            ' Blank text selects the default of 2 vertices. Otherwise the text is converted
            ' implicitly to Integer, so "5" gives 5, and text that is not a number throws into the
            ' Catch.
            If Len(v.GetAsText) = 0 Then
                Nvertices = 2
            Else
                Nvertices = v.GetAsText
            End If

            'start processing operation
            If Not (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10) Then
                App.NativeMethods.ht(App.ResourceLoader.ane(148))
                Exit Sub
            End If
            If Not App.KeyTable.gb(App.KeyTable.fd()) Then
                App.NativeMethods.ht(App.ResourceLoader.ane(148))
                Return
            End If

            Dim strResultMessage As String = App.ResourceLoader.ane(155425)
            Dim strInputParameterName As String = IGPFunction_DisplayName
            Dim strStatus As String = App.ResourceLoader.ane(155480)
            Dim bShow As Boolean = True
            Dim strDetail As String
            ' bStatusShown is set only after the first status call, so the Catch closes the status
            ' display only when it was actually opened.
            App.DialogHelper.ShowMessage(strStatus, strInputParameterName, bShow)
            bStatusShown = True

            ' CShort narrows the count. Values within the 0 to 8 domain fit, but a value outside
            ' the Short range would throw.
            bRes = App.FeatureClassBuilder.PolylineDescription(updateFeatureClass, bFractal, CShort(Nvertices))
            ' On failure, the error is added to message with the tool's display name. Then two
            ' status calls follow: the first shows a failure status, and the second passes an
            ' empty detail with bShow False.
            If bRes = False Then
                message.AddError(2, App.ResourceLoader.ane(153836) & strInputParameterName & strResultMessage)
                strStatus = App.ResourceLoader.ane(54021)
                bShow = True
                App.DialogHelper.ShowMessage(strStatus, strInputParameterName, bShow)
                strStatus = App.ResourceLoader.ane(54036)
                strDetail = ""
                bShow = False
                App.DialogHelper.ShowMessage(strStatus, strDetail, bShow)
                Return
            End If

            'succeed
            strDetail = App.ResourceLoader.ane(54127)
            bShow = True
            ' The success path mirrors the failure path. One call shows the completion text with
            ' the tool name, then a second call with bShow False and an empty string follows.
            App.DialogHelper.ShowMessage(strDetail, strInputParameterName, bShow)
            strDetail = App.ResourceLoader.ane(54036)
            strStatus = ""
            bShow = False
            App.DialogHelper.ShowMessage(strDetail, strStatus, bShow)

        Catch ex As System.Exception
            ' Any exception is reported as error code 2 with a resource prefix followed by
            ' Err.Description.
            message.AddError(2, App.ResourceLoader.ane(187730) & Err.Description)
            ' This uses the same closing call as the normal paths, but only once the status
            ' display has been opened.
            If bStatusShown Then App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            Return
        End Try
    End Sub

#End Region

End Class
End Namespace
