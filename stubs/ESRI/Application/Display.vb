' Stand-in for the host's ESRI.ArcGIS.Display: colours, symbols, the screen display and the cancel tracker.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display

    ''' <summary>A colour as packed RGB (red + 256 * green + 65536 * blue).</summary>
    Public Interface IColor
        Property RGB As Integer
    End Interface

    Public Interface IRgbColor
        Inherits IColor
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property RGB As Integer Implements IColor.RGB
    End Class
    Public Class RgbColorClass : Inherits RgbColor
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Width As Double
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface

    Public Interface IMarkerSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Size As Double
    End Interface

    Public Interface ITextSymbol
        Inherits ISymbol
    End Interface

    ''' <summary>A line symbol: black, width 1 unless set.</summary>
    Public Class SimpleLineSymbol
        Implements ILineSymbol
        Public Property Color As IColor = New RgbColor Implements ILineSymbol.Color
        Public Property Width As Double = 1 Implements ILineSymbol.Width
    End Class
    Public Class SimpleLineSymbolClass : Inherits SimpleLineSymbol
    End Class

    ''' <summary>A fill symbol: gray with a black outline unless set.</summary>
    Public Class SimpleFillSymbol
        Implements IFillSymbol
        Public Property Color As IColor = New RgbColor With {.RGB = &HC8C8C8} Implements IFillSymbol.Color
        Public Property Outline As ILineSymbol = New SimpleLineSymbol Implements IFillSymbol.Outline
    End Class
    Public Class SimpleFillSymbolClass : Inherits SimpleFillSymbol
    End Class

    ''' <summary>A marker symbol: black, size 8 unless set.</summary>
    Public Class SimpleMarkerSymbol
        Implements IMarkerSymbol
        Public Property Color As IColor = New RgbColor Implements IMarkerSymbol.Color
        Public Property Size As Double = 8 Implements IMarkerSymbol.Size
    End Class
    Public Class SimpleMarkerSymbolClass : Inherits SimpleMarkerSymbol
    End Class

    Public Interface IDisplay
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface

    ''' <summary>The display of a view; the stand-in draws nothing on it.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
    End Class

    ''' <summary>Cancel tracker: Continue is True until Cancel is called; Progressor is the progress dialog tied to it.</summary>
    Public Class CancelTracker
        Implements ITrackCancel
        Private _cancelled As Boolean
        Public Property CheckTime As Integer Implements ITrackCancel.CheckTime
        Public Property Progressor As Object
        Public Sub Cancel()
            _cancelled = True
        End Sub
        Public Sub Reset()
            _cancelled = False
        End Sub
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not _cancelled
        End Function
    End Class
    Public Class CancelTrackerClass : Inherits CancelTracker
    End Class

End Namespace
