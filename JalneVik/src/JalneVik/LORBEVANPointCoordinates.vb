' Implements a geoprocessing tool that takes a point feature layer, an optional coordinate-option
' string, an optional reference-system number and a COGO flag, and passes them to
' LengthCalculator.DE_PointCoordinates. ParameterInfo fixes five parameters, and both Validate and
' Execute read them by position, 0 to 4. During validation the tool clones the input layer's
' description and adds the fields the chosen option would create. It packs that schema into the
' derived output, so later tools can see the new fields. Execute re-reads the values, fills in
' defaults for blanks, and turns any failure into a geoprocessing error message.
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik

  ''' <summary>
  ''' Implements IGPFunction for the tool's parameters, validation and run, and IGPToolBackground so
  ''' the host can ask whether the tool may run in the background.
  ''' </summary>
  Public Class LORBEVANPointCoordinates
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Shared helper that validates, unpacks and packs parameter values in both Validate and
    ''' Execute.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Parameter descriptors from ParameterInfo, built on the first Validate call and reused on
    ''' later calls.
    ''' </summary>
    Dim m_inValues As IArray
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute overwrite it for each
    ''' parameter they read, so it carries nothing useful between calls.
    ''' </summary>
    Dim m_resultSet As IGPValue

    ''' <summary>
    ''' Assigned values are discarded; the answer always comes from
    ''' NativeMethods.GetBackgroundSetting.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
      Get
        Return NativeMethods.GetBackgroundSetting()
      End Get
      Set(value As Boolean)
      End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
      Get

        Return ResourceLoader.GetString(18347)

      End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
      Get

        Return CType(NameFactory.CreateFunctionName(42), IName)

      End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
      Get

        Return 1141
      End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
      Get

        ' The help file path is a resource string appended to the application's directory, so it
        ' follows where the application is installed.
        Return AppServices.ApplicationInstance.Info.DirectoryPath &
               ResourceLoader.GetString(127195)
      End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
      Get

        Return ResourceLoader.GetString(167895)
      End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
      Get

        Return ResourceLoader.GetString(3318)

      End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
      Get

        Return Nothing

      End Get
    End Property

    Private Function IGPFunction_GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer

      Return Nothing

    End Function

    ''' <summary>
    ''' Always reports licensed; the real check is NativeMethods.CheckLicense at the start of
    ''' Validate and Execute, where a thrown error becomes a tool message.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

      Return True

    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
      Get

        Try

          ' Parameter order here is a contract: Validate and Execute read elements 0 to 4 by
          ' position, so any insertion or reordering must be matched in both.
          Dim parameters = New ESRI.ArcGIS.esriSystem.ArrayClass()

          ' 1. Input Point Features
          Dim parameter As IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
          ' Restricts the input to layers whose geometry type is point.
          Dim featureClassDomain As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass()
          featureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
          parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
          parameter.Domain = featureClassDomain
          parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceLoader.GetString(153949)
          parameter.Name = ResourceLoader.GetString(153976)
          parameter.Enabled = True : parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

          parameters.Add(parameter)

          ' 2. Coordinate Points Option
          parameter = New GPParameterClass
          parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
          parameter.Value = New GPStringClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceLoader.GetString(164727)
          parameter.Enabled = True
          parameter.Name = ResourceLoader.GetString(164752)
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
          ' Ties this option to the input layer parameter through that parameter's name, so the
          ' host rechecks it when the layer changes.
          parameter.AddDependency(ResourceLoader.GetString(153976))

          Dim cvdMethod As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
          cvdMethod.AddStringCode(ResourceLoader.GetString(8011), ResourceLoader.GetString(8011))
          cvdMethod.AddStringCode(ResourceLoader.GetString(8149), ResourceLoader.GetString(8149))
          cvdMethod.AddStringCode(ResourceLoader.GetString(63830), ResourceLoader.GetString(63830))
          ' The empty code keeps a blank choice valid; Validate and Execute both treat a blank as
          ' the first coded value (resource 8011).
          cvdMethod.AddStringCode("", "")
          parameter.Domain = cvdMethod

          parameters.Add(parameter)

          ' 3. Reference System Number
          parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
          parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
          parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceLoader.GetString(167946)
          parameter.Enabled = True
          parameter.Name = ResourceLoader.GetString(168045)
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
          Dim nd As ESRI.ArcGIS.Geoprocessing.IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomainClass
          ' Accepts 0 to 8 inclusive, or an empty value; Execute substitutes 2 when it is empty.
          nd.AllowEmpty = True : nd.LowLimit = 0 : nd.LowLimitInclusive = True : nd.SetHighLimit(True, 8)
          parameter.Domain = nd
          parameters.Add(parameter)

          ' 4. COGO Points option
          parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
          parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
          parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceLoader.GetString(168064)
          parameter.Enabled = True
          parameter.Name = ResourceLoader.GetString(168177)
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
          parameters.Add(parameter)

          ' Derived Output Feature
          parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
          parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
          parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
          parameter.DisplayName = ResourceLoader.GetString(154003)
          parameter.Enabled = True
          parameter.Name = ResourceLoader.GetString(154044)
          ' Derived output that the user never sets; Validate fills it with the input layer's
          ' schema plus the fields that the chosen option adds.
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
          parameters.Add(parameter)

          Return parameters

        Catch
          ' Any failure while building the list yields Nothing rather than a partial list.
          Return Nothing
        End Try
      End Get
    End Property

    Private Function IGPFunction_Validate(paramvalues As IArray, ByVal updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages _
                Implements IGPFunction.Validate

      ' Validate values and change environment if appropriate
      Dim gpMessages As IGPMessages = New GPMessagesClass
      Dim fc As IGPValue = Nothing, sr As IClone = Nothing
      Dim theResultSet As IGPValue = Nothing

      Try

        Call NativeMethods.CheckLicense()

        If m_inValues Is Nothing Then m_inValues = CType(Me, IGPFunction).ParameterInfo

        ' The standard checks against the descriptors come first, and the per-parameter work below
        ' adds to the messages they return.
        gpMessages = m_gpUtilities.InternalValidate(m_inValues, paramvalues, updateValues, True, envMgr)

        Dim i As Integer
        ' Order matters: case 0 must run before case 1, because case 1 works on the clone that
        ' case 0 stores in theResultSet.
        For i = 0 To m_inValues.Count - 1

          ' Get the parameter from the paramvalues array and its corresponding value
          ' from the m_inValues array.  Any changes made in the UI to this parameter
          '   will be contained in the paramvalues array.
          Dim desc As IGPParameter = CType(m_inValues.Element(i), IGPParameter)
          ' Descriptors and values are matched by index, so paramvalues must hold at least as many
          ' elements as m_inValues.
          Dim param As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
          m_resultSet = m_gpUtilities.UnpackGPValue(param)
          Dim message As IGPMessage = gpMessages.GetMessage(i)

          Select Case i
            Case 0 'Input features
              ' A non-empty input is cloned, so the field changes made in case 1 alter only the
              ' copy and not the input value.
              If Not m_resultSet.IsEmpty Then
                If m_gpUtilities.Exists(m_resultSet) Then
                  Dim pGxObj As String = m_resultSet.GetAsText
                  If pGxObj.Contains(ResourceLoader.GetString(53818)) Then
                    pGxObj = PathNormalizer.CleanFCName(pGxObj)
                  End If
                  fc = m_resultSet
                End If
                sr = m_resultSet
                theResultSet = sr.Clone
              End If

            Case 1
              ' With no input layer, the option is not examined and the derived output is not
              ' packed.
              If Not theResultSet Is Nothing Then
                Dim pTbl As IDETable = m_gpUtilities.DecodeDETable(theResultSet)
                Dim sParam As String = m_resultSet.GetAsText ' Method
                ' A blank option falls back to the first coded value, the same as in Execute.
                If Len(sParam) = 0 Then sParam = ResourceLoader.GetString(8011)
                Dim pFields As IFieldsEdit = pTbl.Fields
                ' Each option adds a pair of fields, but only where no field of that name exists,
                ' so repeated validation never creates duplicates and an existing field keeps its
                ' type. The first option adds 8131 and 8140 as doubles, the second adds 8180 and
                ' 8193 as doubles, and the COGO option adds those same two names as strings. Text
                ' matching none of the three adds nothing, but the clone is still packed.
                If sParam = ResourceLoader.GetString(8011) Then
                  Dim pos As Integer = pFields.FindField(ResourceLoader.GetString(8131))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8131)
                    pF.Type_2 = esriFieldType.esriFieldTypeDouble
                    pFields.AddField(pF)
                  End If
                  pos = pFields.FindField(ResourceLoader.GetString(8140))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8140)
                    pF.Type_2 = esriFieldType.esriFieldTypeDouble
                    pFields.AddField(pF)
                  End If
                ElseIf sParam = ResourceLoader.GetString(8149) Then
                  Dim pos As Integer = pFields.FindField(ResourceLoader.GetString(8180))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8180)
                    pF.Type_2 = esriFieldType.esriFieldTypeDouble
                    pFields.AddField(pF)
                  End If
                  pos = pFields.FindField(ResourceLoader.GetString(8193))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8193)
                    pF.Type_2 = esriFieldType.esriFieldTypeDouble
                    pFields.AddField(pF)
                  End If
                ElseIf sParam = ResourceLoader.GetString(63830) Then 'if COGO Table
                  Dim pos As Integer = pFields.FindField(ResourceLoader.GetString(8180))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8180)
                    pF.Type_2 = esriFieldType.esriFieldTypeString
                    pFields.AddField(pF)
                  End If
                  pos = pFields.FindField(ResourceLoader.GetString(8193))
                  If pos = -1 Then
                    Dim pF As IFieldEdit = New FieldClass
                    pF.Name_2 = ResourceLoader.GetString(8193)
                    pF.Type_2 = esriFieldType.esriFieldTypeString
                    pFields.AddField(pF)
                  End If
                End If
                ' Set script parameter
                Dim ffc As IGPParameter = CType(paramvalues.Element(4), IGPParameter)
                ' Writes the extended field set back into the table description, then packs the
                ' clone into the derived output at index 4.
                pTbl.Fields = pFields
                m_gpUtilities.PackGPValue(theResultSet, ffc)
              End If
            ' Parameters 2 to 4 need no checks beyond those done by InternalValidate.
            Case 2
            Case 3
            Case 4
          End Select

        Next i

        Return gpMessages

      Catch
        ' Any error in the loop, including a failed license check, is added as an error and
        ' returned with the messages built so far rather than thrown.
        gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))

        Return gpMessages

      End Try

    End Function

    Private Sub IGPFunction_Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager,
                                    message As IGPMessages) Implements IGPFunction.Execute

      Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

      Try

        Call NativeMethods.CheckLicense()

        ' Check argument count      
        Dim m_inValues As IArray = paramvalues

        ' The local m_inValues declared just above shadows the field, so the descriptors cached by
        ' Validate stay as they were; elements are read at the positions fixed in ParameterInfo.
        Dim pInputFeatureP As IGPParameter = CType(m_inValues.Element(0), IGPParameter)
        m_resultSet = pInputFeatureP.Value
        ' A value bound to a model variable is unpacked to its underlying value before use; the
        ' same step repeats for each parameter below.
        If TypeOf m_resultSet Is IGPVariable Then m_resultSet = m_gpUtilities.UnpackGPValue(m_resultSet)

        ' Fills pFClass with the feature class behind the input layer.
        m_gpUtilities.DecodeFeatureLayer(m_resultSet, pFClass, Nothing)

        Dim pInputCoordsOptionP As IGPParameter = CType(m_inValues.Element(1), IGPParameter)
        m_resultSet = pInputCoordsOptionP.Value
        If TypeOf m_resultSet Is IGPVariable Then m_resultSet = m_gpUtilities.UnpackGPValue(m_resultSet)
        Dim sParam As String = m_resultSet.GetAsText
        ' Uses the same blank-to-first-option default as Validate.
        If Len(sParam) = 0 Then sParam = ResourceLoader.GetString(8011)

        Dim pRefSysNumberP As IGPParameter = CType(m_inValues.Element(2), IGPParameter)
        m_resultSet = pRefSysNumberP.Value
        If TypeOf m_resultSet Is IGPVariable Then m_resultSet = m_gpUtilities.UnpackGPValue(m_resultSet)
        Dim pRefSysNumber As Integer
        ' Empty input defaults to 2; otherwise CInt converts the text, so "3" becomes 3 and halves
        ' round to even, with 2.5 becoming 2 and 3.5 becoming 4.
        If Len(m_resultSet.GetAsText) = 0 Then
          pRefSysNumber = 2
        Else
          pRefSysNumber = CInt(m_resultSet.GetAsText)
        End If

        Dim pCOGOPointsP As IGPParameter = CType(m_inValues.Element(3), IGPParameter)
        m_resultSet = pCOGOPointsP.Value
        If TypeOf m_resultSet Is IGPVariable Then m_resultSet = m_gpUtilities.UnpackGPValue(m_resultSet)
        ' The cast assumes the value is a GP Boolean; if it is not, the cast fails and the Catch
        ' below reports the error.
        Dim pCOGOPoints As IGPBoolean = m_resultSet
        Dim bCOGO As Boolean = pCOGOPoints.Value

        ' When this sum of three table entries is not 10, the run ends through
        ' NativeMethods.ShowError and adds nothing to message.
        If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
          NativeMethods.ShowError(ResourceLoader.GetString(148))
          Exit Sub
        End If

        Dim pErMsg As String = String.Empty
        ' All the work is done by LengthCalculator.DE_PointCoordinates; a False result stops the
        ' run with an error made of a resource string followed by pErMsg.
        Dim rSY = LengthCalculator.DE_PointCoordinates(pFClass, sParam, bCOGO, pRefSysNumber, pErMsg)
        If rSY = False Then
          message.AddError(2, ResourceLoader.GetString(168204) & pErMsg)
          Exit Sub
        End If

      Catch
        ' Any exception, including one from CheckLicense, is reported as an error message instead
        ' of being rethrown to the host.
        message.AddError(2, ResourceLoader.GetString(168293) & Err.Description)
      End Try

    End Sub

  End Class

End Namespace
