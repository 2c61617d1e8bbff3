' Gathers program-wide constants, message texts and small data structures for routes and sites,
' plus two classes that act once, when their type is initialised. ResourceLoader reads an embedded
' resource into a byte array in its shared constructor. It maps each text id, numeric or named, to
' a derived string through GetString and aliases that behave the same way. EmbeddedAssemblyLoader
' searches the executing assembly's manifest resources for one named after the assembly and loads
' it from memory. Neither class needs calls in a set order, because the runtime runs each shared
' constructor once, before the class is first used.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Location

Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.Win32

Namespace App
''' <summary>
''' Members of a Module are shared, so every field here is one program-wide value and can be used
''' unqualified inside the App namespace.
''' </summary>
Friend Module SharedDefinitions

    Public Const DisplayTitle As String = "ET GeoWizards"
    Public Const ReleaseNumber As String = "11.9"
    Public Const RequiredHostVersion As String = "10.1 and above"
    Public Const ReleaseDate As String = "12 March 2022"

    ''' <summary>
    ''' Four Integers in Left, Top, Right, Bottom order, the same field order and sizes as the Win32
    ''' RECT.
    ''' </summary>
    Friend Structure BoundsRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure
  
    ''' <summary>
    ''' Holds column names, not values: each member names the attribute field to read for a link's
    ''' name, direction, level ends and its two costs.
    ''' </summary>
    Friend Structure RouteLink
        Public sNameField As String
        Public sDirectionField As String
        Public sFromLevelField As String
        Public sToLevelField As String
        Public sFTCostField As String
        Public sTFCostField As String
    End Structure

    Public _usageState As ETGWCommonApp.ETGuse

    ''' <summary>
    ''' Starts at 1, so multiplying by it leaves sizes unchanged until code sets another factor.
    ''' </summary>
    Public DisplayScale As Single = 1
    Public LimitsDisabled As Boolean = False
    ''' <summary>
    ''' Dim members of a Structure are Public, so callers can read and write every field directly.
    ''' </summary>
    Friend Structure RouteNode
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim M As Double
        Dim Name As String
        Dim Index As Integer
        Dim OID As Integer
        Dim CutOff As Double
      
    End Structure
    ''' <summary>
    ''' As a value type it is copied on assignment, but Polyline is a COM reference, so copies share
    ''' the same geometry object.
    ''' </summary>
    Friend Structure RouteResult
        Dim Polyline As IPolyline
        Dim Directions As String
        Dim Result As Boolean
        Dim FromNode As RouteNode ' Left node of line
        Dim ToNode As RouteNode ' Right node of line
        Dim Cost As Double ' Length of line
    End Structure
    ''' <summary>
    ''' OID is Long here but Integer in RouteNode, so copying it across needs a narrowing conversion
    ''' that overflows above Integer.MaxValue.
    ''' </summary>
    Friend Structure CustomerSite
        Dim X As Double 'Coordinates 
        Dim Y As Double
        Dim OID As Long
        Dim NumCust As Integer
        Dim MaxDist As Double
        Dim TotDist As Double
        Dim Name As String
        Dim Type As String
    End Structure
    ''' <summary>
    ''' Each ChrW(13) and ChrW(10) pair is a CR LF line break, and a doubled pair leaves a blank
    ''' line between items.
    ''' </summary>
    Friend Const LicenseServerHelp As String = "1. License Server: - The name of the network computer that runs ET LicenseManager" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "2. TCP Port - the port on which the License Server accepts incoming connections"
    Friend Const NoServerMessage As String = "Could not find a license server. Possible causes:" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "1. Network problem." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "2. Check Server name and TCP Port" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "3. ET LicenseManager is not running" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "Please contact your system administrator!"
    Friend Const NoLicenseMessage As String = "Could not obtain a license. Possible causes:" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "1. There is no license available." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "2. All licenses are checked out" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "3. The server is not licensed for this application or version." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "Please contact your system administrator!"
    Friend Const NoServerShortMessage As String = "Could not find a license server." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "Please contact your system administrator!"
    ''' <summary>
    ''' The feature counts in these texts are wording only; nothing in this module checks a layer
    ''' against them.
    ''' </summary>
    Friend Const OneLayerLimitMessage As String = "The selected layer has more than 100 features!!!" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "With the unregistered software, this function has a restriction of 100 features in the layer to be processed." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "The registered product does not have any restrictions. Select Help ==> About for registration information"

    Friend Const MultiLayerLimitMessage As String = "One or more selected layers have more than 100 features!!!" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "With the unregistered software this function has a restriction of 100 features in the layer to be processed." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "The registered product does not have any restrictions. Select Help ==> About for registration information"

    Friend Const Layer300LimitMessage As String = "The selected layer has more than 300 features!!!" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "With the unregistered software this function has a restriction of 300 features in the layer to be processed." & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "The registered product does not have any restrictions. Select Help ==> About for registration information"


    Friend Const NotLicensedMessage As String = "Not Licensed - Limited output!!!"


    Friend Const LayerSizeLimitMessage As String = "The input layer exceeds the size allowed for the unregistered software!!!"


    Friend Const InputSizeLimitMessage As String = "The input data exceeds the size allowed for the unregistered software!!! To check the capabilities of the function send sample data to support@toolvendor.example "
