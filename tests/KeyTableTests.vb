Imports System.IO
Imports App
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The licence, the feature limit of the unregistered product and the wizards' input check, through
''' the KeyTable calls the tools, the API and the wizards make.
''' </summary>
Public Class KeyTableTests

    <Fact>
    Public Sub WithNoKeyStoredTheProductIsUnregisteredAndToolGatesRefuse()
        Assert.Equal("", KeyTable.GetKey())
        Assert.False(KeyTable.IsRegistered())
        ' LORBEVANCopyFields: IsLicensed returns ff(); Execute stops unless gb(fd()).
        Assert.False(KeyTable.ff())
        Assert.False(KeyTable.gb(KeyTable.fd()))
        ' ETGWCore's gate, and a key that nothing can verify.
        Assert.False(KeyTable.IsValid(KeyTable.GetKey()))
        Assert.False(KeyTable.ValidateKey("0123-4567-89AB-CDEF"))
        ' A check's result passed on (CheckLicensedControl(CheckLicense())) stays a refusal.
        Assert.False(KeyTable.CheckLicensedControl(KeyTable.CheckLicense()))

        ' The About box reports the unregistered state; the main command still enables.
        Dim registration As String = "", licensedTo As String = "x"
        Assert.False(KeyTable.GetVelriVanVersion_New(registration, licensedTo))
        Assert.Equal(SharedDefinitions.NotLicensedMessage, registration)
        Assert.Equal("", TempPathResolver.GetLicence())
        Assert.True(TempPathResolver.IsPersonalOrNonSDELicence())
    End Sub

    <Fact>
    Public Sub ALayerOverTheUnregisteredLimitIsRefusedWithItsMessage()
        Assert.True(KeyTable.gc(KeyTable.fc(100, 100)))
        Assert.False(KeyTable.gc(KeyTable.fc(100, 101)))
        Assert.EndsWith(SharedDefinitions.OneLayerLimitMessage & Environment.NewLine, File.ReadAllText(DialogHelper.LogPath))

        ' CleanContoursWizard passes the limit to IsLicensed, which must test the count, not a key.
        Assert.True(KeyTable.IsLicensed(KeyTable.ComputeLimit(100, 40)))
    End Sub

    <Fact>
    Public Sub CheckExistPassesAnExistingInputAndRefusesAMissingOne()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "kt_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim pts As New List(Of NetTopologySuite.Features.IFeature)
            pts.Add(New NetTopologySuite.Features.Feature(New NetTopologySuite.Geometries.Point(1, 2), New NetTopologySuite.Features.AttributesTable From {{"ID", 1}}))
            NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(pts, Path.Combine(dir, "pts.shp"))
            Dim ws As IFeatureWorkspace = CType(New ShapefileWorkspaceFactory().OpenFromFile(dir, 0), IFeatureWorkspace)
            Dim pts1 As IFeatureClass = ws.OpenFeatureClass("pts")

            Dim msg As String = ""
            Assert.True(KeyTable.CheckExist(pts1, msg, Nothing))
            Assert.Equal("", msg)

            For Each f As String In Directory.GetFiles(dir, "pts.*")
                File.Delete(f)
            Next
            Assert.False(KeyTable.CheckExist(pts1, msg, Nothing))
            Assert.Contains("pts", msg)
            Assert.False(KeyTable.CheckExist(Nothing, msg, Nothing))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
