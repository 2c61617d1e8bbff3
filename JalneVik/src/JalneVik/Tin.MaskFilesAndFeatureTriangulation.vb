Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Data
Imports System.Collections
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Imports System.IO
Imports System.Runtime.InteropServices

Imports App

Namespace JalneVik
Partial Public Class Tin

#Region "Private Fields"
  
#End Region

#Region "IO Routines"
  ''' <summary>
  ''' Writes two files sharing fName as a base. Each starts with a 100-byte header of 25 big-endian
  ''' ints: the marker, 5 zeros, the file length and 18 zeros. The record fields follow from byte
  ''' 100.
  ''' </summary>
  Private Function SaveTin(ByVal fName As String) As Boolean
    '**********************************************************************
    'Purpose: writes TIN to a Binary file
    'Inputs: Filename of the binary file
    'Returns: True if successful and false on failure
    'Assumptions:
    '   1. The TIN is already generated
    '   2. TIN has valid data in datawindows
    '**********************************************************************

    Dim msxFileName As String = fName & ResourceLoader.GetString(198990)
    Dim mskFileName As String = fName & "tinmsk.adf"
    Dim msxwriter As BinaryWriter = Nothing
    Dim mskwriter As BinaryWriter = Nothing

    Try
      ' FileMode.Create truncates any existing file of the same name, so an earlier save is
      ' replaced, not appended to.
      msxwriter = New BinaryWriter(File.Open(msxFileName, FileMode.Create))
      mskwriter = New BinaryWriter(File.Open(mskFileName, FileMode.Create))

      '*****************
      ' Write msx file
      '*****************
      ' no issues with endian given that these values should only be positive and we use big-endian
      WriteBigEndianInt32(_tinmarker, msxwriter)

      ' write out the unused header values
      Dim tempval As Integer = 0
      For i As Integer = 0 To 4
        WriteBigEndianInt32(tempval, msxwriter)
      Next

      ' This is the seventh int, at byte offset 24, after the marker (offset 0) and five zeros
      ' (offsets 4 to 20). Adding or removing a filler int shifts every later field.
      WriteBigEndianInt32(_msxLength, msxwriter)

      ' write out the remaining header values
      For i As Integer = 0 To 17
        WriteBigEndianInt32(tempval, msxwriter)
      Next

      ' write out the boundby
      WriteBigEndianInt32(_msxRec1Pos, msxwriter)
      WriteBigEndianInt32(_msxRec1Len, msxwriter)

      ' write out the voronoi
      WriteBigEndianInt32(_msxRec2Pos, msxwriter)
      WriteBigEndianInt32(_msxRec2Len, msxwriter)

      ' close the file
      msxwriter.Close()

      '*****************
      ' Write msk file
      '*****************
      ' write the tin marker out always big-endian
      WriteBigEndianInt32(_tinmarker, mskwriter)

      ' nullSize
      For i As Integer = 0 To 4
        WriteBigEndianInt32(tempval, mskwriter)
      Next

      ' write the length of the msk file any endian
      WriteBigEndianInt32(_mskLength, mskwriter)

      ' write the remaining header values
      For i As Integer = 0 To 17
        WriteBigEndianInt32(tempval, mskwriter)
      Next

      'Record Header ' vertices
      WriteBigEndianInt32(_mskRec1Num, mskwriter)
      WriteBigEndianInt32(_mskRec1Len, mskwriter)
      WriteBigEndianInt32(_mskRec1Val, mskwriter)

      ' triangles
      WriteBigEndianInt32(_mskRec2Num, mskwriter)
      WriteBigEndianInt32(_mskRec2Len, mskwriter)
      ' This is the ceiling of Count / 32, one Int32 per 32 triangles. For example, 70 triangles
      ' gives 70 \ 32 = 2 with remainder 6, so 3 ints (96 bits).
      Dim msklength As Integer = _tList.Count \ 32
      If _tList.Count Mod 32 > 0 Then
        msklength += 1
      End If
      ' The header holds the mask length, so it is set here when no length was set before.
      If _mskLen = 0 Then
        _mskLen = msklength
      End If
      WriteBigEndianInt32(_mskLen, mskwriter)

      WriteBigEndianInt32(_mskStartIndex, mskwriter)
      WriteBigEndianInt32(_mskEndIndex, mskwriter)

      ' write out the mask data
      ' The mask is sized from _mskLen, not from the triangle count. Set(i) raises
      ' ArgumentOutOfRangeException if _tList.Count exceeds _mskLen * 32.
      Dim maskelement(_mskLen - 1) As Integer
      Dim maskarr As New BitArray(maskelement)

      For i As Integer = 0 To _tList.Count - 1
        ' A bit is 1 when the triangle's inDA is zero or negative. The unused high bits of the
        ' last int stay 0.
        maskarr.Set(i, _tList(i).inDA <= 0)
      Next

      ' BitArray packs bit i into element i \ 32 at bit position i Mod 32, least significant bit
      ' first. Each int is then written big-endian.
      maskarr.CopyTo(maskelement, 0)

      For i As Integer = 0 To maskelement.Length - 1
        WriteBigEndianInt32(maskelement(i), mskwriter)
      Next

      ' close the file
      mskwriter.Close()

      Return True

    Catch ex As Exception
      If msxwriter IsNot Nothing Then msxwriter.Close()
      If mskwriter IsNot Nothing Then mskwriter.Close()
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199028), False)
      Return False
    End Try


  End Function

  ''' <summary>
  ''' The file holds the raw hull list with no header or count, including the -1 markers. Its size
  ''' is 4 bytes per entry, so the five entries from the bounding triangles alone make 20 bytes.
  ''' </summary>
  Private Function SaveHullList(ByVal fName As String) As Boolean

    Dim vorFileName As String = fName & "hull.adf"

    Try
      Using vorwriter As New BinaryWriter(File.Open(vorFileName, FileMode.Create))

      '*****************
      ' Write vor file
      '*****************
      For i As Integer = 0 To _hList.Count - 1
        WriteBigEndianInt32(_hList(i), vorwriter)
      Next

      ' close the file
      vorwriter.Close()
      End Using

      Return True

    Catch ex As Exception
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199064), False)
      Return False
    End Try


  End Function

  ''' <summary>
  ''' Reversing the bytes assumes a little-endian host, as BitConverter follows host order. A short
  ''' read at end of stream makes BitConverter throw before the assert runs.
  ''' </summary>
  Private Function ReadBigEndianInt32(ByRef br As BinaryReader) As Int32
    ' http://stackoverflow.com/questions/5943359/how-to-convert-system-il-data-types-to-big-endian-systems-type

    ' convert from big-endian to little-endian

    Dim bytes As Byte()
    bytes = br.ReadBytes(4)

    System.Array.Reverse(bytes)

    ReadBigEndianInt32 = BitConverter.ToInt32(bytes, 0)
    Debug.Assert((bytes.Length = 4))
  End Function

  Private Function ReadBigEndianSingle(ByRef br As BinaryReader) As Single
    ' http://stackoverflow.com/questions/5943359/how-to-convert-system-il-data-types-to-big-endian-systems-type

    ' convert from big-endian to little-endian

    Dim bytes As Byte()
    bytes = br.ReadBytes(4)

    System.Array.Reverse(bytes)

    ReadBigEndianSingle = BitConverter.ToSingle(bytes, 0)
    Debug.Assert((bytes.Length = 4))
  End Function

  Private Function ReadBigEndianDouble(ByRef br As BinaryReader) As Double
    ' http://stackoverflow.com/questions/5943359/how-to-convert-system-il-data-types-to-big-endian-systems-type

    ' convert from big-endian to little-endian

    Dim bytes As Byte()
    bytes = br.ReadBytes(8)

    System.Array.Reverse(bytes)

    ReadBigEndianDouble = BitConverter.ToDouble(bytes, 0)
    Debug.Assert((bytes.Length = 8))
  End Function


  ' functions for dealing with data that's written out from high-order to low-order
  ' with a variable number of bytes. Call this "big-endian-dynamic". (Must be a better term.)
  ' But, the trick is that positive values are mapped to the positive range of values. Negative
  ' values are mapped to the highest positive value possible for the given number of bytes.

  Private Function ReadTaggedInt(ByRef br As BinaryReader, ByRef bytecnt As Integer) As Integer
    bytecnt = 0
    Dim bytes As Byte()
    bytes = br.ReadBytes(4)

    ' determine what to do with padding
    If bytes(0) = 255 Then
      bytecnt = 2
      ' flip back into signed value and make negative
      System.Array.Reverse(bytes)

      ' The tagged int is negated after conversion, mirroring the -val the writer stores.
      ReadTaggedInt = -BitConverter.ToInt32(bytes, 0)
    ElseIf bytes(0) = 191 Then
      bytecnt = 1
      ' flip back into signed value and make negative
      bytes(0) = 255        ' had to pad with (127+64)
      System.Array.Reverse(bytes)

      ReadTaggedInt = -BitConverter.ToInt32(bytes, 0)
    Else
      System.Array.Reverse(bytes)

      ReadTaggedInt = BitConverter.ToInt32(bytes, 0)
    End If

  End Function


  ''' <summary>
  ''' With bytecount 1 or 2, -val is written big-endian with its high-order byte overwritten by the
  ''' tag, so only the low three bytes of -val are kept. Any other bytecount writes nothing, which
  ''' leaves the stream one value short.
  ''' </summary>
  Private Sub WriteTaggedInt(ByRef val As Integer, ByRef bytecount As Integer, ByRef bw As BinaryWriter)
    Dim bytes As Byte()
    ' we have something like, 11110000. All bytes written out done from hi to low-order
    ' and the padding happens in the hi-order bytes so strip off the byte(s) to pad

    If bytecount = 0 Then
      bytes = BitConverter.GetBytes(val)
      System.Array.Reverse(bytes)
      bw.Write(bytes)
    ElseIf bytecount = 1 Then
      bytes = BitConverter.GetBytes(-val)
      System.Array.Reverse(bytes)
      ' pad the first byte
      bytes(0) = 128 + 64 + 32 + 16 + 8 + 4 + 2 + 1 - 64
      bw.Write(bytes)
    ElseIf bytecount = 2 Then
      bytes = BitConverter.GetBytes(-val)
      System.Array.Reverse(bytes)
      ' pad the first byte
      bytes(0) = 128 + 64 + 32 + 16 + 8 + 4 + 2 + 1
      bw.Write(bytes)
    Else
      ' none allowed
      Exit Sub
    End If
  End Sub

  ''' <summary>
  ''' This assumes a little-endian host. Reversing the BitConverter bytes gives the most significant
  ''' byte first.
  ''' </summary>
  Private Sub WriteBigEndianInt32(ByRef val As Integer, ByRef bw As BinaryWriter)
    Dim bytes As Byte()
    bytes = BitConverter.GetBytes(val)
    System.Array.Reverse(bytes)
    bw.Write(bytes)
  End Sub

  Private Sub WriteBigEndianSingle(ByRef val As Single, ByRef bw As BinaryWriter)
    Dim bytes As Byte()
    bytes = BitConverter.GetBytes(val)
    System.Array.Reverse(bytes)
    bw.Write(bytes)
  End Sub
  Private Sub WriteBigEndianDouble(ByRef val As Double, ByRef bw As BinaryWriter)
    Dim bytes As Byte()
    bytes = BitConverter.GetBytes(val)
    System.Array.Reverse(bytes)
    bw.Write(bytes)
  End Sub


