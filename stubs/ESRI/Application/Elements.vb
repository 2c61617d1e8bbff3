' Stand-in for the host's ESRI.ArcGIS.Carto graphic elements: a geometry, a name and a symbol, as set on them.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface IElement
        Property Geometry As IGeometry
        Sub QueryBounds(display As IDisplay, bounds As IEnvelope)
    End Interface

    Public Interface IElementProperties
        Property Name As String
    End Interface

    Public Interface ILineElement
        Property Symbol As ILineSymbol
    End Interface

    Public Interface IMarkerElement
        Property Symbol As IMarkerSymbol
    End Interface

    Public Interface IFillShapeElement
        Property Symbol As IFillSymbol
    End Interface

    Public Interface ITextElement
        Property Symbol As ITextSymbol
        Property Text As String
    End Interface

    Public Interface IGroupElement
        Sub AddElement(element As IElement)
    End Interface

    Public Interface IPolygonElement
    End Interface
    Public Interface IRectangleElement
    End Interface
    Public Interface ICircleElement
    End Interface
    Public Interface IEllipseElement
    End Interface
    Public Interface IPictureElement
    End Interface
    Public Interface IInkGraphic
    End Interface

    ''' <summary>An element: its geometry and name; its bounds are the geometry's envelope. Clone copies the geometry.</summary>
    Public MustInherit Class ElementBase
        Implements IElement, IElementProperties, IClone

        Public Overridable Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String = "" Implements IElementProperties.Name

        ''' <summary>
        ''' The display is ignored and the bounds are only the geometry's envelope, unlike
        ''' ArcObjects, where the display is used so that the extent of the drawn symbol is counted
        ''' too.
        ''' </summary>
        Public Overridable Sub QueryBounds(display As IDisplay, bounds As IEnvelope) Implements IElement.QueryBounds
            If Geometry Is Nothing Then bounds.SetEmpty() Else Geometry.QueryEnvelope(bounds)
        End Sub

        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Dim c = CType(MemberwiseClone(), ElementBase)
            If TypeOf Geometry Is IClone Then c.Geometry = CType(CType(Geometry, IClone).Clone(), IGeometry)
            Return c
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Dim e = CType(src, ElementBase)
            Geometry = e.Geometry
            Name = e.Name
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim e = TryCast(other, ElementBase)
            Return e IsNot Nothing AndAlso e.GetType() Is Me.GetType() AndAlso e.Name = Name AndAlso Object.Equals(e.Geometry, Geometry)
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
    End Class

    Public Class LineElement
        Inherits ElementBase
        Implements ILineElement
        Public Property Symbol As ILineSymbol Implements ILineElement.Symbol
    End Class
    Public Class LineElementClass : Inherits LineElement
    End Class

    Public Class MarkerElement
        Inherits ElementBase
        Implements IMarkerElement
        Public Property Symbol As IMarkerSymbol Implements IMarkerElement.Symbol
    End Class
    Public Class MarkerElementClass : Inherits MarkerElement
    End Class

    Public Class TextElement
        Inherits ElementBase
        Implements ITextElement
        Public Property Symbol As ITextSymbol Implements ITextElement.Symbol
        Public Property Text As String = "" Implements ITextElement.Text
    End Class
    Public Class TextElementClass : Inherits TextElement
    End Class

    ''' <summary>An element with an area, drawn with a fill symbol.</summary>
    Public MustInherit Class FillShapeElement
        Inherits ElementBase
        Implements IFillShapeElement
        Public Property Symbol As IFillSymbol Implements IFillShapeElement.Symbol
    End Class

    Public Class PolygonElement
        Inherits FillShapeElement
        Implements IPolygonElement
    End Class
    Public Class PolygonElementClass : Inherits PolygonElement
    End Class
    Public Class RectangleElement
        Inherits FillShapeElement
        Implements IRectangleElement
    End Class
    Public Class RectangleElementClass : Inherits RectangleElement
    End Class
    Public Class CircleElement
        Inherits FillShapeElement
        Implements ICircleElement
    End Class
    Public Class CircleElementClass : Inherits CircleElement
    End Class
    Public Class EllipseElement
        Inherits FillShapeElement
        Implements IEllipseElement
    End Class
    Public Class EllipseElementClass : Inherits EllipseElement
    End Class

    ''' <summary>A picture placed in a rectangle (its geometry).</summary>
    Public Class PictureElement
        Inherits ElementBase
        Implements IPictureElement
    End Class

    ''' <summary>A group of elements; its geometry is the envelope of its members' bounds.</summary>
    Public Class GroupElement
        Inherits ElementBase
        Implements IGroupElement

        Private _elements As New List(Of IElement)

        ''' <summary>The members, in the order added.</summary>
        Public ReadOnly Property Elements As IList(Of IElement)
            Get
                Return _elements
            End Get
        End Property

        Public Sub AddElement(element As IElement) Implements IGroupElement.AddElement
            _elements.Add(element)
        End Sub

        Public Overrides Property Geometry As IGeometry
            Get
                Return GraphicsView.UnionBounds(_elements)
            End Get
            Set(value As IGeometry)
                Throw New NotSupportedException("A group element's geometry comes from its members.")
            End Set
        End Property

        Public Overrides Sub QueryBounds(display As IDisplay, bounds As IEnvelope)
            Geometry.QueryEnvelope(bounds)
        End Sub

        ''' <summary>Clones the group with clones of its members.</summary>
        Public Overrides Function Clone() As IClone
            Dim c = CType(MemberwiseClone(), GroupElement)
            c._elements = _elements.Select(Function(e) If(TypeOf e Is IClone, CType(CType(e, IClone).Clone(), IElement), e)).ToList()
            Return c
        End Function
    End Class
    Public Class GroupElementClass : Inherits GroupElement
    End Class

End Namespace