End Module
''' <summary>
''' Turns text ids into strings; any use of the class first runs its shared constructor, which fills
''' ResourceBytes.
''' </summary>
Friend Class ResourceLoader

    ''' <summary>
    ''' Shared ReadOnly, so only the shared constructor can assign it, and it keeps that value for
    ''' the life of the program.
    ''' </summary>
    Friend Shared ReadOnly ResourceBytes() As Byte

    Shared Sub New()
        Dim existing As Byte() = ResourceBytes

        If existing Is Nothing Then
            Dim runningAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' The resource name is the assembly name written twice, so an assembly named Foo asks
            ' for FooFoo.
            Dim s As System.IO.Stream = runningAssembly.GetManifestResourceStream(runningAssembly.GetName().Name & runningAssembly.GetName().Name)
            ' If no resource has that name, GetManifestResourceStream returns Nothing, and that
            ' Nothing is passed to PlaceholderState.ToByteArray.
            ResourceBytes = PlaceholderState.ToByteArray(s)
        End If
    End Sub

    ''' <summary>
    ''' The text with id n. The resource that holds the texts is not in the project, so the text is a
    ''' placeholder made from the id alone: equal ids give equal texts, different ids differ. It holds
    ''' no letters, so case folding leaves it as it is, and it is never a number. Texts held under a
    ''' name rather than a number pass the name as the id; its placeholder is "__" and eight digits
    ''' made from the name (FNV-1a), short enough to name a shapefile field.
    ''' </summary>
    Friend Shared Function GetString(ByVal n As Object) As String
        ' Only non-numeric strings are hashed, so the string "12" and the integer 12 both fall
        ' through and both give "_12".
        If TypeOf n Is String AndAlso Not IsNumeric(n) Then
            ' ULong holds each product before masking: h stays below 2^32 and the multiplier below
            ' 2^25, so the product fits and cannot overflow.
            Dim h As ULong = 2166136261UL
            For Each c As Char In CStr(n)
                ' AscW gives each UTF-16 code unit, and the And keeps only the low 32 bits after
                ' every step.
                h = ((h Xor CULng(AscW(c))) * 16777619UL) And &HFFFFFFFFUL
            Next
            ' Mod 100000000 keeps the last eight decimal digits and D8 pads with zeros, so a hash
            ' of 42 becomes "__00000042", ten characters long.
            Return "__" & (h Mod 100000000UL).ToString("D8")
        End If
        ' Anything else is joined to an underscore with &, so 74199 gives "_74199" and Nothing
        ' gives "_".
        Return "_" & n
    End Function

    ''' <summary>The files read their texts under these names too; each is GetString.</summary>
    Friend Shared Function ane(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetMessage(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetResString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function Message(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function sFunName(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function getLANG(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetResourcesEnglish(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetText(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetResourceString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function ETStringArrayList(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function PermanentStrings(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetHelpString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function gnorlaTroname(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function getTranslation(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function getJust(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function LORBEVANString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function LocaliseString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function ReturnString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetFromResourceFile(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function SearchRecordString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetETString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function GetMessageString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function ReadResString(ByVal n As Object) As String
        Return GetString(n)
    End Function
    Friend Shared Function LocalizeDefaultLanguage(ByVal n As Object) As String
        Return GetString(n)
    End Function

End Class

''' <summary>
''' Loads at most one embedded assembly, in its shared constructor, the first time the class is
''' used.
''' </summary>
Friend Class EmbeddedAssemblyLoader

    ''' <summary>
    ''' Assigned only in the shared constructor; it stays Nothing when no resource name matches.
    ''' </summary>
    Private Shared ReadOnly _loadedAssembly As System.Reflection.Assembly

    Shared Sub New()
        Dim existing As System.Reflection.Assembly = _loadedAssembly

        If existing Is Nothing Then
            Dim runningAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' Looks for a resource named exactly the assembly's own name, unlike ResourceLoader,
            ' which asks for that name written twice.
            Dim str As String = runningAssembly.GetName().Name

            ' Checking the names first avoids opening a stream that doesn't exist. The comparison
            ' is case-sensitive under the default binary comparison, and the first match ends the
            ' loop.
            For Each resourceName As String In runningAssembly.GetManifestResourceNames()
                If str = resourceName Then

                    Dim s As System.IO.Stream = runningAssembly.GetManifestResourceStream(str)
                    Dim data As Byte() = PlaceholderState.ToByteArray(s)
                    ' Assembly.Load with a byte array loads the image from memory with no file
                    ' behind it. A malformed image throws out of the shared constructor, and every
                    ' later use of the class then gets a TypeInitializationException.
                    _loadedAssembly = System.Reflection.Assembly.Load(data)
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
End Namespace