#End Region


#Region "Constructors"
  ''' <summary>
  ''' Seeds the TIN with four far-off vertices and two triangles that cover the extent, so every
  ''' later point lands inside an existing triangle. Returns -1 on success and 1000099 on an
  ''' exception.
  ''' </summary>
  Private Function BuildBoundingTriangles(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double) As Integer
    Try
      _xmin = xmin
      _ymin = ymin
      _xmax = xmax
      MaxY = ymax

      ' create fake data points
      Dim dx As Double = _xmax - _xmin
      Dim dy As Double = MaxY - _ymin

      Dim lrg As Double = Math.Max(dx, dy)
      If lrg <= 0 Then
        lrg = 1.0
      End If

      ' This puts the outer vertices far beyond the data. An extent of 10 x 4 gives lrg = 20000,
      ' so v0 is at xmin - 20000. If every point shares one location, dx and dy are 0 and a unit
      ' extent is used, so v0 is at xmin - 2000.
      lrg = lrg * 2000

      ' create 2 fake triangles (make them large values)
      ' these are the vertices
      'v0 = (xmin-lrg, ycen)
      'v1 = (xcen, ymax+lrg)
      'v2 = (xmax+lrg, ycen)
      'v3 = (xcen, ymin-lrg)
      Dim xcen As Double = (_xmin + _xmax) / 2.0
      Dim ycen As Double = (_ymin + MaxY) / 2.0

      ' Insertion order fixes the _vList indices 0 to 3. The vertex Edge links and the
      ' "_vList.Count = 4" tests in the insert loops depend on it.
      _vList.Add(New clsVertex((_xmin - lrg), ycen, NoDataZ))
      _vList.Add(New clsVertex(xcen, MaxY + lrg, NoDataZ))
      _vList.Add(New clsVertex(_xmax + lrg, ycen, NoDataZ))
      _vList.Add(New clsVertex(xcen, _ymin - lrg, NoDataZ))

      Dim triangle0, triangle1 As clsTriangle
      triangle0 = New clsTriangle()
      triangle1 = New clsTriangle()

      ' now create the half-edges for each triangle
      '   triangle 0
      Dim he01_0, he12_0, he20_0 As clsHEdge

      he01_0 = New clsHEdge(3, 1)
      he12_0 = New clsHEdge(1, 2)
      he20_0 = New clsHEdge(2, 3)
      ' assign the triangle
      he01_0.triangle = triangle0
      he12_0.triangle = triangle0
      he20_0.triangle = triangle0
      ' link the edges
      he01_0.nextHE = he12_0
      he12_0.nextHE = he20_0
      he20_0.nextHE = he01_0


      '   to triangle 1
      Dim he23_1, he30_1, he02_1 As clsHEdge

      he23_1 = New clsHEdge(4, 1)
      he30_1 = New clsHEdge(1, 3)
      he02_1 = New clsHEdge(3, 4)
      ' assign the triangle
      he23_1.triangle = triangle1
      he30_1.triangle = triangle1
      he02_1.triangle = triangle1
      ' link the edges
      he23_1.nextHE = he30_1
      he30_1.nextHE = he02_1
      he02_1.nextHE = he23_1

      'finally, connect twins
      he01_0.twinHE = he30_1
      he30_1.twinHE = he01_0

      ' and set the hedges for the vertices
      _vList(0).Edge = he23_1
      _vList(1).Edge = he12_0
      _vList(2).Edge = he20_0
      _vList(3).Edge = he02_1

      triangle0.Edge = he12_0
      triangle1.Edge = he23_1

      ' add these to the public lists
      _tList.Add(triangle0)
      _tList.Add(triangle1)

      ' vertex 3
      _hList.Add(3)
      ' vertex 4
      _hList.Add(4)
      ' next
      _hList.Add(1)
      ' next
      _hList.Add(2)
      ' start of triangle 2,
      _hList.Add(-1)

      Return -1
    Catch ex As Exception
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199083), False)
      Return 1000099
    End Try

  End Function


  ''' <summary>
  ''' Status codes: -1 means success, 1000098 a failed insert, 1000099 an exception, and 1000001 a
  ''' cancel from the progress form. An Integer from the point search is returned unchanged.
  ''' </summary>
  Friend Function TriangulateMultipoint(ByVal shape As IMultipoint, ByVal epsilon As Double, ByRef progdialogform As frmRun) As Integer
    Try
      ' get the extent of the features and create a pair of large triangles
      Dim env As IEnvelope
      env = shape.Envelope

      Dim pts As IPointCollection
      pts = DirectCast(shape, IPointCollection)

      Dim nVerts As Integer
      nVerts = pts.PointCount

      ' create the outer triangle
      Dim retval As Integer
      retval = Me.BuildBoundingTriangles(env.LowerLeft.X, env.LowerLeft.Y, env.UpperRight.X, env.UpperRight.Y)

      If retval = -1 Then
        ' ncount only scales the percentage shown. For example, 1002 points give ncount 1000, so
        ' point 250 reports 25%.
        retval = Me.InsertPoints(pts, epsilon, Math.Max(nVerts - 2, 1), progdialogform)
        If retval = -1 Then
          retval = Me.ComputeConvexHull()
        End If
        Return retval
      Else
        Return 1000099
      End If

    Catch ex As Exception
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199116), False)
      Return 1000099
    End Try
  End Function

  Private Function InsertPoints(ByVal points As IPointCollection, ByVal epsilon As Double, ByVal ncount As Integer, ByRef progdialogform As frmRun) As Integer
    Dim progMax As Integer = 0
    Dim lastpct As Integer = 0
    Dim res As Integer = 0
    Dim outwardBC As Boolean
    Dim result As Boolean

    ' loop thru each pointfeature and add the vertices
    Dim p As clsPoint = Nothing

    outwardBC = False

    Try
      ' Set the tolerance
      _epsilon = epsilon

      ' setup the status and cancel trackers
      If Not progdialogform Is Nothing Then outwardBC = True

      If outwardBC = True Then
        Dim iMax As Integer = 100

        runTIN.GetMagnitudeDivisor(iMax, progMax, res)
        progdialogform.initStep("Init TIN Vertices", "Progress", 0, progMax, res)
        progdialogform.Show()
        Application.DoEvents()
      End If

      ' just do all the points first
      Dim pctr As Integer = 0
      Dim incomingpt As IPoint
      Dim curx, cury As Double
      Dim curz As Single
      Dim ptr As Integer

      ' loop thru each incoming XY point and insert it into the TIN
      For ctr As Integer = 0 To points.PointCount - 1
        ' update the progress bar
        If outwardBC = True Then
          ' get current percentage complete
          ptr = (pctr * 100) \ ncount
          If ptr - lastpct >= res Then
            'see if we need to stop
            If progdialogform.cancelPressed = True Then
              ' stop
              DialogHelper.ShowMessage(ResourceLoader.GetString(65830), ResourceLoader.GetString(199149), False)
              Return 1000001
            End If

            ' This rounds down to a multiple of res, so the form updates only in res-sized steps.
            ' With res 5, ptr 27 becomes 25. Cancel is only checked at these steps.
            lastpct = ptr \ res * res

            ' update the progress form
            progdialogform.updateProgress("", lastpct.ToString & " % complete.", lastpct)
          End If
        End If

        incomingpt = points.Point(ctr)

        curx = incomingpt.X
        cury = incomingpt.Y
        curz = CSng(incomingpt.Z)

        ' The range resets to the current z only when, at the second point, _vList still holds
        ' just the four bounding vertices. Every other point widens the existing range.
        If ctr = 1 Then
          If _vList.Count = 4 Then
            _zmin = curz
            MaxZ = curz
          Else
            _zmin = Math.Min(_zmin, curz)
            MaxZ = Math.Max(MaxZ, curz)
          End If
        Else
          ' otherwise get the most recent data window
          _zmin = Math.Min(_zmin, curz)
          MaxZ = Math.Max(MaxZ, curz)
        End If

        ' find the triangle in which the incoming point lies
        Dim o As Object
        ' The result is a triangle, a half-edge (the point is on an edge), an existing vertex, or
        ' an Integer status code that is returned as is.
        o = LocateContainingTriangle(curx, cury)

        p = New clsPoint(curx, cury, curz)

        Dim t As clsTriangle = Nothing
        Dim hedge As clsHEdge = Nothing
        Dim v As clsVertex = Nothing

        ' get where the search returned us, inside, inside as a vertex or inside as an edge
        If TypeOf (o) Is clsTriangle Then
          t = DirectCast(o, clsTriangle)
          If Not t Is Nothing Then ' if in triangle
            ' Passes -1 where the feature path passes the feature's OID.
            result = TryInsertPoint(p, t, -1)
            If result = False Then
              Return 1000098
            End If
          End If
        ElseIf TypeOf (o) Is clsHEdge Then
          ' point lies on an edge
          hedge = DirectCast(o, clsHEdge)
          If Not hedge Is Nothing Then
            result = TryInsertOnEdge(p, hedge, -1)
            If result = False Then
              Return 1000098
            End If
          End If
        ElseIf TypeOf (o) Is clsVertex Then
          ' existing point, just return the vertex on which the new point is duplicating
          v = DirectCast(o, clsVertex)
          ' A duplicate location is not inserted and its z is dropped, although it has already
          ' widened _zmin and MaxZ. Only _lastTriangle moves.
          _lastTriangle = v.Edge.triangle

        ElseIf TypeOf (o) Is Integer Then
          Return CInt(o)
        End If

        pctr += 1
      Next

      ' close the progress form
      If outwardBC = True Then
        progdialogform.Hide()
      End If

      Return -1
    Catch ex As Exception
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199149), False)
      Return 1000099
    End Try
  End Function

  Friend Function TriangulateFeatureClass(ByVal sourceFC As IFeatureClass, ByVal epsilon As Double, ByVal fld As String) As Integer
    Try
      ' get the extent of the features and create a pair of large triangles
      Dim pGeoDS As IGeoDataset = DirectCast(sourceFC, IGeoDataset)
      Dim pSpatialReference As ISpatialReference = pGeoDS.SpatialReference
      Dim env As IEnvelope = pGeoDS.Extent

      ' create the outer triangle
      Dim retval As Integer
      retval = Me.BuildBoundingTriangles(env.LowerLeft.X, env.LowerLeft.Y, env.UpperRight.X, env.UpperRight.Y)

      If retval = -1 Then
        retval = Me.InsertFeatures(sourceFC, epsilon, fld)
        If retval = -1 Then retval = Me.ComputeConvexHull()
        Return retval
      End If

      Return 1000099

    Catch ex As Exception
      DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine(), ResourceLoader.GetString(199182), False)
      Return 1000099
    End Try
  End Function

  ' insert the point features of a feature class into the TIN
  Friend Function InsertFeatures(ByVal sourceFC As IFeatureClass, ByVal epsilon As Double, ByVal fld As String) As Integer
    Dim pFeatCursor As IFeatureCursor = Nothing
    Dim ok As Boolean

    Dim progdialog2 As IProgressDialog2 = Nothing
    Dim stepProg As IStepProgressor = Nothing
    Dim pTrackCancel As ITrackCancel = Nothing

    Try
      ' loop thru each pointfeature and add the vertices
      Dim p As clsPoint = Nothing
      Dim result As Boolean

      ' Set the tolerance
      _epsilon = epsilon

      Dim progTitle As String = ResourceLoader.GetString(199207)
      Dim progMessage As String = ResourceLoader.GetString(104741)

      ' setup the status and cancel trackers
      Dim pGeoDS As IGeoDataset = DirectCast(sourceFC, IGeoDataset)
      Dim pSpatialReference As ISpatialReference = pGeoDS.SpatialReference

      ' set the progress dialog
      Dim numPolylines As Integer = sourceFC.FeatureCount(Nothing)
      If numPolylines = 0 Then
        DialogHelper.ShowMessage("No features to process.", "TIN", False)
        Return 0
      End If

      Dim usehigh As Boolean
      Dim minZ As Boolean
      Dim zfldidx As Integer

      minZ = NativeMethods.IsMinType(sourceFC)
      usehigh = NativeMethods.IsHighType(sourceFC)

      zfldidx = sourceFC.FindField(fld)
      Dim zfldidx_SOH As Single ' special case for SOH interpolations
      Dim sourceval As String

      ' special case if asked for shape (all points)
      If fld = "SHAPE" Then
        If minZ = True Then
          sourceval = "MIN"
        Else
          sourceval = "NULL"
          zfldidx_SOH = 0
        End If
      ElseIf Not zfldidx = -1 Then
        ' if field number <> -1 then we must interpolate over the value in the index
        If sourceFC.Fields.Field(zfldidx).Type < esriFieldType.esriFieldTypeString Then
          ' must be a numeric type or we can't interpolate it
          sourceval = "FIELD"
        Else
          sourceval = "NULL"
          zfldidx_SOH = 0
        End If
      Else  ' assume the user wants to use a static value
        sourceval = "NULL"
        ' When the name matches no field, numeric text is used as a constant z for every point,
        ' for example "12.5" gives 12.5. Any other text gives 0.
        If IsNumeric(fld) = True Then
          zfldidx_SOH = CSng(fld)
        Else
          zfldidx_SOH = 0
        End If

      End If

      Dim pointcount As Integer

      Dim qf As IQueryFilter = Nothing
      Dim pfeat As IFeature
      pFeatCursor = sourceFC.Search(qf, False)

      pfeat = pFeatCursor.NextFeature

      Dim printstep As Integer = NativeMethods.GetProgressStep(numPolylines)

      ok = AppPaths.InitProgressDialog(progdialog2, stepProg, pTrackCancel, numPolylines, printstep, progTitle, progMessage, True)

      pointcount = 0

      Dim incomingpt As IPoint
      Dim curx, cury As Double
      Dim curz As Single

      ' loop thru each incoming XY point and insert it into the TIN
      Do Until pfeat Is Nothing
        ' Progress and cancel are checked only every printstep features, starting with the first.
        ' A cancel leaves ok False, which selects the 2000001 return after the loop.
        If pointcount Mod printstep = 0 Then
          stepProg.Message = CStr(pointcount) & " of " & CStr(numPolylines) & " features processed."
          ok = pTrackCancel.Continue
          stepProg.Step()
          If Not ok Then
            Exit Do          ' user cancelled
          End If
        End If

        If Not pfeat.Shape Is Nothing Then
          incomingpt = DirectCast(pfeat.Shape, IPoint)
          If Not incomingpt.IsEmpty Then
            curx = incomingpt.X
            cury = incomingpt.Y

            Select Case sourceval
              Case "MIN"        ' from SHAPE Z value
                curz = CSng(incomingpt.Z)
              Case "FIELD"      ' sample from a field
                ' get z value if field is not null
                If Not IsDBNull(pfeat.Value(zfldidx)) Then
                  curz = CSng(pfeat.Value(zfldidx))
                Else
                  ' A null attribute becomes z 0, which also takes part in the _zmin and MaxZ
                  ' range.
                  curz = 0
                End If
              Case Else         ' use a static value
                curz = zfldidx_SOH
            End Select

            ' pointcount also counts features with null or empty shapes, so 1 here means the
            ' second feature, not the second inserted point.
            If pointcount = 1 Then
              If _vList.Count = 4 Then
                _zmin = curz
                MaxZ = curz
              Else
                _zmin = Math.Min(_zmin, curz)
                MaxZ = Math.Max(MaxZ, curz)
              End If
            Else
              ' otherwise get the most recent data window
              _zmin = Math.Min(_zmin, curz)
              MaxZ = Math.Max(MaxZ, curz)
            End If

            ' find the triangle in which the incoming point lies
            Dim o As Object
            o = LocateContainingTriangle(curx, cury)

            p = New clsPoint(curx, cury, curz)

            Dim t As clsTriangle = Nothing
            Dim hedge As clsHEdge = Nothing
            Dim v As clsVertex = Nothing

            ' get where the search returned us, inside, inside as a vertex or inside as an edge
            If TypeOf (o) Is clsTriangle Then
              t = DirectCast(o, clsTriangle)
              If Not t Is Nothing Then ' if in triangle
                result = TryInsertPoint(p, t, pfeat.OID)
                If result = False Then
                  Return 1000098
                End If
              End If
            ElseIf TypeOf (o) Is clsHEdge Then
              ' point lies on an edge
              hedge = DirectCast(o, clsHEdge)
              If Not hedge Is Nothing Then
                result = TryInsertOnEdge(p, hedge, pfeat.OID)
                If result = False Then
                  Return 1000098
                End If
              End If
            ElseIf TypeOf (o) Is clsVertex Then
              ' existing point, just return the vertex on which the new point is duplicating
              v = DirectCast(o, clsVertex)
              _lastTriangle = v.Edge.triangle

            ElseIf TypeOf (o) Is Integer Then
              Return CInt(o)
            End If
          End If
        End If
        pfeat = pFeatCursor.NextFeature
        ' The cursor advances before the count, and both run for skipped features too.
        pointcount += 1
      Loop

      If Not ok Then
        DialogHelper.ShowMessage(ResourceLoader.GetString(64966), "TIN", False)
        Return 2000001          ' exit - user cancelled
      End If

      Return -1

    Catch ex As Exception
      DialogHelper.ShowMessage(Err.Description & NativeMethods.NewLine(), "TIN", False)
      Return 1000099
    Finally
      ' release any local COM objects
      NativeMethods.ReleaseComObject(pFeatCursor)

      ' cleanup progress dialog
      ok = AppPaths.CloseProgressDialog(progdialog2, stepProg, pTrackCancel)

    End Try
  End Function

#End Region

End Class
End Namespace
