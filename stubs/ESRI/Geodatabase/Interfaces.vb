' Stand-in for the host's ESRI.ArcGIS.Geodatabase interfaces and enums: workspaces, datasets, tables, feature classes, fields, indexes, rows, cursors, filters, selection sets.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
        esriFieldTypeRaster = 9
        esriFieldTypeGUID = 10
        esriFieldTypeGlobalID = 11
        esriFieldTypeXML = 12
    End Enum

    Public Enum esriDatasetType
        ''' <summary>
        ''' Only the feature-class value is defined here, with the same value 5 that ArcObjects
        ''' uses; the library's enum lists many more dataset types, such as tables and rasters.
        ''' </summary>
        esriDTFeatureClass = 5
    End Enum

    Public Enum esriFeatureType
        ''' <summary>
        ''' Only simple features exist here; the ArcObjects enum also has annotation, dimension and
        ''' network feature types.
        ''' </summary>
        esriFTSimple = 1
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelEnvelopeIntersects = 2
        esriSpatialRelIndexIntersects = 3
        esriSpatialRelTouches = 4
        esriSpatialRelOverlaps = 5
        esriSpatialRelCrosses = 6
        esriSpatialRelWithin = 7
        ''' <summary>
        ''' The enum stops at Contains; ArcObjects also has esriSpatialRelRelation, which relates
        ''' shapes by a relate string.
        ''' </summary>
        esriSpatialRelContains = 8
    End Enum

    Public Enum esriSelectionType
        ''' <summary>
        ''' Only id-set selections exist here; ArcObjects also offers snapshot and hybrid selection
        ''' types.
        ''' </summary>
        esriSelectionTypeIDSet = 1
    End Enum

    Public Enum esriSelectionOption
        esriSelectionOptionOnlyOne = 1
        esriSelectionOptionNormal = 2
        esriSelectionOptionEmpty = 3
    End Enum

#Region "Workspaces and datasets"
    ''' <summary>A workspace: here a folder of shapefiles.</summary>
    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspace2 : Inherits IWorkspace
        ReadOnly Property NameExists(datasetType As esriDatasetType, name As String) As Boolean
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(name As String) As IFeatureClass
        Function CreateFeatureClass(name As String, fields As IFields, CLSID As UID, EXTCLSID As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property BrowseName As String
        ReadOnly Property Workspace As IWorkspace
        Function CanDelete() As Boolean
        Sub Delete()
        Sub Rename(name As String)
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
        ReadOnly Property Extent As IEnvelope
    End Interface

    ''' <summary>A TIN dataset.</summary>
    Public Interface ITin
    End Interface
#End Region

#Region "Fields"
    Public Interface IGeometryDef
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property HasZ As Boolean
        ReadOnly Property HasM As Boolean
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit : Inherits IGeometryDef
        Shadows Property GeometryType As esriGeometryType
        Shadows Property HasZ As Boolean
        Shadows Property HasM As Boolean
        Shadows Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property AliasName As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property Length As Integer
        ReadOnly Property Precision As Integer
        ReadOnly Property Scale As Integer
        ReadOnly Property Editable As Boolean
        ReadOnly Property IsNullable As Boolean
        ReadOnly Property DefaultValue As Object
        ReadOnly Property GeometryDef As IGeometryDef
    End Interface

    Public Interface IFieldEdit : Inherits IField
        Shadows Property Name As String
        Shadows Property AliasName As String
        Shadows Property Type As esriFieldType
        Shadows Property Length As Integer
        Shadows Property Precision As Integer
        Shadows Property Scale As Integer
        Shadows Property Editable As Boolean
        Shadows Property IsNullable As Boolean
        Shadows Property DefaultValue As Object
        Shadows Property GeometryDef As IGeometryDef
        ''' <summary>
        ''' In ArcObjects the _2 members are write-only setters, and IFieldEdit does not redeclare
        ''' Name, Type and the other IField members as writable. In this stub both the plain and the
        ''' _2 forms can be read and written.
        ''' </summary>
        Property Name_2 As String
        Property Type_2 As esriFieldType
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(index As Integer) As IField
        Function FindField(name As String) As Integer
    End Interface

    Public Interface IFieldsEdit : Inherits IFields
        Sub AddField(field As IField)
        Sub DeleteField(field As IField)
    End Interface

    Public Interface IIndex
        ReadOnly Property Name As String
        ReadOnly Property Fields As IFields
        ReadOnly Property IsUnique As Boolean
        ReadOnly Property IsAscending As Boolean
    End Interface

    Public Interface IIndexEdit : Inherits IIndex
        ''' <summary>
        ''' As with IFieldEdit, these _2 members are write-only setters in ArcObjects, while here
        ''' they can also be read.
        ''' </summary>
        Property Name_2 As String
        Property Fields_2 As IFields
        Property IsUnique_2 As Boolean
        Property IsAscending_2 As Boolean
    End Interface

    Public Interface IIndexes
        ReadOnly Property IndexCount As Integer
        ReadOnly Property Index(i As Integer) As IIndex
    End Interface
#End Region

#Region "Tables and feature classes"
    Public Interface IClass
        ReadOnly Property Fields As IFields
        ReadOnly Property OIDFieldName As String
        Function FindField(name As String) As Integer
        Sub AddField(field As IField)
        Sub DeleteField(field As IField)
        ReadOnly Property Indexes As IIndexes
        Sub AddIndex(index As IIndex)
    End Interface

    Public Interface IObjectClass : Inherits IClass
        ReadOnly Property AliasName As String
    End Interface

    Public Interface ITable : Inherits IClass
    End Interface

    Public Interface IFeatureClass : Inherits IObjectClass
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property ShapeFieldName As String
        Function FeatureCount(queryFilter As IQueryFilter) As Integer
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor
        Function Update(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor
        Function Insert(useBuffering As Boolean) As IFeatureCursor
        Function [Select](queryFilter As IQueryFilter, selType As esriSelectionType, selOption As esriSelectionOption, selectionContainer As IWorkspace) As ISelectionSet
    End Interface
#End Region

#Region "Rows and cursors"
    Public Interface IRowBuffer
        Property Value(index As Integer) As Object
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IRow : Inherits IRowBuffer
        ReadOnly Property OID As Integer
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IFeature : Inherits IRow
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
        ReadOnly Property Extent As IEnvelope
    End Interface

    Public Interface IFeatureBuffer : Inherits IRowBuffer
        Property Shape As IGeometry
    End Interface

    Public Interface ICursor
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields As IFields
        Function FindField(name As String) As Integer
        Function NextFeature() As IFeature
        Function InsertFeature(buffer As IFeatureBuffer) As Object
        Sub UpdateFeature(feature As IFeature)
        Sub DeleteFeature()
        Sub Flush()
    End Interface
#End Region

#Region "Filters, selections, sorting"
    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface

    Public Interface IQueryFilter2 : Inherits IQueryFilter
    End Interface

    Public Interface ISpatialFilter : Inherits IQueryFilter
        Property Geometry As IGeometry
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        Sub Search(queryFilter As IQueryFilter, recycling As Boolean, ByRef cursor As ICursor)
        Sub Add(OID As Integer)
    End Interface

    Public Interface ITableSort
        Property Table As ITable
        Property SelectionSet As ISelectionSet
        Property QueryFilter As IQueryFilter
        Property Fields As String
        Property Ascending(field As String) As Boolean
        ReadOnly Property Rows As ICursor
        Sub Sort(trackCancel As ITrackCancel)
    End Interface
#End Region

End Namespace
