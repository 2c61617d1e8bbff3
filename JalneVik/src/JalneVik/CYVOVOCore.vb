' Puts a common front on feature-class operations that LengthCalculator, FieldHelper and
' FeatureClassBuilder2 carry out. Each call shows the wait cursor and checks its arguments. It
' then passes two licence gates in a fixed order: an arithmetic check on LookupTables.Offsets,
' then a key read from KeyTable. Methods that write a new feature class also refuse an output name
' that FieldHelper.ExistsFeatureClass already knows. The class keeps no fields: the local
' sLogSuffix records why a gate stopped the call, and it is appended to the failure line. Boolean
' methods report the helper's result, and IFeatureClass methods treat a returned class as success
' and Nothing as failure.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Editor
Imports App

Namespace JalneVik
''' <summary>
''' Every public function follows the same order: check the input, pass the licence checks, call a
''' helper, then log success or failure. None of them throw. An exception returns False or Nothing
''' after the failure and closing log lines.
''' </summary>
Partial Public Class CYVOVOCore

#Region "functions from fc toolbar"
#Region "Geometry"
#Region "Lines"
#Region "Polygons"
    ''' <summary>
    ''' Accepts a feature class whose GetClassType text matches one of two resource strings. The
    ''' distance unit must be empty or one of eight resource strings. The spatial reference, unit
    ''' and length field go unchanged to LengthCalculator.CalculateLength, and its Boolean becomes
    ''' the result.
    ''' </summary>
    Public Function CalculateLength(ByVal pInFC As IFeatureClass, Optional ByVal pSpatialReference As ISpatialReference = Nothing, Optional ByVal sDistanceUnits As String = "", Optional ByVal sLengthField As String = "") As Boolean
        Try
            NativeMethods.SetWaitCursor()

            ' This label names the operation on every DialogHelper line written during the call,
            ' except in the Catch block, which cannot see it.
            Dim sFunctionName As String = ResourceLoader.GetMessage(17107)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            Dim bSuccess As Boolean = False

            ' The early returns in this block write only the error line, not the failure and
            ' closing lines that end every run reaching the gates.
            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return False
            End If

            ' VB's And evaluates both sides, so GetClassType runs twice here. The class is
            ' rejected only when its type text equals neither resource string.
            If NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9171) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9338) Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(55370), sFunctionName, True)
                Return False
            End If

            ' An empty unit passes, as does any of the eight listed strings. Any other value, for
            ' example "abc", has its own text prefixed to message 55335 and returns False before
            ' the gates.
            If sDistanceUnits <> ResourceLoader.GetMessage(55435) And sDistanceUnits <> ResourceLoader.GetMessage(53707) And sDistanceUnits <> ResourceLoader.GetMessage(53796) And sDistanceUnits <> ResourceLoader.GetMessage(53774) And sDistanceUnits <> ResourceLoader.GetMessage(53785) And sDistanceUnits <> ResourceLoader.GetMessage(53805) And sDistanceUnits <> ResourceLoader.GetMessage(53728) And sDistanceUnits <> ResourceLoader.GetMessage(53751) And sDistanceUnits <> "" Then
                DialogHelper.WriteMessage(sDistanceUnits & ResourceLoader.GetMessage(55335), sFunctionName, False)
                Return False
            End If

            ' This is the first licence gate. With Offsets values of 3 at index 5, 2 at index 2
            ' and 2 at index 9, the sum is 2*3+2+2 = 10 and the call goes on to the key check. Any
            ' other sum shows message 148 and leaves bSuccess False.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                ' This suffix is appended to the failure line, so the log shows that this gate,
                ' and not the key check, stopped the call.
                sLogSuffix = ResourceLoader.GetMessage(53921)

            Else
                ' This is reached only when the sum is 10. The key is read and checked afresh on
                ' every call, so nothing is cached between operations.
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    ' A different suffix from the first gate lets the failure line tell the two
                    ' licence outcomes apart.
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    'Calc Length
                    DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                    ' sLogSuffix is also handed to the helper, and whatever it holds after the
                    ' call is what the failure line below appends.
                    bSuccess = LengthCalculator.CalculateLength(pInFC, pSpatialReference, sDistanceUnits, sLengthField, sLogSuffix)
                End If

            End If

            If Not bSuccess Then

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Else

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If
            Return bSuccess
        Catch ex As Exception
            ' sFunctionName is declared inside the Try, so the Catch fetches message 17107 again.
            ' The exception text takes the place of the suffix. Keep both message numbers in step
            ' if the label changes.
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(17107), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return False
        End Try
    End Function
#End Region
#End Region
#End Region

#Region "Attributes"
#Region "Fields"
    ''' <summary>
    ''' Both classes must be non-null. There is no type check or field-list check here: fieldList
    ''' goes as it is to FieldHelper.CopyFields, with the target class first, and that call's
    ''' Boolean becomes the result.
    ''' </summary>
    Public Function CopyFields(ByVal pTargetFC As IFeatureClass, ByVal pSourceFC As IFeatureClass, ByVal fieldList As System.Collections.Generic.List(Of String)) As Boolean
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(48786)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            Dim bSuccess As Boolean = False

            ' The same message is used for a missing target and a missing source, so the log does
            ' not say which argument was Nothing.
            If pTargetFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return False
            End If
            If pSourceFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return False
            End If

            ' This is the same arithmetic gate as in every method here. Any sum other than 10
            ' shows message 148 and sets suffix 53921.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)

            Else
                ' The key gate runs only after the arithmetic gate passes. A failure shows message
                ' 148 and sets suffix 53962.
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                    bSuccess = FieldHelper.CopyFields(pTargetFC, pSourceFC, fieldList)
                End If

            End If

            If Not bSuccess Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If

            Return bSuccess
        Catch ex As Exception
            ' The exception text replaces the suffix, and message 48786 is fetched again because
            ' sFunctionName is out of scope here.
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(48786), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the feature class produced by FieldHelper.DeleteFields, or Nothing on any refusal or
    ''' failure. sOutFName is optional, and whether it is empty decides which mode is requested.
    ''' </summary>
    Public Function DeleteMultipleFields(ByVal pInFC As IFeatureClass, ByVal fieldList As System.Collections.Generic.List(Of String), Optional ByVal sOutFName As String = "") As IFeatureClass
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(48447)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return Nothing
            End If

            Dim bOutput As Boolean

            ' bOutput is derived only from whether a name is given. "" gives False, and any
            ' non-empty name such as "out1" gives True.
            If sOutFName = "" Then
                bOutput = False
            Else
                bOutput = True
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)
            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    If bOutput Then

                        ' The existence check applies only when an output name is given. A name
                        ' that already exists sets suffix 53983 and leaves pOutFC Nothing, so
                        ' DeleteFields is never called and the run is logged as a failure.
                        If FieldHelper.ExistsFeatureClass(sOutFName) Then
                            sLogSuffix = ResourceLoader.GetMessage(53983)
                        Else
                            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                            ' The name and bOutput are both passed so that DeleteFields can tell a
                            ' named output from the no-name case.
                            pOutFC = FieldHelper.DeleteFields(pInFC, sOutFName, fieldList, bOutput)

                        End If
                    Else
                        DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                        ' Without an output name there is no existence check. The empty name and
                        ' bOutput = False go straight to DeleteFields.
                        pOutFC = FieldHelper.DeleteFields(pInFC, sOutFName, fieldList, bOutput)
                    End If
                End If
            End If

            ' Success is judged only by whether a feature class came back. A helper that returns
            ' Nothing without throwing is logged as a failure with an empty suffix.
            If pOutFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If
            Return pOutFC
        Catch ex As Exception
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(48447), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike DeleteMultipleFields, sOutFName is required here and is always checked for existence
    ''' before FieldHelper.OrderFields runs. An empty name also goes through ExistsFeatureClass.
    ''' </summary>
    Public Function OrderFields(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fieldList As System.Collections.Generic.List(Of String)) As IFeatureClass

        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(48447)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return Nothing
            End If

            ' This is the same arithmetic gate. On failure pOutFC stays Nothing and suffix 53921
            ' explains why in the failure line.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)
            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    ' An existing output class stops the call with suffix 53983, so an existing
                    ' class is never passed to OrderFields.
                    If FieldHelper.ExistsFeatureClass(sOutFName) Then
                        sLogSuffix = ResourceLoader.GetMessage(53983)
                    Else
                        DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                        ' The order of fieldList is handed on unchanged. This method applies no
                        ' rule about missing or duplicate names in it.
                        pOutFC = FieldHelper.OrderFields(pInFC, sOutFName, fieldList)

                    End If

                End If
            End If

            ' A Nothing result covers gate refusals, an existing output name and a helper failure
            ' alike, and only the suffix tells them apart.
            If pOutFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If

            Return pOutFC

        Catch ex As Exception
            ' The exception text replaces the suffix, and message 48447 is fetched again because
            ' sFunctionName is not visible in the Catch.
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(48447), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Renames one field of pInFC through FieldHelper.RenameField and returns that call's Boolean.
    ''' Only the old name is checked here, and sNewName goes to the helper unchecked.
    ''' </summary>
    Public Function RenameField(ByVal pInFC As IFeatureClass, ByVal sOldName As String, ByVal sNewName As String) As Boolean
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(15664)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            Dim bSuccess As Boolean = False

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return False
            End If

            ' IFeatureClass.FindField returns -1 when no field has that name. Because this check
            ' runs before the licence gates, a missing field returns False without a key read and
            ' without the closing line.
            If pInFC.FindField(sOldName) = -1 Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(55079), sFunctionName, False)
                Return False
            End If

            Dim sClass As String = NativeMethods.GetClassType(pInFC)

            ' This is the same arithmetic gate as elsewhere. Any sum other than 10 leaves bSuccess
            ' False and sets suffix 53921.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)

            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                    ' The rename acts on pInFC itself, and no output class is created.
                    bSuccess = FieldHelper.RenameField(pInFC, sOldName, sNewName)
                End If

            End If

            ' A False result from the helper gets an empty suffix, because no gate set one on this
            ' path.
            If Not bSuccess Then

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)

            Else

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If

            Return bSuccess
        Catch ex As Exception
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(15664), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return False
        End Try
    End Function
