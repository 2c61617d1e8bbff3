' Stand-in for the host's geoprocessing parameters, domains, utilities, environment and tool names.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace ESRI.ArcGIS.Geoprocessing

#Region "Domains"
    Public Interface IGPFeatureClassDomain
        Inherits IGPDomain
        Sub AddType(shapeType As esriGeometryType)
    End Interface
    ''' <summary>Feature classes of the given shape types.</summary>
    Public Class GPFeatureClassDomain
        Implements IGPFeatureClassDomain
        Private ReadOnly _types As New List(Of esriGeometryType)
        Public Sub AddType(shapeType As esriGeometryType) Implements IGPFeatureClassDomain.AddType
            _types.Add(shapeType)
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim fc = GPData.OpenFeatureClass(value)
            If fc IsNot Nothing AndAlso _types.Count > 0 AndAlso Not _types.Contains(fc.ShapeType) Then
                Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Invalid geometry type: " & value.GetAsText)
            End If
            Return New GPMessage
        End Function
    End Class
    Public Class GPFeatureClassDomainClass : Inherits GPFeatureClassDomain
    End Class

    Public Interface IGPFieldDomain
        Inherits IGPDomain
        Sub AddType(fieldType As esriFieldType)
    End Interface
    ''' <summary>Fields of the given types of the feature class of the parameter it depends on.</summary>
    Public Class GPFieldDomain
        Implements IGPFieldDomain
        Friend ReadOnly Types As New List(Of esriFieldType)
        Public Sub AddType(fieldType As esriFieldType) Implements IGPFieldDomain.AddType
            Types.Add(fieldType)
        End Sub
        ''' <summary>Checks a field name, or each row's of a value table, against the fields of fc (InternalValidate passes the dependency's).</summary>
        Friend Function MemberOfFields(value As IGPValue, fields As IFields) As IGPMessage
            Dim table = TryCast(value, IGPValueTable)
            For Each name In If(table Is Nothing, {value.GetAsText}, Enumerable.Range(0, table.RecordCount).Select(Function(r) table.GetValue(r, 0).GetAsText))
                Dim i = fields.FindField(name)
                If i < 0 OrElse (Types.Count > 0 AndAlso Not Types.Contains(fields.Field(i).Type)) Then
                    Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Field not found or of the wrong type: " & name)
                End If
            Next
            Return New GPMessage
        End Function
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Return New GPMessage
        End Function
    End Class
    Public Class GPFieldDomainClass : Inherits GPFieldDomain
    End Class

    ''' <summary>A list of values, each with its code.</summary>
    Public Class GPCodedValueDomain
        Implements IGPCodedValueDomain
        Private ReadOnly _values As New List(Of String)
        Private ReadOnly _names As New List(Of String)
        Public Sub AddStringCode(value As String, code As String) Implements IGPCodedValueDomain.AddStringCode
            _values.Add(value) : _names.Add(code)
        End Sub
        ''' <summary>A value or a code of the list, in any case, is a member.</summary>
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim s = value.GetAsText
            If Not _values.Concat(_names).Contains(s, StringComparer.OrdinalIgnoreCase) Then
                Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Value is not a member of the list: " & value.GetAsText)
            End If
            Return New GPMessage
        End Function
    End Class
    Public Class GPCodedValueDomainClass : Inherits GPCodedValueDomain
    End Class

    Public Interface IGPNumericDomain
        Inherits IGPDomain
        Property LowLimit As Double
        Property LowLimitInclusive As Boolean
        Property AllowEmpty As Boolean
        Sub SetHighLimit(inclusive As Boolean, limit As Double)
    End Interface
    ''' <summary>Numbers between the limits that are set.</summary>
    Public Class GPNumericDomain
        Implements IGPNumericDomain
        Private _low As Double?, _high As Double?
        Private _highInclusive As Boolean
        Public Property LowLimitInclusive As Boolean Implements IGPNumericDomain.LowLimitInclusive
        Public Property AllowEmpty As Boolean Implements IGPNumericDomain.AllowEmpty
        Public Property LowLimit As Double Implements IGPNumericDomain.LowLimit
            Get
                Return _low.GetValueOrDefault
            End Get
            Set(v As Double)
                _low = v
            End Set
        End Property
        Public Sub SetHighLimit(inclusive As Boolean, limit As Double) Implements IGPNumericDomain.SetHighLimit
            _highInclusive = inclusive : _high = limit
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim s = value.GetAsText
            If s = "" Then Return If(AllowEmpty, New GPMessage, New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Value is required"))
            If Not IsNumeric(s) Then Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Value is not a number: " & s)
            Dim d = CDbl(s)
            Dim ok = Not (_low.HasValue AndAlso (d < _low.Value OrElse (d = _low.Value AndAlso Not LowLimitInclusive))) AndAlso
                     Not (_high.HasValue AndAlso (d > _high.Value OrElse (d = _high.Value AndAlso Not _highInclusive)))
            If Not ok Then Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Value is out of range: " & s)
            Return New GPMessage
        End Function
    End Class
    Public Class GPNumericDomainClass : Inherits GPNumericDomain
    End Class

    Public Interface IGPCompositeDomain
        Inherits IGPDomain
        Sub AddDomain(domain As IGPDomain)
    End Interface
    ''' <summary>The domains of a value table's columns, one a column in order (Nothing: any value); a value that is no table, every domain.</summary>
    Public Class GPCompositeDomain
        Implements IGPCompositeDomain
        Private ReadOnly _domains As New List(Of IGPDomain)
        Public Sub AddDomain(domain As IGPDomain) Implements IGPCompositeDomain.AddDomain
            _domains.Add(domain)
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Return MemberOfFields(value, Nothing)
        End Function
        ''' <summary>Checks each row's cells against their column's domain; a field domain checks a filled cell against fields, when given (InternalValidate passes the dependency's).</summary>
        Friend Function MemberOfFields(value As IGPValue, fields As IFields) As IGPMessage
            Dim table = TryCast(value, GPValueTable)
            Dim rows = If(table Is Nothing, {_domains.Select(Function(d) value).ToArray},
                          Enumerable.Range(0, table.RecordCount).Select(Function(r) Enumerable.Range(0, Math.Min(_domains.Count, table.ColumnCount)).Select(Function(c) table.GetValue(r, c)).ToArray))
            For Each cells In rows
                For c = 0 To cells.Length - 1
                    Dim m As IGPMessage = New GPMessage
                    If TypeOf _domains(c) Is GPFieldDomain Then
                        If fields IsNot Nothing AndAlso Not cells(c).IsEmpty Then m = CType(_domains(c), GPFieldDomain).MemberOfFields(cells(c), fields)
                    ElseIf _domains(c) IsNot Nothing Then
                        m = _domains(c).MemberOf(cells(c))
                    End If
                    If m.IsError Then Return m
                Next
            Next
            Return New GPMessage
        End Function
    End Class
    Public Class GPCompositeDomainClass : Inherits GPCompositeDomain
    End Class
#End Region

#Region "Parameter"
    ''' <summary>A tool parameter: value, type, domain, direction and dependencies.</summary>
    Public Class GPParameter
        Implements IGPParameter3, IGPParameterEdit3
        Private ReadOnly _deps As IArray = New ESRI.ArcGIS.esriSystem.Array
        Public Property Name As String = "" Implements IGPParameter.Name, IGPParameterEdit.Name
        Public Property DisplayName As String = "" Implements IGPParameter.DisplayName, IGPParameterEdit.DisplayName
        Public Property DataType As IGPDataType Implements IGPParameter.DataType, IGPParameterEdit.DataType
        Public Property Value As IGPValue Implements IGPParameter.Value, IGPParameterEdit.Value
        Public Property Direction As esriGPParameterDirection = esriGPParameterDirection.esriGPParameterDirectionInput Implements IGPParameter.Direction, IGPParameterEdit.Direction
        Public Property ParameterType As esriGPParameterType Implements IGPParameter.ParameterType, IGPParameterEdit.ParameterType
        Public Property Domain As IGPDomain Implements IGPParameter.Domain, IGPParameterEdit.Domain
        Public Property Enabled As Boolean = True Implements IGPParameter.Enabled, IGPParameterEdit.Enabled
        Public Property Altered As Boolean Implements IGPParameter.Altered, IGPParameterEdit.Altered
        Public Property ControlCLSID As UID Implements IGPParameter.ControlCLSID, IGPParameterEdit.ControlCLSID
        Public ReadOnly Property Dependencies As IArray Implements IGPParameter.Dependencies
            Get
                Return _deps
            End Get
        End Property
        Public Sub AddDependency(name As String) Implements IGPParameterEdit.AddDependency
            _deps.Add(name)
        End Sub
    End Class
    Public Class GPParameterClass : Inherits GPParameter
    End Class
#End Region

#Region "Utilities"
    ''' <summary>Opens, tests and deletes the datasets that values name (shapefiles in folders).</summary>
    Friend Module GPData
        ''' <summary>The folder and the dataset name of a catalog path.</summary>
        Function SplitPath(path As String, ByRef folder As String) As String
            path = path.TrimEnd("\"c, "/"c)
            Dim i = path.LastIndexOfAny({"\"c, "/"c})
            folder = If(i < 0, ".", path.Substring(0, i))
            Return path.Substring(i + 1)
        End Function

        Function OpenFeatureClass(value As IGPValue) As IFeatureClass
            If value Is Nothing OrElse value.IsEmpty OrElse Not Exists(value.GetAsText) Then Return Nothing
            Try
                Dim folder As String = Nothing
                Dim name = SplitPath(value.GetAsText, folder)
                Dim factory As IWorkspaceFactory
                ' Only two workspace kinds are opened here: a file geodatabase when the folder
                ' ends in .gdb, else a shapefile folder. The library's utilities also open other
                ' workspace kinds, such as enterprise geodatabases.
                If folder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then factory = New FileGDBWorkspaceFactory Else factory = New ShapefileWorkspaceFactory
                Return CType(factory.OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass(name)
            Catch
                Return Nothing
            End Try
        End Function

        Function Exists(path As String) As Boolean
            If String.IsNullOrEmpty(path) Then Return False
            Return IO.File.Exists(path) OrElse IO.Directory.Exists(path) OrElse
                (Not path.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(path & ".shp"))
        End Function

        ''' <summary>Deletes a feature class (all its files), a folder or a file.</summary>
        Sub Delete(value As IGPValue)
            Dim fc = OpenFeatureClass(value)
            Dim path = value.GetAsText
            If fc IsNot Nothing Then
                CType(fc, IDataset).Delete()
            ElseIf IO.Directory.Exists(path) Then
                IO.Directory.Delete(path, True)
            ElseIf IO.File.Exists(path) Then
                IO.File.Delete(path)
            End If
        End Sub
    End Module

    Public Interface IGPUtilities
        Function UnpackGPValue(value As Object) As IGPValue
        Sub PackGPValue(value As IGPValue, param As IGPParameter)
        Sub DecodeFeatureLayer(value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter)
        Function DecodeDETable(value As IGPValue) As IDETable
        Function OpenDataset(value As IGPValue) As Object
        Function DecodeLayer(value As IGPValue) As ESRI.ArcGIS.Carto.ILayer
        Function IsDatasetType(value As IGPValue) As Boolean
        Function Exists(value As IGPValue) As Boolean
        Sub Delete(value As IGPValue)
        Function InternalValidate(paramInfo As IArray, values As IArray, updateValues As Boolean, checkExistence As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages
    End Interface

    ''' <summary>What tools use to read and check their parameters' values and the data they name.</summary>
    Public Class GPUtilities
        Implements IGPUtilities

        ''' <summary>The value of a parameter or variable, or the value itself.</summary>
        Public Function UnpackGPValue(value As Object) As IGPValue Implements IGPUtilities.UnpackGPValue
            If TypeOf value Is IGPParameter Then value = CType(value, IGPParameter).Value
            If TypeOf value Is IGPVariable Then value = CType(value, IGPVariable).Value
            Return CType(value, IGPValue)
        End Function

        ''' <summary>Puts a value into a parameter (into its variable when it holds one).</summary>
        Public Sub PackGPValue(value As IGPValue, param As IGPParameter) Implements IGPUtilities.PackGPValue
            If TypeOf param.Value Is IGPVariable Then
                CType(param.Value, IGPVariable).Value = value
            Else
                CType(param, IGPParameterEdit).Value = value
            End If
        End Sub

        ''' <summary>The feature class a feature layer or feature class value names; Nothing when it cannot be opened.</summary>
        Public Sub DecodeFeatureLayer(value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter) Implements IGPUtilities.DecodeFeatureLayer
            featureClass = GPData.OpenFeatureClass(UnpackGPValue(value))
            ' In this stub the query filter always comes back Nothing. The library's version
            ' returns a filter carrying the definition query of a layer value that has one.
            queryFilter = Nothing
        End Sub

        ''' <summary>A feature class data element describing the dataset the value names, with a copy of its fields.</summary>
        Public Function DecodeDETable(value As IGPValue) As IDETable Implements IGPUtilities.DecodeDETable
            value = UnpackGPValue(value)
            Dim fc = GPData.OpenFeatureClass(value)
            If fc Is Nothing Then Return Nothing
            Dim de As New DEFeatureClass With {.CatalogPath = value.GetAsText, .Fields = CType(CType(fc.Fields, IClone).Clone(), IFields), .ShapeType = fc.ShapeType}
            Dim shapeIndex = fc.Fields.FindField(fc.ShapeFieldName)
            If shapeIndex >= 0 AndAlso fc.Fields.Field(shapeIndex).GeometryDef IsNot Nothing Then
                de.HasZ = fc.Fields.Field(shapeIndex).GeometryDef.HasZ
                de.HasM = fc.Fields.Field(shapeIndex).GeometryDef.HasM
            End If
            Return de
        End Function

        Public Function OpenDataset(value As IGPValue) As Object Implements IGPUtilities.OpenDataset
            ' This stub opens only feature classes, so a value that names a table, raster or other
            ' dataset gives Nothing. The library opens those datasets too.
            Return GPData.OpenFeatureClass(UnpackGPValue(value))
        End Function

        ''' <summary>A feature layer over the feature class the value names; Nothing when it cannot be opened.</summary>
        Public Function DecodeLayer(value As IGPValue) As ESRI.ArcGIS.Carto.ILayer Implements IGPUtilities.DecodeLayer
            ' A TIN layer value names a TIN folder: a TIN layer over it.
            Dim tin = If(TypeOf UnpackGPValue(value) Is GPTinLayer, New TinClass(UnpackGPValue(value).GetAsText), Nothing)
            If tin IsNot Nothing Then Return New ESRI.ArcGIS.Carto.TinLayer With {.Dataset = tin, .Name = tin.Name}
            ' A new feature layer is built over the opened feature class on each call. The library
            ' instead hands back the layer a layer value refers to.
            Dim fc = GPData.OpenFeatureClass(UnpackGPValue(value))
            If fc Is Nothing Then Return Nothing
            Return New ESRI.ArcGIS.Carto.FeatureLayer With {.FeatureClass = fc}
        End Function

        ''' <summary>Whether the value names a dataset (rather than a layer or a plain value).</summary>
        Public Function IsDatasetType(value As IGPValue) As Boolean Implements IGPUtilities.IsDatasetType
            Return TypeOf UnpackGPValue(value) Is IDataElement
        End Function

        Public Function Exists(value As IGPValue) As Boolean Implements IGPUtilities.Exists
            value = UnpackGPValue(value)
            Return value IsNot Nothing AndAlso GPData.Exists(value.GetAsText)
        End Function

        Public Sub Delete(value As IGPValue) Implements IGPUtilities.Delete
            GPData.Delete(UnpackGPValue(value))
        End Sub

        ''' <summary>
        ''' One message a parameter, in order: an error for an empty required input, for an input dataset
        ''' that does not exist (checkExistence), or for a value outside the parameter's domain; else an
        ''' empty message.
        ''' </summary>
        Public Function InternalValidate(paramInfo As IArray, values As IArray, updateValues As Boolean, checkExistence As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPUtilities.InternalValidate
            ' In this stub updateValues and envMgr are never read: validation neither updates
            ' parameter values nor consults environment settings, unlike the library's version.
            Dim result As IGPMessages = New GPMessages
            For i = 0 To values.Count - 1
                Dim param = CType(values.Element(i), IGPParameter)
                Dim info = If(paramInfo IsNot Nothing AndAlso i < paramInfo.Count, CType(paramInfo.Element(i), IGPParameter), param)
                Dim domain = If(param.Domain, info.Domain)
                Dim value = UnpackGPValue(param)
                Dim msg As IGPMessage = New GPMessage
                Dim isInput = param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                If Not param.Enabled OrElse param.ParameterType = esriGPParameterType.esriGPParameterTypeDerived Then
                ElseIf value Is Nothing OrElse value.IsEmpty Then
                    If param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired Then
                        msg = New GPMessage(esriGPMessageType.esriGPMessageTypeError, 735, param.DisplayName & ": Value is required")
                    End If
                ElseIf checkExistence AndAlso isInput AndAlso (TypeOf value Is IDataElement OrElse TypeOf value Is GPFeatureLayer) AndAlso Not Exists(value) Then
                    msg = New GPMessage(esriGPMessageType.esriGPMessageTypeError, 732, param.DisplayName & ": Dataset " & value.GetAsText & " does not exist")
                ElseIf TypeOf domain Is GPFieldDomain Then
                    Dim fc = DependencyFeatureClass(param, values)
                    If fc IsNot Nothing Then msg = CType(domain, GPFieldDomain).MemberOfFields(value, fc.Fields)
                ElseIf TypeOf domain Is GPCompositeDomain Then
                    Dim fc = DependencyFeatureClass(param, values)
                    msg = CType(domain, GPCompositeDomain).MemberOfFields(value, If(fc Is Nothing, Nothing, fc.Fields))
                ElseIf domain IsNot Nothing Then
                    msg = domain.MemberOf(value)
                End If
                result.Add(msg)
            Next
            Return result
        End Function

        ''' <summary>The feature class of the first parameter that param depends on.</summary>
        Private Function DependencyFeatureClass(param As IGPParameter, values As IArray) As IFeatureClass
            If param.Dependencies Is Nothing OrElse param.Dependencies.Count = 0 Then Return Nothing
            Dim depName = CStr(param.Dependencies.Element(0))
            For i = 0 To values.Count - 1
                Dim p = CType(values.Element(i), IGPParameter)
                If String.Equals(p.Name, depName, StringComparison.OrdinalIgnoreCase) Then Return GPData.OpenFeatureClass(UnpackGPValue(p))
            Next
            Return Nothing
        End Function
    End Class
    Public Class GPUtilitiesClass : Inherits GPUtilities
    End Class

    Public Interface IDEUtilities
        Function MakeDataElement(catalogPath As String, browseOptions As IDEBrowseOptions, dataType As IGPDataType) As IDataElement
        Sub RefreshCatalog(element As IDataElement)
    End Interface
    ''' <summary>Makes data elements from catalog paths. The stand-in has no catalog view to refresh.</summary>
    Public Class DEUtilities
        Implements IDEUtilities
        Public Function MakeDataElement(catalogPath As String, browseOptions As IDEBrowseOptions, dataType As IGPDataType) As IDataElement Implements IDEUtilities.MakeDataElement
            ' browseOptions is ignored here. The element is simply the value the data type makes
            ' from the catalog path.
            Return CType(dataType.CreateValue(catalogPath), IDataElement)
        End Function
        Public Sub RefreshCatalog(element As IDataElement) Implements IDEUtilities.RefreshCatalog
        End Sub
    End Class
    Public Class DEUtilitiesClass : Inherits DEUtilities
    End Class
#End Region

#Region "Environment and names"
    ''' <summary>The geoprocessing environment the host hands to a tool: whether outputs may be overwritten.</summary>
    Public Class GPEnvironmentManager
        Implements IGPEnvironmentManager, IGeoProcessorSettings
        Public Property OverwriteOutput As Boolean Implements IGeoProcessorSettings.OverwriteOutput
    End Class

    ''' <summary>The name of a factory's tool; opening it gets the tool from the factory.</summary>
    Public Class GPFunctionName
        Implements IGPName, IName
        Public Property Name As String = "" Implements IGPName.Name
        Public Property DisplayName As String = "" Implements IGPName.DisplayName
        Public Property Category As String = "" Implements IGPName.Category
        Public Property Factory As IGPFunctionFactory Implements IGPName.Factory
        Public Property NameString As String Implements IName.NameString
            Get
                Return Name
            End Get
            Set(v As String)
                Name = v
            End Set
        End Property
        Public Function Open() As Object Implements IName.Open
            Return If(Factory Is Nothing, Nothing, Factory.GetFunction(Name))
        End Function
    End Class

    ''' <summary>An array of tool names handed out as their enumeration.</summary>
    Public Class EnumGPName : Inherits ESRI.ArcGIS.esriSystem.Array
        Implements IEnumGPName
    End Class
    Public Class EnumGPNameClass : Inherits EnumGPName
    End Class
#End Region

End Namespace
