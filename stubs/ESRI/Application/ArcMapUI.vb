' Stand-in for the host's ESRI.ArcGIS.ArcMapUI: the map application and its document (maps, focus map, page layout, default symbols).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>The map application; its document is an IMxDocument.</summary>
    Public Interface IMxApplication
        Inherits IApplication
    End Interface

    Public Interface IMxDocument
        Property FocusMap As IMap
        ReadOnly Property PageLayout As IPageLayout
    End Interface

    Public Interface IBasicDocumentDefaultSymbols
        Property MarkerSymbol As IMarkerSymbol
        Property LineSymbol As ILineSymbol
        Property FillSymbol As IFillSymbol
    End Interface

    ''' <summary>The map document: its maps, the focus map, the page layout and the default symbols.</summary>
    Public Class MxDocument
        Implements IDocument, IMxDocument, IBasicDocumentDefaultSymbols

        Private _focusMap As IMap
        Private ReadOnly _maps As New List(Of IMap)
        Private ReadOnly _pageLayout As New PageLayout

        ''' <summary>A document with one empty map, which is the focus map.</summary>
        Public Sub New()
            FocusMap = New Map
        End Sub

        ''' <summary>Setting a map not yet held adds it to the maps.</summary>
        Public Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return _focusMap
            End Get
            Set(value As IMap)
                If value IsNot Nothing AndAlso Not _maps.Contains(value) Then _maps.Add(value)
                _focusMap = value
            End Set
        End Property

        ''' <summary>The maps of the document.</summary>
        Public ReadOnly Property Maps As List(Of IMap)
            Get
                Return _maps
            End Get
        End Property

        Public ReadOnly Property PageLayout As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return _pageLayout
            End Get
        End Property

        Public Property MarkerSymbol As IMarkerSymbol = New SimpleMarkerSymbol Implements IBasicDocumentDefaultSymbols.MarkerSymbol
        Public Property LineSymbol As ILineSymbol = New SimpleLineSymbol Implements IBasicDocumentDefaultSymbols.LineSymbol
        Public Property FillSymbol As IFillSymbol = New SimpleFillSymbol Implements IBasicDocumentDefaultSymbols.FillSymbol
    End Class
    Public Class MxDocumentClass : Inherits MxDocument
    End Class

End Namespace