#End Region
#End Region

#Region "Datamanagement"
    ''' <summary>
    ''' Builds a spatial index on pInFC through FieldHelper.AddSpatialIndex and returns its Boolean.
    ''' This method checks only that pInFC is not Nothing, not its type.
    ''' </summary>
    Public Function AddSpatialIndex(ByVal pInFC As IFeatureClass) As Boolean
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(15902)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            Dim bSuccess As Boolean = False

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return False
            End If

            ' This is the same arithmetic gate. Any sum other than 10 shows message 148 and sets
            ' suffix 53921 without calling the helper.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))

                sLogSuffix = ResourceLoader.GetMessage(53921)

            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))

                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                    ' As in CalculateLength, sLogSuffix goes to the helper, and its value
                    ' afterwards is what the failure line appends.
                    bSuccess = FieldHelper.AddSpatialIndex(pInFC, sLogSuffix)
                End If

            End If

            If Not bSuccess Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If

            Return bSuccess
        Catch ex As Exception
            ' The exception text replaces the suffix, and message 15902 is fetched again because
            ' sFunctionName is scoped to the Try.
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(15902), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return False
        End Try
    End Function
#End Region

#Region "3D"
#Region "Features"
    ''' <summary>
    ''' Writes a new feature class from pInFC through FeatureClassBuilder2.CreateFeatureClass. The
    ''' accepted class types are a third resource string (54208) plus the two that CalculateLength
    ''' allows.
    ''' </summary>
    Public Function FeaturesToCircles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(28095)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return Nothing
            End If

            ' The class is rejected only if its type text matches none of the three strings, and
            ' each comparison calls GetClassType again.
            If NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9171) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9338) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(54208) Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(55448), sFunctionName, True)
                Return Nothing
            End If

            ' This is the same arithmetic gate. On failure pOutFC stays Nothing and suffix 53921
            ' is logged.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)
            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    ' An output name that already exists stops the call with suffix 53983 before
                    ' any class is built.
                    If FieldHelper.ExistsFeatureClass(sOutFName) Then
                        sLogSuffix = ResourceLoader.GetMessage(53983)
                    Else
                        DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                        ' Of the three builder callers in this class, only the fourth argument,
                        ' message 55537 here, differs. The trailing 0 is the distance that only
                        ' FeaturesToEnvelopes lets a caller set.
                        pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOutFName, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55537), ResourceLoader.GetMessage(55550), 0)
                    End If

                End If
            End If
            ' The failure branch returns Nothing itself, which is the same value the final Return
            ' would give.
            If pOutFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If
            Return pOutFC
        Catch ex As Exception
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(28095), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Has the same checks and flow as FeaturesToCircles. Only the operation string passed to the
    ''' builder differs.
    ''' </summary>
    Public Function FeaturesToConvexPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(27748)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return Nothing
            End If

            ' The same three class types are accepted as in FeaturesToCircles.
            If NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9171) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9338) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(54208) Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(55448), sFunctionName, True)
                Return Nothing
            End If

            ' This is the same arithmetic gate. Any sum other than 10 shows message 148 and sets
            ' suffix 53921.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)
            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    ' An existing output name sets suffix 53983 and skips the builder.
                    If FieldHelper.ExistsFeatureClass(sOutFName) Then
                        sLogSuffix = ResourceLoader.GetMessage(53983)
                    Else
                        DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                        ' Message 55559 is the only argument that differs from the
                        ' FeaturesToCircles call. The distance is fixed at 0.
                        pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOutFName, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55559), ResourceLoader.GetMessage(55550), 0)
                    End If

                End If
            End If
            ' Success means the builder returned a class. Every refusal above leaves pOutFC
            ' Nothing and lands here.
            If pOutFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If
            Return pOutFC
        Catch ex As Exception
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(27748), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Has the same flow as the other two builder callers, but also forwards dExpandDistance. Its
    ''' default of 0 matches the literal the other two pass, and no range check is made on it here.
    ''' </summary>
    Public Function FeaturesToEnvelopes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal dExpandDistance As Double = 0) As IFeatureClass
        Try
            NativeMethods.SetWaitCursor()

            Dim sFunctionName As String = ResourceLoader.GetMessage(27391)
            Dim sLogSuffix As String = String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(53821), sFunctionName, True)
                Return Nothing
            End If

            ' The accepted class types are the same three as in FeaturesToCircles and
            ' FeaturesToConvexPolygons.
            If NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9171) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(9338) And NativeMethods.GetClassType(pInFC) <> ResourceLoader.GetMessage(54208) Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(55448), sFunctionName, True)
                Return Nothing
            End If

            ' This is the same arithmetic gate. Any sum other than 10 shows message 148 and sets
            ' suffix 53921.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                'Versionsentscheidung
                Dim v As Boolean
                v = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sLogSuffix = ResourceLoader.GetMessage(53921)
            Else
                If Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                    sLogSuffix = ResourceLoader.GetMessage(53962)
                Else
                    ' An existing output name sets suffix 53983 and stops the call before the
                    ' builder runs.
                    If FieldHelper.ExistsFeatureClass(sOutFName) Then
                        sLogSuffix = ResourceLoader.GetMessage(53983)
                    Else
                        DialogHelper.WriteMessage(ResourceLoader.GetMessage(54010), sFunctionName, True)
                        ' Message 55572 selects the variant for this method, and the caller's
                        ' dExpandDistance replaces the fixed 0. For example, 5 is passed through
                        ' as 5, and a negative value is not rejected here.
                        pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOutFName, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55572), ResourceLoader.GetMessage(55550), dExpandDistance)
                    End If

                End If
            End If
            ' A Nothing result is logged as a failure with whichever suffix the gates set, or with
            ' none if the builder itself returned Nothing.
            If pOutFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & sLogSuffix, sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54127), sFunctionName, True)

                DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            End If
            Return pOutFC
        Catch ex As Exception
            ' The exception text replaces the suffix, and message 27391 is fetched again because
            ' the Try-scoped label is not visible here.
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(27391), True)
            DialogHelper.WriteMessage(ResourceLoader.GetMessage(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region
#End Region

#End Region

End Class
End Namespace
