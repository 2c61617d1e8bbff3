' Defines a geoprocessing tool that smooths the polygons of an input feature layer into a new
' output feature class, using two bounded integer settings and two optional non-negative
' distances. The framework reads ParameterInfo to build six parameters in a fixed order. Validate
' and Execute both read values by that position, so the order must stay the same in all three
' places. Validate also builds the output's field schema from the input's fields and packs it back
' into the output parameter. Execute reads the values, runs license checks, deletes an existing
' output if overwrite is on, calls PolygonGeneralizer.SmoothPolygons and records sections through
' DialogHelper.WriteToELF.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App

Namespace JalneVik
Public Class LORBEVANSmoothPolygonsBS
    Implements IGPFunction, IGPToolBackground
#Region " IGPToolBackground Implementations "

    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter keeps nothing, so every read returns whatever NativeMethods reports at
            ' that moment.
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#End Region

#Region " IGPFunction Implementations "
    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each loop step or read overwrites it, so it
    ''' holds no state between calls.
    ''' </summary>
    Private igpvalueinput As IGPValue
    ''' <summary>
    ''' Parameter template cached by Validate on first use, so ParameterInfo is built at most once
    ''' per instance while it succeeds.
    ''' </summary>
    Private iarayparam As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding, existence checks and deletion of GP values.
    ''' </summary>
    Private igputility As GPUtilities = New GPUtilities
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(29312)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Dim intid As Integer = 78
            Return NameFactory.CreateName(intid)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1116
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Joins the two strings with no separator added, so the resource string must supply
            ' any needed path separator.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(185011)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4719)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is delegated entirely to KeyTable; Execute repeats a separate key check before
        ' doing work.
        Return KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Any failure while building the parameters returns Nothing. Validate would then fail
            ' on Count and report through its own Catch.
            Try

                Dim pparamarray As IArray = New Array
                Dim enumdomain As IGPFeatureClassDomain
                Dim prarameter As IGPParameterEdit = New GPParameter

                ' The domain limits the input layer (index 0) to polygon geometry.
                enumdomain = New GPFeatureClassDomain
                enumdomain.AddType(esriGeometryType.esriGeometryPolygon)
                prarameter.DataType = New GPFeatureLayerType
                prarameter.Domain = enumdomain
                prarameter.Value = New GPFeatureLayer
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prarameter.DisplayName = ResourceLoader.GetString(153949)
                prarameter.Name = ResourceLoader.GetString(153976)
                prarameter.Enabled = True
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                prarameter = New GPParameter()
                ' Index 1 is the output feature class. Validate rewrites its schema, and Execute
                ' reads its text as the output path.
                prarameter.DataType = New DEFeatureClassType
                prarameter.Value = New DEFeatureClass
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                prarameter.DisplayName = ResourceLoader.GetString(154003)
                prarameter.Name = ResourceLoader.GetString(154044)
                prarameter.Enabled = True
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                prarameter = New GPParameter()
                prarameter.DataType = New GPLongType
                prarameter.Value = New GPLong
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prarameter.DisplayName = ResourceLoader.GetString(185062)
                prarameter.Enabled = True
                prarameter.Name = ResourceLoader.GetString(185103)
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 2 accepts integers from 2 to 20, both ends inclusive. For example, 20
                ' passes and 21 is outside the domain.
                Dim pNumdomain As IGPNumericDomain = New GPNumericDomain
                pNumdomain.AllowEmpty = False
                pNumdomain.LowLimit = 2
                pNumdomain.LowLimitInclusive = True
                pNumdomain.SetHighLimit(True, 20)
                prarameter.Domain = DirectCast(pNumdomain, IGPDomain)
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                prarameter = New GPParameter()
                prarameter.DataType = New GPLongType
                prarameter.Value = New GPLong
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prarameter.DisplayName = ResourceLoader.GetString(185124)
                prarameter.Enabled = True
                prarameter.Name = ResourceLoader.GetString(185159)
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 3 accepts integers from 3 to 10, both ends inclusive.
                Dim pNumdomain1 As IGPNumericDomain = New GPNumericDomain
                pNumdomain1.AllowEmpty = False
                pNumdomain1.LowLimit = 3
                pNumdomain1.LowLimitInclusive = True
                pNumdomain1.SetHighLimit(True, 10)
                prarameter.Domain = DirectCast(pNumdomain1, IGPDomain)
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                prarameter = New GPParameter()
                prarameter.DataType = New GPDoubleType
                prarameter.Value = New GPDouble
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prarameter.DisplayName = ResourceLoader.GetString(185174)
                prarameter.Enabled = True
                prarameter.Name = ResourceLoader.GetString(185330)
                ' Indices 4 and 5 are optional doubles. Execute turns an empty value into 0, and
                ' Validate rejects negatives.
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                prarameter = New GPParameter()
                prarameter.DataType = New GPDoubleType
                prarameter.Value = New GPDouble
                prarameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prarameter.DisplayName = ResourceLoader.GetString(185365)
                prarameter.Enabled = True
                prarameter.Name = ResourceLoader.GetString(184009)
                prarameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pparamarray.Add(DirectCast(prarameter, IGPParameter))

                Return pparamarray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim Valmessage As IGPMessages = New GPMessages

        Try
            NativeMethods.Initialize()

            ' ParameterInfo is built once and cached here; Execute reads its own parameter values
            ' from a local array, so a later Validate still uses this template.
            If iarayparam Is Nothing Then iarayparam = ParameterInfo
            Valmessage = igputility.InternalValidate(iarayparam, paramvalues, updateValues, True, envMgr)

            ' Loops over the template's count and indexes paramvalues the same way, so paramvalues
            ' must hold at least six elements.
            For i As Integer = 0 To iarayparam.Count - 1
                Dim paramtype As IGPParameter = DirectCast(iarayparam.Element(i), IGPParameter)
                Dim paramenum As IGPParameter = DirectCast(paramvalues.Element(i), IGPParameter)
                igpvalueinput = igputility.UnpackGPValue(paramenum)
                Dim valmess As IGPMessage = Valmessage.GetMessage(i)
                ' Empty values are skipped, so blank optional distances pass without any check.
                If Not (igpvalueinput.IsEmpty()) Then
                    If (i = 0) Then
                        If igputility.Exists(igpvalueinput) Then
                            Dim patharc As String = igpvalueinput.GetAsText
                            If patharc.Contains(ResourceLoader.GetString(53818)) Then patharc = PathNormalizer.Normalize(patharc)
                        End If
                    ElseIf i = 1 Then
                        ' A path containing the marker string is normalized before the format is
                        ' derived from it.
                        Dim patharc As String = igpvalueinput.GetAsText
                        If patharc.Contains(ResourceLoader.GetString(53818)) Then
                            patharc = PathNormalizer.Normalize(patharc)
                        End If

                        ' When no format is derived, the output parameter is left untouched and no
                        ' schema is built.
                        Dim datname As String = FieldHelper.GetOutputFormat(patharc)
                        If Not (datname = String.Empty) Then
                            Dim gpvalueenum As IGPParameter = DirectCast(paramvalues.Element(0), IGPParameter)
                            Dim gpvalueinput As IGPValue = igputility.UnpackGPValue(gpvalueenum)
                            ' If the input can't be decoded as a table, the messages gathered so
                            ' far are returned. This skips the checks of indices 2 to 5.
                            Dim detables As IDETable = igputility.DecodeDETable(gpvalueinput)
                            If detables Is Nothing Then Return Valmessage
                            Dim defeatureclass As IDEFeatureClass = DirectCast(detables, IDEFeatureClass)
                            Dim fieldsenum As IFieldsEdit = detables.Fields
                            Dim PCln As IClone = DirectCast(fieldsenum, IClone)
                            ' Edits go to a clone, so the input's own field collection is not
                            ' changed.
                            Dim fieldedit As IFieldsEdit = DirectCast(PCln.Clone(), IFieldsEdit)
                            Dim ifields As IFields = Nothing
                            ' Three format strings are recognized. One converts fields for a file
                            ' format, the other two check the database first and then convert for
                            ' it, and any other format becomes an error on the output parameter.
                            If datname = ResourceLoader.GetString(62093) Then
                                ifields = FieldHelper.ConvertFieldsForFormat(DirectCast(fieldedit, IFields), Nothing)
                            ElseIf (datname = ResourceLoader.GetString(66182) Or datname = ResourceLoader.GetString(62112)) Then
                                Dim result As Boolean = True
                                ' An error is raised only when CheckDatabase returns True and sets
                                ' result to False. A False return from CheckDatabase continues to
                                ' the conversion.
                                If FieldHelper.CheckDatabase(patharc, result) Then
                                    If Not result Then
                                        Valmessage.ReplaceError(i, 2, String.Concat(paramtype.DisplayName, ResourceLoader.GetString(155214)))
                                        Return Valmessage
                                    End If
                                End If
                                ifields = FieldHelper.ConvertFieldsForDatabase(DirectCast(fieldedit, IFields))
                            Else
                                Valmessage.ReplaceError(i, 2, String.Concat(paramtype.DisplayName, ResourceLoader.GetString(155366)))
                                Return Valmessage
                            End If

                            ' If conversion yields Nothing, the unconverted clone is used as the
                            ' schema.
                            If Not ifields Is Nothing Then
                                fieldedit = DirectCast(ifields, IFieldsEdit)
                            End If

                            ' The integer field is added only when FindField reports -1, so
                            ' repeated validation never adds it twice.
                            Dim fieldIndex As Long = fieldedit.FindField(ResourceLoader.GetString(64580))
                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field()
                                newField.Name = ResourceLoader.GetString(64580)
                                newField.Type = esriFieldType.esriFieldTypeInteger
                                fieldedit.AddField(newField)
                            End If

                            ' Works on a clone of the output value, sets polygon shape type and
                            ' the new fields, and packs it back into the parameter. The framework
                            ' then sees the output schema before the tool runs.
                            Dim gpvalueclone As IClone = DirectCast(igpvalueinput, IClone)
                            Dim gpvalueupdate As IGPValue = DirectCast(gpvalueclone.Clone(), IGPValue)
                            Dim defeatureclasssustain As IDEFeatureClass = DirectCast(gpvalueupdate, IDEFeatureClass)
                            defeatureclasssustain.ShapeType = esriGeometryType.esriGeometryPolygon
                            detables = DirectCast(defeatureclasssustain, IDETable)
                            detables.Fields = fieldedit
                            gpvalueupdate = DirectCast(detables, IGPValue)
                            igputility.PackGPValue(gpvalueupdate, paramenum)
                        End If
                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    ElseIf i = 4 Then
                        ' A negative distance replaces this parameter's message with an error,
                        ' while zero is accepted. Text that CDbl can't convert throws into the
                        ' Catch below.
                        If (CDbl(igpvalueinput.GetAsText) < 0) Then
                            Valmessage.ReplaceError(i, 2, String.Concat(paramtype.DisplayName, ResourceLoader.GetString(153445)))
                        End If
                    ElseIf (i = 5) Then
                        If (CDbl(igpvalueinput.GetAsText) < 0) Then
                            Valmessage.ReplaceError(i, 2, String.Concat(paramtype.DisplayName, ResourceLoader.GetString(153445)))
                        End If
                    End If
                End If
            Next i

            Return Valmessage
        Catch
            ' A single error is added that wraps the exception description between two resource
            ' strings.
            Valmessage.AddError(2, String.Concat(ResourceLoader.GetString(153516), Err.Description, ResourceLoader.GetString(153523)))
            Return Valmessage
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inputfeaturelayer As IFeatureClass = Nothing
        Dim bLogOpen As Boolean = False
        Try
            Dim iarayparam As IArray = paramvalues
            Dim gpvalueenum As IGPParameter = DirectCast(iarayparam.Element(0), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            ' Values can arrive as variables, for example from a model, and are unpacked before
            ' use. The same step repeats for each parameter below.
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)
            ' Fills inputfeaturelayer through its by-reference argument. The feature class stays
            ' Nothing if decoding yields none.
            igputility.DecodeFeatureLayer(igpvalueinput, inputfeaturelayer, Nothing)

            gpvalueenum = DirectCast(iarayparam.Element(1), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)

            Dim outfeatureclassdata As String = igpvalueinput.GetAsText

            Dim gpenvironment As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the overwrite setting is on, once the checks
            ' below have passed. Otherwise an error is added to the messages and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here, and its deletion waits until after the
            ' license checks.
            If igputility.Exists(igpvalueinput) Then
                If gpenvironment.OverwriteOutput = True Then
                    pOutVal = igpvalueinput
                Else
                    message.AddError(2, outfeatureclassdata & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            gpvalueenum = DirectCast(iarayparam.Element(2), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)
            ' Converted to Short, which holds the 2 to 20 and 3 to 10 domain ranges.
            Dim degree As Short = CType(igpvalueinput.GetAsText, Short)

            gpvalueenum = DirectCast(iarayparam.Element(3), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)
            Dim iterate As Short = CType(igpvalueinput.GetAsText, Short)

            gpvalueenum = DirectCast(iarayparam.Element(4), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)
            Dim dissearch As Double
            ' An empty optional distance becomes 0, and the same holds for the tolerance below.
            If igpvalueinput.IsEmpty Then
                dissearch = 0
            Else
                dissearch = CDbl(igpvalueinput.GetAsText)
            End If

            gpvalueenum = DirectCast(iarayparam.Element(5), IGPParameter)
            igpvalueinput = gpvalueenum.Value
            If TypeOf igpvalueinput Is IGPVariable Then igpvalueinput = igputility.UnpackGPValue(igpvalueinput)
            Dim distolerance As Double
            If igpvalueinput.IsEmpty Then
                distolerance = 0
            Else
                distolerance = CDbl(igpvalueinput.GetAsText())
            End If

            ' Adds twice the table entry at index 5 to the entries at 2 and 9. Unless the sum is
            ' 10, a message is shown and the run returns without adding any error to the messages.
            Dim checkerror As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
            If Not checkerror = 10 Then
                Dim mfrof As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' A failed key check shows the same message and returns. The existing output has not
            ' been touched yet.
            If Not KeyTable.IsValidKey(KeyTable.GetLicenseKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' Deletion happens only after every check above has passed, so a run that stops early
            ' leaves the existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outfeatureclassdata & ResourceLoader.GetString(153542))
                igputility.Delete(pOutVal)
            End If

            Dim messagetime As String = ResourceLoader.GetString(155425)
            Dim tooldisplayname As String = DisplayName
            Dim strSection As String = ResourceLoader.GetString(155480)
            Dim boolwrite As Boolean = True
            ' Opens a section named after the tool. bLogOpen tells the Catch that a closing output
            ' section must still be written.
            DialogHelper.WriteToELF(strSection, tooldisplayname, boolwrite)
            bLogOpen = True

            '/////////////////////Smooth polygon feature class//////////////////////////////////
            message.Clear()
            ' The message.Clear just above removes the overwrite warning added before deletion.
            ' The derived values are passed through unchanged, with 0 standing for an absent
            ' distance.
            Dim smoothfeature As IFeatureClass = PolygonGeneralizer.SmoothPolygons(inputfeaturelayer, outfeatureclassdata, ResourceLoader.GetString(59409), degree, iterate, dissearch, distolerance)

            Dim OutputVar As String
            ' A Nothing result adds an error, writes a failure section and an empty output
            ' section, then leaves without writing the success section.
            If smoothfeature Is Nothing Then
                message.AddError(2, String.Concat(ResourceLoader.GetString(153836), tooldisplayname, messagetime))
                strSection = ResourceLoader.GetString(54021)
                boolwrite = True
                Dim chk As Boolean = DialogHelper.WriteToELF(strSection, tooldisplayname, boolwrite)
                strSection = ResourceLoader.GetString(54036)
                OutputVar = ""
                boolwrite = False
                DialogHelper.WriteToELF(strSection, OutputVar, boolwrite)
                Exit Sub
            End If

            ' The success path writes its section with the tool name, then writes the output
            ' section with an empty value.
            OutputVar = ResourceLoader.GetString(54127)
            boolwrite = True
            boolwrite = DialogHelper.WriteToELF(OutputVar, tooldisplayname, boolwrite)

            '/////////Assign output vairable to model builder///////////
            OutputVar = ResourceLoader.GetString(54036)
            strSection = ""
            boolwrite = False
            DialogHelper.WriteToELF(OutputVar, strSection, boolwrite)

        Catch
            ' Any exception during execution is reported as an error carrying its description. The
            ' output section is then written empty.
            message.AddError(2, String.Concat(ResourceLoader.GetString(185527), Err.Description))
            ' The empty output section is written only if the opening section was written, so
            ' early failures add nothing to the log.
            If bLogOpen Then DialogHelper.WriteToELF(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
#End Region
End Class
End Namespace
