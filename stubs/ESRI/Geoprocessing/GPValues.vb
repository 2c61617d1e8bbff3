' Stand-in for the host's geoprocessing values, data types, domains, data elements and messages.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

#Region "Messages"
    ''' <summary>One message.</summary>
    Public Class GPMessage
        Implements IGPMessage
        Public Property Type As esriGPMessageType = esriGPMessageType.esriGPMessageTypeEmpty Implements IGPMessage.Type
        Public Property ErrorCode As Integer Implements IGPMessage.ErrorCode
        Public Property Description As String = "" Implements IGPMessage.Description
        Public Sub New()
        End Sub
        Public Sub New(type As esriGPMessageType, errorCode As Integer, description As String)
            Me.Type = type : Me.ErrorCode = errorCode : Me.Description = description
        End Sub
        Public Function IsError() As Boolean Implements IGPMessage.IsError
            Return Type = esriGPMessageType.esriGPMessageTypeError
        End Function
    End Class

    ''' <summary>Messages kept by index; Replace* at an index past the end pads with empty messages.</summary>
    Public Class GPMessages
        Implements IGPMessages
        Private ReadOnly _list As New List(Of IGPMessage)

        Public ReadOnly Property Count As Integer Implements IGPMessages.Count
            Get
                Return _list.Count
            End Get
        End Property
        Public Function GetMessage(index As Integer) As IGPMessage Implements IGPMessages.GetMessage
            Return _list(index)
        End Function
        Public Sub Add(message As IGPMessage) Implements IGPMessages.Add
            _list.Add(message)
        End Sub
        Public Sub AddWarning(description As String) Implements IGPMessages.AddWarning
            Add(New GPMessage(esriGPMessageType.esriGPMessageTypeWarning, 0, description))
        End Sub
        Public Sub AddError(errorCode As Integer, description As String) Implements IGPMessages.AddError
            Add(New GPMessage(esriGPMessageType.esriGPMessageTypeError, errorCode, description))
        End Sub
        Public Sub Replace(index As Integer, message As IGPMessage)
            While _list.Count <= index
                _list.Add(New GPMessage)
            End While
            _list(index) = message
        End Sub
        Public Sub ReplaceMessage(index As Integer, description As String) Implements IGPMessages.ReplaceMessage
            Replace(index, New GPMessage(esriGPMessageType.esriGPMessageTypeInformative, 0, description))
        End Sub
        Public Sub ReplaceWarning(index As Integer, description As String) Implements IGPMessages.ReplaceWarning
            Replace(index, New GPMessage(esriGPMessageType.esriGPMessageTypeWarning, 0, description))
        End Sub
        Public Sub ReplaceError(index As Integer, errorCode As Integer, description As String) Implements IGPMessages.ReplaceError
            Replace(index, New GPMessage(esriGPMessageType.esriGPMessageTypeError, errorCode, description))
        End Sub
        Public Sub Clear() Implements IGPMessages.Clear
            _list.Clear()
        End Sub
        Public ReadOnly Property Messages As IGPMessages Implements IGPMessages.Messages
            Get
                Return Me
            End Get
        End Property
    End Class
    Public Class GPMessagesClass : Inherits GPMessages
    End Class
#End Region

