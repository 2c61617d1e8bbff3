' Stand-in for the host's geoprocessing framework: function, parameter, value, type, domain and message interfaces.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriDEType
        esriDTTool = 29
    End Enum

    Public Enum esriGPMessageType
        esriGPMessageTypeInformative = 0
        esriGPMessageTypeWarning = 50
        esriGPMessageTypeError = 100
        esriGPMessageTypeEmpty = 101
    End Enum

    ''' <summary>One message: its type, error code and text.</summary>
    Public Interface IGPMessage
        Property Type As esriGPMessageType
        Property ErrorCode As Integer
        Property Description As String
        Function IsError() As Boolean
    End Interface

    ''' <summary>A list of messages, kept by index.</summary>
    Public Interface IGPMessages
        ReadOnly Property Count As Integer
        Function GetMessage(index As Integer) As IGPMessage
        Sub Add(message As IGPMessage)
        Sub AddWarning(description As String)
        Sub AddError(errorCode As Integer, description As String)
        Sub ReplaceMessage(index As Integer, description As String)
        Sub ReplaceWarning(index As Integer, description As String)
        Sub ReplaceError(index As Integer, errorCode As Integer, description As String)
        Sub Clear()
        ''' <summary>The message collection itself.</summary>
        ReadOnly Property Messages As IGPMessages
    End Interface

    ''' <summary>A geoprocessing value, read and written as text.</summary>
    Public Interface IGPValue
        ReadOnly Property DataType As IGPDataType
        Function GetAsText() As String
        Function SetAsText(text As String) As IGPMessage
        Function IsEmpty() As Boolean
        Sub Empty()
    End Interface

    ''' <summary>A value held by a model variable.</summary>
    Public Interface IGPVariable
        Property Value As IGPValue
    End Interface

    ''' <summary>The type of a value: makes values from text.</summary>
    Public Interface IGPDataType
        ReadOnly Property Name As String
        Function CreateValue(text As String) As IGPValue
    End Interface

    ''' <summary>The values a parameter accepts.</summary>
    Public Interface IGPDomain
        Function MemberOf(value As IGPValue) As IGPMessage
    End Interface

    Public Interface IGPCodedValueDomain
        Inherits IGPDomain
        Sub AddStringCode(value As String, code As String)
    End Interface

    Public Interface IGPDoubleType
        Inherits IGPDataType
    End Interface

    Public Interface IGPStringType
        Inherits IGPDataType
    End Interface

    Public Interface IDEFeatureClassType
        Inherits IGPDataType
    End Interface

    Public Interface IDEWorkspaceType
        Inherits IGPDataType
    End Interface

    ''' <summary>A data element: the description of a dataset on disk.</summary>
    Public Interface IDataElement
        Property Name As String
        Property CatalogPath As String
    End Interface

    Public Interface IDETable
        Property Fields As IFields
        Property Fields_2 As IFields
    End Interface

    Public Interface IDEFeatureClass
        Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        Property ShapeType_2 As ESRI.ArcGIS.Geometry.esriGeometryType
        Property HasZ As Boolean
        Property HasM As Boolean
    End Interface

    Public Interface IDEFeatureClassEdit
        Property ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
    End Interface

    Public Interface IDEBrowseOptions
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 1
        esriGPParameterDirectionOutput = 2
    End Enum

    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
        esriGPParameterTypeDerived = 2
    End Enum

    ''' <summary>A geoprocessing tool.</summary>
    Public Interface IGPFunction
        ReadOnly Property Name As String
        ReadOnly Property DisplayName As String
        ReadOnly Property FullName As IName
        ReadOnly Property ParameterInfo As IArray
        ReadOnly Property HelpFile As String
        ReadOnly Property HelpContext As Integer
        ReadOnly Property MetadataFile As String
        ReadOnly Property DialogCLSID As UID
        Function IsLicensed() As Boolean
        Function GetRenderer(pParam As IGPParameter) As Object
        Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages
        Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As ESRI.ArcGIS.Geodatabase.IGPMessages)
    End Interface

    ''' <summary>A tool that can run in the background.</summary>
    Public Interface IGPToolBackground
        Property CanRunInBackground As Boolean
    End Interface

    ''' <summary>Hands out a toolbox's tools by name.</summary>
    Public Interface IGPFunctionFactory
        ReadOnly Property [Alias] As String
        ReadOnly Property CLSID As UID
        ReadOnly Property Name As String
        Function GetFunction(name As String) As IGPFunction
        Function GetFunctionEnvironments() As IEnumGPEnvironment
        Function GetFunctionName(name As String) As IGPName
        Function GetFunctionNames() As IEnumGPName
    End Interface

    ''' <summary>The name of a tool of a factory.</summary>
    Public Interface IGPName
        Property Name As String
        Property DisplayName As String
        Property Category As String
        Property Factory As IGPFunctionFactory
    End Interface

    ''' <summary>
    ''' Declares no members in this stub, whereas the library's IEnumGPName lets callers walk the
    ''' names with Next and Reset.
    ''' </summary>
    Public Interface IEnumGPName
    End Interface

    Public Interface IEnumGPEnvironment
    End Interface

    ''' <summary>
    ''' Declares no members in this stub, unlike the library's IGPEnvironmentManager, through which
    ''' a tool reads the environment settings it runs under.
    ''' </summary>
    Public Interface IGPEnvironmentManager
    End Interface

    Public Interface IGeoProcessorSettings
        Property OverwriteOutput As Boolean
    End Interface

    ''' <summary>A tool parameter as the tool and the host read it.</summary>
    Public Interface IGPParameter
        ReadOnly Property Name As String
        ReadOnly Property DisplayName As String
        ReadOnly Property DataType As ESRI.ArcGIS.Geodatabase.IGPDataType
        ReadOnly Property Value As ESRI.ArcGIS.Geodatabase.IGPValue
        ReadOnly Property Direction As esriGPParameterDirection
        ReadOnly Property ParameterType As esriGPParameterType
        ReadOnly Property Domain As ESRI.ArcGIS.Geodatabase.IGPDomain
        ReadOnly Property Enabled As Boolean
        ReadOnly Property Altered As Boolean
        ReadOnly Property Dependencies As IArray
        ReadOnly Property ControlCLSID As UID
    End Interface

    Public Interface IGPParameter3
        Inherits IGPParameter
    End Interface

    ''' <summary>A tool parameter as the tool builds it.</summary>
    Public Interface IGPParameterEdit
        Property Name As String
        Property DisplayName As String
        Property DataType As ESRI.ArcGIS.Geodatabase.IGPDataType
        Property Value As ESRI.ArcGIS.Geodatabase.IGPValue
        Property Direction As esriGPParameterDirection
        Property ParameterType As esriGPParameterType
        Property Domain As ESRI.ArcGIS.Geodatabase.IGPDomain
        Property Enabled As Boolean
        Property Altered As Boolean
        Property ControlCLSID As UID
        Sub AddDependency(name As String)
    End Interface

    Public Interface IGPParameterEdit2
        Inherits IGPParameterEdit
    End Interface

    Public Interface IGPParameterEdit3
        Inherits IGPParameterEdit2
    End Interface

End Namespace
