Imports G = ESRI.ArcGIS.Geodatabase
Imports GC = ESRI.ArcGIS.Geometry

Imports System.Collections.Generic

Imports MS = Microsoft.Win32
Imports System.Security.Permissions
Imports System.Security

Namespace App
''' <summary>
''' Win32 declarations and the shared per-layer settings structure.
''' </summary>
Module NativeMethods

#Region "Declares"

#Region "Window API Windows Positioning and Size"
    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As SharedDefinitions.BoundsRect) As Integer
#End Region

    ''' <summary>
    ''' wow64Process is set True for a 32-bit process running on 64-bit Windows. The function
    ''' returns False when the call itself fails.
    ''' </summary>
    Public Declare Function IsWow64Process Lib "kernel32.dll" (ByVal process As IntPtr, ByRef wow64Process As Boolean) As Boolean

    ''' <summary>
    ''' Excluded from COM exposure; it holds ArcObjects references and generic lists.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Structure LayerSettings

        Dim layerName As String
        Dim layerType As String
        Dim layerFC As G.IFeatureClass
        Dim layerFields As List(Of String)
        Dim numFields As List(Of String)
        Dim hasZ As Boolean
        Dim spatialReference As GC.ISpatialReference2
        Dim projectionType As String

        Dim transParam As GC.IGeoTransformation
        Dim transDirection As Integer

        Dim layerNameField As String
        Dim layerTransparency As Integer
        Dim layerZFrom As String
        Dim layerZValue As String
        Dim constZValue As Double
        Dim layerZUnits As String

        Dim settingAltitude As String
        Dim bExtrude As Boolean
        Dim bLabel As Boolean
        Dim labelSymbol As String
        Dim labelScale As Double
        Dim styleDictionary As Dictionary(Of String, String)

    End Structure

#End Region

End Module
End Namespace
