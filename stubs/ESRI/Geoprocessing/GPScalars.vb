' Stand-in for the host's geoprocessing values (boolean, number, text, layer, table, spatial reference, envelope), their types and domains.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geoprocessing

#Region "Values"
    Public Interface IGPBoolean
        Property Value As Boolean
    End Interface
    Public Class GPBoolean : Inherits GPTextValue
        Implements IGPBoolean
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPBooleanType
            End Get
        End Property
        Protected Overrides Function Accepts(s As String) As Boolean
            Return Boolean.TryParse(s, Nothing)
        End Function
        Public Property Value As Boolean Implements IGPBoolean.Value
            Get
                Return Text <> "" AndAlso Boolean.Parse(Text)
            End Get
            Set(v As Boolean)
                Text = v.ToString.ToLowerInvariant
            End Set
        End Property
    End Class
    Public Class GPBooleanClass : Inherits GPBoolean
    End Class

    Public Class GPDouble : Inherits GPTextValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPDoubleType
            End Get
        End Property
        Protected Overrides Function Accepts(s As String) As Boolean
            Return IsNumeric(s)
        End Function
        Public Property Value As Double
            Get
                Return If(Text = "", 0, CDbl(Text))
            End Get
            Set(v As Double)
                Text = CStr(v)
            End Set
        End Property
    End Class
    Public Class GPDoubleClass : Inherits GPDouble
    End Class

    Public Interface IGPLong
        Property Value As Integer
    End Interface
    Public Class GPLong : Inherits GPTextValue
        Implements IGPLong
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPLongType
            End Get
        End Property
        Protected Overrides Function Accepts(s As String) As Boolean
            Return Integer.TryParse(s, Nothing)
        End Function
        Public Property Value As Integer Implements IGPLong.Value
            Get
                Return If(Text = "", 0, CInt(Text))
            End Get
            Set(v As Integer)
                Text = CStr(v)
            End Set
        End Property
    End Class
    Public Class GPLongClass : Inherits GPLong
    End Class

    Public Interface IGPString
        Property Value As String
    End Interface
    Public Class GPString : Inherits GPTextValue
        Implements IGPString
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPStringType
            End Get
        End Property
        Public Overrides Function SetAsText(s As String) As IGPMessage
            Text = If(s, "")
            Return New GPMessage
        End Function
        Public Property Value As String Implements IGPString.Value
            Get
                Return Text
            End Get
            Set(v As String)
                Text = If(v, "")
            End Set
        End Property
    End Class
    Public Class GPStringClass : Inherits GPString
    End Class

    ''' <summary>An SQL where clause.</summary>
    Public Class GPSQLExpression : Inherits GPString
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPSQLExpressionType
            End Get
        End Property
    End Class

    ''' <summary>A feature layer: a layer name or the catalog path of a feature class.</summary>
    Public Class GPFeatureLayer : Inherits GPTextValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPFeatureLayerType
            End Get
        End Property
    End Class
    Public Class GPFeatureLayerClass : Inherits GPFeatureLayer
    End Class

    ''' <summary>A TIN layer: a layer name or the catalog path of a TIN.</summary>
    Public Class GPTinLayer : Inherits GPTextValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPTinLayerType
            End Get
        End Property
    End Class

    Public Class GPRasterLayer : Inherits GPTextValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPRasterLayerType
            End Get
        End Property
    End Class

    Public Interface IGPSpatialReference
        Property SpatialReference As ISpatialReference
    End Interface
    ''' <summary>A spatial reference; its text is the reference's name, or the path of the .prj file it was read from.</summary>
    Public Class GPSpatialReference : Inherits GPTextValue
        Implements IGPSpatialReference
        Private _sr As ISpatialReference
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPSpatialReferenceType
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference Implements IGPSpatialReference.SpatialReference
            Get
                Return _sr
            End Get
            Set(v As ISpatialReference)
                _sr = v
                Text = If(v Is Nothing, "", v.Name)
            End Set
        End Property
        ''' <summary>
        ''' A .prj file's path (found whatever its case) as the text: the reference is read from the file as a layer's
        ''' .prj is; any other text, or a file that holds no GEOGCS or PROJCS, is refused.
        ''' </summary>
        Protected Overrides Function Accepts(s As String) As Boolean
            s = ShapefileFeatureClass.FindPath(s)
            Return s.EndsWith(".prj", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(s) AndAlso {"GEOGCS", "PROJCS"}.Any(Function(k) IO.File.ReadAllText(s).TrimStart().StartsWith(k, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Overrides Function SetAsText(s As String) As IGPMessage
            Dim msg = MyBase.SetAsText(s)
            If Not msg.IsError AndAlso Text <> "" Then _sr = ShapefileFeatureClass.ReadPrj(IO.File.ReadAllText(ShapefileFeatureClass.FindPath(Text)))
            Return msg
        End Function
        Public Overrides Sub Empty()
            _sr = Nothing : Text = ""
        End Sub
    End Class
    Public Class GPSpatialReferenceClass : Inherits GPSpatialReference
    End Class

    Public Interface IGPEnvelope
        Property Extent As IEnvelope
    End Interface
    ''' <summary>An extent; its text is "XMin YMin XMax YMax"; one set from an envelope keeps its reference.</summary>
    Public Class GPEnvelope : Inherits GPTextValue
        Implements IGPEnvelope
        Private _sr As ISpatialReference
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPEnvelopeType
            End Get
        End Property
        Private Shared Function Parse(s As String) As Double()
            Dim parts = s.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length <> 4 OrElse Not parts.All(Function(p) IsNumeric(p)) Then Return Nothing
            Return parts.Select(Function(p) CDbl(p)).ToArray
        End Function
        Protected Overrides Function Accepts(s As String) As Boolean
            Return Parse(s) IsNot Nothing
        End Function
        Public Property Extent As IEnvelope Implements IGPEnvelope.Extent
            Get
                Dim c = Parse(Text)
                If c Is Nothing Then Return Nothing
                Dim e As IEnvelope = New Envelope
                e.PutCoords(c(0), c(1), c(2), c(3))
                e.SpatialReference = _sr
                Return e
            End Get
            Set(v As IEnvelope)
                Text = If(v Is Nothing OrElse v.IsEmpty, "", String.Join(" ", CStr(v.XMin), CStr(v.YMin), CStr(v.XMax), CStr(v.YMax)))
                _sr = If(v Is Nothing, Nothing, v.SpatialReference)
            End Set
        End Property
    End Class

    Public Interface IGPValueTable
        Sub AddDataType(dataType As IGPDataType)
        ReadOnly Property RecordCount As Integer
        Function GetValue(record As Integer, field As Integer) As IGPValue
        Sub SetValue(record As Integer, field As Integer, value As IGPValue)
        Sub RemoveRecord(record As Integer)
    End Interface
    ''' <summary>Rows of values, one column a data type; its text is rows joined by ";", values by " ".</summary>
    Public Class GPValueTable : Inherits GPTextValue
        Implements IGPValueTable
        Private _types As New List(Of IGPDataType)
        Private _rows As New List(Of IGPValue())
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Dim t As New GPValueTableType
                For Each d In _types
                    t.AddDataType(d, d.Name, 0, Nothing)
                Next
                Return t
            End Get
        End Property
        Public Sub AddDataType(dataType As IGPDataType) Implements IGPValueTable.AddDataType
            _types.Add(dataType)
        End Sub
        Public ReadOnly Property RecordCount As Integer Implements IGPValueTable.RecordCount
            Get
                Return _rows.Count
            End Get
        End Property
        Friend ReadOnly Property ColumnCount As Integer
            Get
                Return _types.Count
            End Get
        End Property
        Public Function GetValue(record As Integer, field As Integer) As IGPValue Implements IGPValueTable.GetValue
            Return _rows(record)(field)
        End Function
        Public Sub SetValue(record As Integer, field As Integer, value As IGPValue) Implements IGPValueTable.SetValue
            While _rows.Count <= record
                _rows.Add(NewRow())
            End While
            _rows(record)(field) = value
        End Sub
        Private Function NewRow() As IGPValue()
            Return _types.Select(Function(t) t.CreateValue("")).ToArray
        End Function
        Public Sub RemoveRecord(record As Integer) Implements IGPValueTable.RemoveRecord
            _rows.RemoveAt(record)
        End Sub
        Public Overrides Function GetAsText() As String
            Return String.Join(";", _rows.Select(Function(r) String.Join(" ", r.Select(Function(v) Quote(If(v Is Nothing, "", v.GetAsText))))))
        End Function
        Private Shared Function Quote(s As String) As String
            Return If(s.Contains(" ") OrElse s = "", "'" & s & "'", s)
        End Function
        Public Overrides Function SetAsText(text As String) As IGPMessage
            _rows.Clear()
            For Each rec In If(text, "").Split(";"c).Where(Function(r) r.Trim <> "")
                Dim cells = System.Text.RegularExpressions.Regex.Matches(rec, "'([^']*)'|(\S+)").Cast(Of System.Text.RegularExpressions.Match) _
                    .Select(Function(m) If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)).ToArray
                Dim row = NewRow()
                For i = 0 To Math.Min(cells.Length, row.Length) - 1
                    Dim v = _types(i).CreateValue(cells(i))
                    If v Is Nothing Then Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 1, "Invalid value: " & cells(i))
                    row(i) = v
                Next
                _rows.Add(row)
            Next
            Return New GPMessage
        End Function
        Public Overrides Function IsEmpty() As Boolean
            Return _rows.Count = 0
        End Function
        Public Overrides Sub Empty()
            _rows.Clear()
        End Sub
        Public Overrides Function Clone() As IClone
            Dim c = CType(MemberwiseClone(), GPValueTable)
            c._types = New List(Of IGPDataType)(_types)
            c._rows = _rows.Select(Function(r) CType(r.Clone, IGPValue())).ToList
            Return c
        End Function
    End Class
    Public Class GPValueTableClass : Inherits GPValueTable
    End Class
#End Region

#Region "Data types"
    Public Class GPBooleanType : Inherits GPDataTypeOf(Of GPBoolean)
    End Class
    Public Class GPBooleanTypeClass : Inherits GPBooleanType
    End Class
    Public Class GPDoubleType : Inherits GPDataTypeOf(Of GPDouble)
        Implements IGPDoubleType
    End Class
    Public Class GPDoubleTypeClass : Inherits GPDoubleType
    End Class
    Public Class GPLongType : Inherits GPDataTypeOf(Of GPLong)
    End Class
    Public Class GPLongTypeClass : Inherits GPLongType
    End Class
    Public Class GPStringType : Inherits GPDataTypeOf(Of GPString)
        Implements IGPStringType
    End Class
    Public Class GPStringTypeClass : Inherits GPStringType
    End Class
    Public Class GPSQLExpressionType : Inherits GPDataTypeOf(Of GPSQLExpression)
    End Class
    Public Class GPFeatureLayerType : Inherits GPDataTypeOf(Of GPFeatureLayer)
    End Class
    Public Class GPFeatureLayerTypeClass : Inherits GPFeatureLayerType
    End Class
    Public Class GPTinLayerType : Inherits GPDataTypeOf(Of GPTinLayer)
        ''' <summary>The name the tools compare a TIN layer value's type with.</summary>
        Public Overrides ReadOnly Property Name As String
            Get
                Return "TinLayerType"
            End Get
        End Property
    End Class
    Public Class GPRasterLayerType : Inherits GPDataTypeOf(Of GPRasterLayer)
    End Class
    Public Class GPSpatialReferenceType : Inherits GPDataTypeOf(Of GPSpatialReference)
    End Class
    Public Class GPSpatialReferenceTypeClass : Inherits GPSpatialReferenceType
    End Class
    Public Class GPEnvelopeType : Inherits GPDataTypeOf(Of GPEnvelope)
    End Class

    Public Interface IGPValueTableType
        Sub AddDataType(dataType As IGPDataType, name As String, width As Integer, controlCLSID As UID)
    End Interface
    ''' <summary>The type of a value table: its columns' types.</summary>
    Public Class GPValueTableType : Inherits GPDataType
        Implements IGPValueTableType
        Private ReadOnly _types As New List(Of IGPDataType)
        Public Sub AddDataType(dataType As IGPDataType, name As String, width As Integer, controlCLSID As UID) Implements IGPValueTableType.AddDataType
            ' Only the column's data type is kept here, and the name, width and controlCLSID
            ' arguments are ignored; in the library these give the column's heading and display
            ' width.
            _types.Add(dataType)
        End Sub
        Protected Overrides Function NewValue() As IGPValue
            Dim t As New GPValueTable
            For Each d In _types
                t.AddDataType(d)
            Next
            Return t
        End Function
    End Class
    Public Class GPValueTableTypeClass : Inherits GPValueTableType
    End Class
#End Region

End Namespace
