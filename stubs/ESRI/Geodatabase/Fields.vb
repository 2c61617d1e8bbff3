' Stand-in for the host's field and index co-classes (ESRI.ArcGIS.Geodatabase Field, Fields, GeometryDef, Index): plain holders of a field's or an index's definition.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>The geometry type, Z/M awareness and spatial reference of a shape field.</summary>
    Public Class GeometryDef
        Implements IGeometryDefEdit, IClone
        Public Property GeometryType As esriGeometryType Implements IGeometryDef.GeometryType, IGeometryDefEdit.GeometryType
        Public Property HasZ As Boolean Implements IGeometryDef.HasZ, IGeometryDefEdit.HasZ
        Public Property HasM As Boolean Implements IGeometryDef.HasM, IGeometryDefEdit.HasM
        Public Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference, IGeometryDefEdit.SpatialReference

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Dim g = CType(src, IGeometryDef)
            GeometryType = g.GeometryType : HasZ = g.HasZ : HasM = g.HasM : SpatialReference = g.SpatialReference
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim g = TryCast(other, IGeometryDef)
            Return g IsNot Nothing AndAlso g.GeometryType = GeometryType AndAlso g.HasZ = HasZ AndAlso g.HasM = HasM
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
    End Class
    Public Class GeometryDefClass : Inherits GeometryDef
    End Class

    ''' <summary>A field's definition; as a tool's parameter value its text is the field's name.</summary>
    Public Class Field
        Implements IFieldEdit, IClone, IGPValue
        Private _alias As String
        Public Property Name As String = "" Implements IField.Name, IFieldEdit.Name, IFieldEdit.Name_2
        Public Property AliasName As String Implements IField.AliasName, IFieldEdit.AliasName
            Get
                Return If(String.IsNullOrEmpty(_alias), Name, _alias)
            End Get
            Set(value As String)
                _alias = value
            End Set
        End Property
        Public Property Type As esriFieldType = esriFieldType.esriFieldTypeString Implements IField.Type, IFieldEdit.Type, IFieldEdit.Type_2
        Public Property Length As Integer Implements IField.Length, IFieldEdit.Length
        Public Property Precision As Integer Implements IField.Precision, IFieldEdit.Precision
        Public Property Scale As Integer Implements IField.Scale, IFieldEdit.Scale
        Public Property Editable As Boolean = True Implements IField.Editable, IFieldEdit.Editable
        Public Property IsNullable As Boolean = True Implements IField.IsNullable, IFieldEdit.IsNullable
        Public Property DefaultValue As Object Implements IField.DefaultValue, IFieldEdit.DefaultValue
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef, IFieldEdit.GeometryDef

        Public ReadOnly Property DataType As IGPDataType Implements IGPValue.DataType
            Get
                Return New FieldType
            End Get
        End Property
        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return Name
        End Function
        Public Function SetAsText(text As String) As IGPMessage Implements IGPValue.SetAsText
            Name = If(text, "").Trim
            Return New GPMessage
        End Function
        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return Name = ""
        End Function
        Public Sub Empty() Implements IGPValue.Empty
            Name = ""
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim c = CType(MemberwiseClone(), Field)
            If TypeOf GeometryDef Is IClone Then c.GeometryDef = CType(CType(GeometryDef, IClone).Clone(), IGeometryDef)
            Return c
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Dim f = CType(src, IField)
            Name = f.Name : _alias = f.AliasName : Type = f.Type : Length = f.Length : Precision = f.Precision : Scale = f.Scale
            Editable = f.Editable : IsNullable = f.IsNullable : DefaultValue = f.DefaultValue : GeometryDef = f.GeometryDef
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim f = TryCast(other, IField)
            Return f IsNot Nothing AndAlso String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase) AndAlso f.Type = Type
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
    End Class
    Public Class FieldClass : Inherits Field
    End Class

    ''' <summary>An ordered collection of fields; names are found without regard to case.</summary>
    Public Class Fields
        Implements IFieldsEdit, IClone
        Friend ReadOnly Items As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property Field(index As Integer) As IField Implements IFields.Field
            Get
                ' A bad index throws the ArgumentOutOfRangeException of the .NET List here, where
                ' ArcObjects reports the failure as a COM error.
                Return Items(index)
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IFields.FindField
            Return Items.FindIndex(Function(f) f IsNot Nothing AndAlso String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Sub AddField(field As IField) Implements IFieldsEdit.AddField
            Items.Add(field)
        End Sub
        Public Sub DeleteField(field As IField) Implements IFieldsEdit.DeleteField
            Dim i = Items.IndexOf(field)
            If i < 0 AndAlso field IsNot Nothing Then i = FindField(field.Name)
            If i >= 0 Then Items.RemoveAt(i)
        End Sub
        ''' <summary>A deep copy: each field is cloned.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As New Fields
            For Each f In Items
                c.Items.Add(If(TypeOf f Is IClone, CType(CType(f, IClone).Clone(), IField), f))
            Next
            Return c
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Items.Clear()
            Items.AddRange(CType(CType(src, IClone).Clone(), Fields).Items)
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim f = TryCast(other, IFields)
            If f Is Nothing OrElse f.FieldCount <> Items.Count Then Return False
            For i = 0 To Items.Count - 1
                If Not String.Equals(f.Field(i).Name, Items(i).Name, StringComparison.OrdinalIgnoreCase) Then Return False
            Next
            Return True
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
    End Class
    Public Class FieldsClass : Inherits Fields
    End Class

    ''' <summary>An index: its name, the fields it orders, whether unique and ascending.</summary>
    Public Class Index
        Implements IIndexEdit
        Public Property Name As String = "" Implements IIndex.Name, IIndexEdit.Name_2
        Public Property Fields As IFields = New Fields Implements IIndex.Fields, IIndexEdit.Fields_2
        Public Property IsUnique As Boolean Implements IIndex.IsUnique, IIndexEdit.IsUnique_2
        Public Property IsAscending As Boolean = True Implements IIndex.IsAscending, IIndexEdit.IsAscending_2
    End Class

    ''' <summary>The indexes of a class.</summary>
    Public Class Indexes
        Implements IIndexes
        Friend ReadOnly Items As New List(Of IIndex)
        Public ReadOnly Property IndexCount As Integer Implements IIndexes.IndexCount
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property Index(i As Integer) As IIndex Implements IIndexes.Index
            Get
                ' As with Fields.Field, a bad index throws a .NET ArgumentOutOfRangeException here
                ' instead of the COM error that ArcObjects raises.
                Return Items(i)
            End Get
        End Property
    End Class

End Namespace