#Region "Data elements"
    ''' <summary>A value kept as text; Accepts tells which texts the type takes.</summary>
    Public MustInherit Class GPTextValue
        Implements IGPValue, IClone
        Protected Text As String = ""
        Public MustOverride ReadOnly Property DataType As IGPDataType Implements IGPValue.DataType
        Protected Overridable Function Accepts(s As String) As Boolean
            Return True
        End Function
        Public Overridable Function GetAsText() As String Implements IGPValue.GetAsText
            Return Text
        End Function
        Public Overridable Function SetAsText(s As String) As IGPMessage Implements IGPValue.SetAsText
            s = If(s, "").Trim
            If s <> "" AndAlso Not Accepts(s) Then
                Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Invalid value: " & s)
            End If
            Text = s
            Return New GPMessage
        End Function
        Public Overridable Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return Text = ""
        End Function
        Public Overridable Sub Empty() Implements IGPValue.Empty
            Text = ""
        End Sub
        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            SetAsText(CType(src, IGPValue).GetAsText)
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return TypeOf other Is IGPValue AndAlso CType(other, IGPValue).GetAsText = GetAsText()
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
    End Class

    ''' <summary>A dataset on disk, named by its catalog path; as a value its text is that path.</summary>
    Public MustInherit Class DataElementValue : Inherits GPTextValue
        Implements IDataElement
        Public Property Name As String = "" Implements IDataElement.Name
        Public Property CatalogPath As String Implements IDataElement.CatalogPath
            Get
                Return Text
            End Get
            Set(value As String)
                Text = If(value, "")
                Name = System.IO.Path.GetFileNameWithoutExtension(Text.TrimEnd("\"c, "/"c))
            End Set
        End Property
        Public Overrides Function SetAsText(s As String) As IGPMessage
            CatalogPath = s
            Return New GPMessage
        End Function
    End Class

    Public Class DETable : Inherits DataElementValue
        Implements IDETable
        Public Property Fields As IFields Implements IDETable.Fields
        Public Property Fields_2 As IFields Implements IDETable.Fields_2
            Get
                Return Fields
            End Get
            Set(v As IFields)
                Fields = v
            End Set
        End Property
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DETableType
            End Get
        End Property
    End Class

    Public Class DEFeatureClass : Inherits DETable
        Implements IDEFeatureClass, IDEFeatureClassEdit
        Public Property ShapeType As esriGeometryType Implements IDEFeatureClass.ShapeType, IDEFeatureClassEdit.ShapeType
        Public Property ShapeType_2 As esriGeometryType Implements IDEFeatureClass.ShapeType_2
            Get
                Return ShapeType
            End Get
            Set(v As esriGeometryType)
                ShapeType = v
            End Set
        End Property
        Public Property HasZ As Boolean Implements IDEFeatureClass.HasZ
        Public Property HasM As Boolean Implements IDEFeatureClass.HasM
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DEFeatureClassType
            End Get
        End Property
    End Class
    Public Class DEFeatureClassClass : Inherits DEFeatureClass
    End Class

    Public Class DEWorkspace : Inherits DataElementValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DEWorkspaceType
            End Get
        End Property
    End Class
    Public Class DEWorkspaceClass : Inherits DEWorkspace
    End Class

    Public Class DEFile : Inherits DataElementValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DEFileType
            End Get
        End Property
    End Class

    Public Class DETin : Inherits DataElementValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DETinType
            End Get
        End Property
    End Class

    Public Class DERasterDataset : Inherits DataElementValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DERasterDatasetType
            End Get
        End Property
    End Class

    Public Class DEBrowseOptions
        Implements IDEBrowseOptions
    End Class
    Public Class DEBrowseOptionsClass : Inherits DEBrowseOptions
    End Class
#End Region

#Region "Data element types"
    ''' <summary>A data type: makes a value of its kind from text.</summary>
    Public MustInherit Class GPDataType
        Implements IGPDataType
        Protected MustOverride Function NewValue() As IGPValue
        ''' <summary>
        ''' This name is the .NET class name, so DETableType gives "DETableType" and
        ''' DEFeatureClassTypeClass gives "DEFeatureClassTypeClass". The ArcObjects data types
        ''' report names without the Type suffix, such as "DETable" or "DEFeatureClass".
        ''' </summary>
        Public Overridable ReadOnly Property Name As String Implements IGPDataType.Name
            Get
                Return Me.GetType.Name
            End Get
        End Property
        Public Function CreateValue(text As String) As IGPValue Implements IGPDataType.CreateValue
            Dim v = NewValue()
            If v.SetAsText(text).IsError Then Return Nothing
            Return v
        End Function
    End Class

    ''' <summary>A data type whose values are made with New T.</summary>
    Public Class GPDataTypeOf(Of T As {IGPValue, New}) : Inherits GPDataType
        Protected Overrides Function NewValue() As IGPValue
            Return New T
        End Function
    End Class

    Public Class DETableType : Inherits GPDataTypeOf(Of DETable)
    End Class
    Public Class DEFeatureClassType : Inherits GPDataTypeOf(Of DEFeatureClass)
        Implements IDEFeatureClassType
    End Class
    Public Class DEFeatureClassTypeClass : Inherits DEFeatureClassType
    End Class
    Public Class DEWorkspaceType : Inherits GPDataTypeOf(Of DEWorkspace)
        Implements IDEWorkspaceType
    End Class
    Public Class DEWorkspaceTypeClass : Inherits DEWorkspaceType
    End Class
    Public Class DEFileType : Inherits GPDataTypeOf(Of DEFile)
    End Class
    Public Class DETinType : Inherits GPDataTypeOf(Of DETin)
    End Class
    Public Class DERasterDatasetType : Inherits GPDataTypeOf(Of DERasterDataset)
    End Class

    ''' <summary>The type of a field parameter: its values are fields, named by their text.</summary>
    Public Class FieldType : Inherits GPDataType
        Protected Overrides Function NewValue() As IGPValue
            Return New Field
        End Function
    End Class
    Public Class FieldTypeClass : Inherits FieldType
    End Class
#End Region

End Namespace
