' Works out the extent and cell counts of a regular grid from an ArcGIS envelope and a cell size.
' The constructor does all the work: it picks the lower-left corner and can widen the extent by
' one cell on each side. It then rounds the cell counts up so the envelope is covered and rebuilds
' the upper-right corner from those whole cells. The properties after that only store values, so
' changing one does not update the others.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI

Namespace JalneVik
Public Class clsGridParams
    Protected _lowerLeftX As Double
    Protected _lowerLeftY As Double
    Protected _upperRightX As Double
    Protected _upperRightY As Double
    Protected _width As Integer
    Protected _height As Integer
    Protected _cellsize As Double
    ''' <summary>
    ''' With bAdd False, an envelope with XMin 10 and width 25 at cell size 10 gives 25 / 10 = 2.5,
    ''' rounded up to 3 columns. UpperRightX is then 10 + 30 = 40, five units past the envelope's
    ''' XMax of 35.
    ''' </summary>
    Public Sub New(ByVal pEnv As IEnvelope, ByVal dCellSize As Double, Optional bAdd As Boolean = False)
        Dim h As Double
        Dim w As Double
        ' If pEnv is Nothing, or a zero cell size makes the count infinite so CInt throws, the
        ' error is passed on to the caller and no grid is returned.
        Try
            _cellsize = dCellSize
            ' With bAdd True the same envelope starts at 0 with width 45, giving 5 columns and
            ' UpperRightX 50, so at least one cell lies outside each side.
            If bAdd = True Then
                _lowerLeftX = pEnv.XMin - dCellSize
                _lowerLeftY = pEnv.YMin - dCellSize
                w = pEnv.Width + (dCellSize * 2)
                h = pEnv.Height + (dCellSize * 2)
            Else
                _lowerLeftX = pEnv.XMin
                _lowerLeftY = pEnv.YMin
                w = pEnv.Width
                h = pEnv.Height
            End If
            ' Ceiling keeps the grid from stopping short of the envelope, and an exact multiple
            ' such as width 30 at cell size 10 adds no extra column.
            _width = CInt(System.Math.Ceiling(w / _cellsize))
            _height = CInt(System.Math.Ceiling(h / _cellsize))
            _upperRightX = _lowerLeftX + (_width * _cellsize)
            _upperRightY = _lowerLeftY + (_height * _cellsize)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property LowerLeftX() As Double
        Get
            Return _lowerLeftX
        End Get
        Set(ByVal Value As Double)
            _lowerLeftX = Value
        End Set
    End Property    'LowerLeft X
    Public Property LowerLeftY() As Double
        Get
            Return _lowerLeftY
        End Get
        Set(ByVal Value As Double)
            _lowerLeftY = Value
        End Set
    End Property    'LowerLeft Y
    Public Property UpperRightX() As Double
        Get
            Return _upperRightX
        End Get
        Set(ByVal Value As Double)
            _upperRightX = Value
        End Set
    End Property    'UpperRight X
    Public Property UpperRightY() As Double
        Get
            Return _upperRightY
        End Get
        Set(ByVal Value As Double)
            _upperRightY = Value
        End Set
    End Property    'UpperRight Y
    Public Property iWidth() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property    'Width
    Public Property iHeight() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property    'Height
    Public Property cellSize() As Double
        Get
            Return _cellsize
        End Get
        Set(ByVal Value As Double)
            _cellsize = Value
        End Set
    End Property    'Cellsize

End Class
End Namespace
