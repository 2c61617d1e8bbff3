' Runs a set of overlay jobs on feature classes: clip, erase, merging two or many classes,
' duplicate removal, export by expression, splitting by attribute or by location, and symmetrical
' difference. Every job follows the same pattern. It calls NativeMethods.CleanUp, rejects missing
' or wrongly typed inputs with a log entry, then passes a gate of up to three checks: a sum over
' LookupTables.Offsets, the validity of the KeyTable focus data frame, and, for jobs that write
' one named class, whether that output already exists. Only when the gate passes is the work
' handed to FeatureMerger, DuplicateRemover or BufferBuilder. The outcome is logged through
' DialogHelper.WriteLog as a success or failure entry plus a closing entry, and any exception is
' caught, logged and turned into Nothing or False.
Imports System.Math
Imports Microsoft.Win32

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports App

Namespace JalneVik
Partial Public Class CYVOVOCore

#Region "Generalization Functions"
    ''' <summary>
    ''' Clips pInFC by the polygons of pClipFC into a new class named sOutFName. Returns the new
    ''' class, or Nothing on any failure. Each failure is logged with a reason, including an
    ''' exception, which is logged with its message.
    ''' </summary>
    Function ClipSingle( _
                ByVal pInFC As IFeatureClass, _
                ByVal pClipFC As IFeatureClass, _
                ByVal sOutFName As String, _
                ByVal dFuzzy As Double) As IFeatureClass

        Try
            ' CleanUp runs before any input check, so it happens on every call, including calls
            ' that are then rejected for bad input.
            NativeMethods.CleanUp()

            Dim sFunc As String = ResourceLoader.GetMessage(50250) 'Clip
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            ' Null inputs are rejected before the gate, so they log only the invalid-input entry
            ' and skip the closing entry that the gated paths write.
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            If pClipFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            ' NativeMethods.GeometryType returns a string, which is compared with resource text
            ' 9171. Any clip class whose type string differs is rejected before the gate runs.
            If NativeMethods.GeometryType(pClipFC) <> ResourceLoader.GetMessage(9171) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56249), sFunc, True) 'Invalid Clip Feature Class: Must be a polygon feature class
                Return Nothing
            End If

            ' The gate is an ElseIf chain, so the first failing check wins and the later ones are
            ' not evaluated. For example, with Offsets(5)=3, Offsets(2)=2 and Offsets(9)=2, the
            ' sum 2*3+2+2 is 10 and the chain moves on. If Offsets(9) were 3, the sum would be 11,
            ' a message box would be shown, and only sErrMessage would be set. pOutFC would stay
            ' Nothing.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                ' The start entry is written only on the branch that actually runs the tool.
                ' Refused calls therefore log just the failure and closing entries.
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' Besides the inputs, the name and the tolerance, three resource strings are
                ' passed to FeatureMerger.Clip. Their use is decided inside Clip.
                pOutFC = FeatureMerger.Clip(pInFC, pClipFC, sOutFName, dFuzzy, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56417), ResourceLoader.GetMessage(56462))
            End If

            ' pOutFC is Nothing in two cases: a gate branch refused the job, which leaves a reason
            ' in sErrMessage, or the tool ran and returned Nothing. In the second case sErrMessage
            ' is still empty, so the failure entry holds only the prefix text 54021.
            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                ' The closing entry 54036 is written with an empty function name and the flag
                ' False. It is written on both the failure and the success path.
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' An exception here is logged with its message and the closing entry, then Nothing is
            ' returned.
            Try
                ' sFunc was declared inside the Try block and is out of scope in Catch, so the
                ' function name is fetched from ResourceLoader again here. The inner Try swallows
                ' any logging failure, which ensures Nothing is still returned.
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(50250), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Erases the polygons of pEraseFC from pInFC into a new class named sOutFName, with the same
    ''' checks, gate and logging as ClipSingle. dFuzzy is passed to FeatureMerger.Erase1 unchanged,
    ''' even when it is zero or negative. Nothing is returned on any refusal, tool failure or
    ''' exception.
    ''' </summary>
    Function EraseSingle( _
                ByVal pInFC As IFeatureClass, _
                ByVal pEraseFC As IFeatureClass, _
                ByVal sOutFName As String, _
                ByVal dFuzzy As Double) As IFeatureClass

        Try
            NativeMethods.CleanUp()
            Dim sFunc As String = ResourceLoader.GetMessage(12236) 'Erase
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            If pEraseFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If


            ' The erase class must match resource text 9171, the same type string the clip check
            ' uses. Only the logged reason, 56331, differs.
            If NativeMethods.GeometryType(pEraseFC) <> ResourceLoader.GetMessage(9171) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56331), sFunc, True) 'Invalid Erase Feature Class: Must be a polygon feature class
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' Unlike Clip, Erase1 receives no resource strings, only the two classes, the
                ' output name and the tolerance.
                pOutFC = FeatureMerger.Erase1(pInFC, pEraseFC, sOutFName, dFuzzy)
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                ' This is the same exception handling as in ClipSingle, but the name is taken from
                ' resource 12236 so the log entry matches the erase job.
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(12236), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Merges two feature classes into a new class named sOutFName. Neither class has to be
    ''' polygons, but both must report the same geometry type string. There is no tolerance
    ''' parameter. The gate and logging are the same as in the other single-output jobs.
    ''' </summary>
    Function MergeSingle( _
                ByVal pInFC As IFeatureClass, _
                ByVal pMergeFC As IFeatureClass, _
                ByVal sOutFName As String) As IFeatureClass

        Try
            NativeMethods.CleanUp()


            Dim sFunc As String = ResourceLoader.GetMessage(17276) 'Merge
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If
            If pMergeFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            ' This compares the two classes with each other rather than with a fixed type. A point
            ' class merged with a point class passes, while a point class merged with a line class
            ' is rejected with reason 56485 before the gate runs.
            If NativeMethods.GeometryType(pMergeFC) <> NativeMethods.GeometryType(pInFC) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56485), sFunc, True) 'Invalid merge Feature Class: Must be the same feature type
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' FeatureMerger.MergeTwo receives three resource strings after the output name.
                ' Their order differs from the one Clip uses, so keep that order when editing
                ' either call.
                pOutFC = FeatureMerger.MergeTwo(pInFC, pMergeFC, sOutFName, ResourceLoader.GetMessage(56588), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56635))
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(17276), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Merges pInFC with every class in pFCArray into a new class named sOutFName, using the same
    ''' gate and logging as MergeSingle. No geometry-type comparison is made here, so any type
    ''' handling is left to FeatureMerger.MergeMultiple.
    ''' </summary>
    Function MergeMulti( _
                ByVal pInFC As IFeatureClass, _
                ByVal pFCArray() As IFeatureClass, _
                ByVal sOutFName As String) As IFeatureClass

        Try
            NativeMethods.CleanUp()

            Dim sFunc As String = ResourceLoader.GetMessage(21414) 'Merge Multiple
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' The array is passed first and pInFC second, which is the reverse of this
                ' method's own parameter order.
                pOutFC = FeatureMerger.MergeMultiple(pFCArray, pInFC, sOutFName)
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(21414), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the duplicate-free result of pInFC to sOutFName with DuplicateRemover, using pRefFc
    ''' as a reference. Although pRefFc is declared Optional, a call that omits it hits the Nothing
    ''' check and returns Nothing with an invalid-input entry. The reference class must also match
    ''' the polygon type string.
    ''' </summary>
    Function RemoveDuplicates(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal pRefFc As IFeatureClass = Nothing) As IFeatureClass

        Try
            NativeMethods.CleanUp()
            Dim sFunc As String = ResourceLoader.GetMessage(24990) 'Remove Duplicates
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If
            If pRefFc Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If
            If NativeMethods.GeometryType(pRefFc) <> ResourceLoader.GetMessage(9171) Then
                ' This rejection logs reason 56331, the same resource used by EraseSingle for its
                ' type check.
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56331), sFunc, True)
                Return Nothing
            End If
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' The reference class is passed last, after resource string 54199, which is also
                ' passed by Clip and MergeTwo.
                pOutFC = DuplicateRemover.RemoveDuplicate(pInFC, sOutFName, ResourceLoader.GetMessage(54199), pRefFc)
            End If
            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(24990), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exports the features of pInFC that match sExpression into a new class named sOutFName
    ''' through BufferBuilder.ExportSelectFeature. Only pInFC is checked for Nothing. sExpression
    ''' goes to the export unchanged, so an empty or malformed expression is handled there.
    ''' </summary>
    Function SelectAndExport(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sExpression As String) As IFeatureClass
        Try
            NativeMethods.CleanUp()
            Dim sFunc As String = ResourceLoader.GetMessage(16024) 'Export selected
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' A Nothing result from the export, for example when the expression cannot be
                ' applied, is reported as a failure with an empty reason.
                pOutFC = BufferBuilder.ExportSelectFeature(pInFC, sOutFName, ResourceLoader.GetMessage(54199), sExpression)
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(16024), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits pInFC by the values of sField into outputs inside sOutWorkSpace, optionally prefixed
    ''' with sPrefix, and reports success as a Boolean. The gate has only two checks here, because
    ''' outputs go into a workspace rather than to one named class, so no output-exists test is
    ''' made.
    ''' </summary>
    Function SplitByAttributes( _
                    ByVal pInFC As IFeatureClass, _
                    ByVal sOutWorkSpace As String, _
                    ByVal sField As String, _
                    Optional ByVal sPrefix As String = "") As Boolean

        Try
            NativeMethods.CleanUp()
            Dim sFunc As String = ResourceLoader.GetMessage(56658) 'Split by Attributes Value
            Dim sErrMessage As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bRes As Boolean
            Dim bShown As Boolean
            ' bRes starts False, so every refused gate branch falls into the failure logging
            ' below. The message box result goes to bShown instead, which keeps it from being
            ' mistaken for a job result.
            bRes = False

            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return False
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bShown = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                Dim sSource As String = FieldHelper.GetSourceDataset(sOutWorkSpace)
                ' The last two arguments are fixed to False and Nothing, so callers of this
                ' wrapper cannot set them.
                bRes = BufferBuilder.SplitByAttribute(pInFC, sOutWorkSpace, sPrefix, sField, False, Nothing)
            End If

            ' The value returned is bRes itself. It is False for a refusal or a tool failure, and
            ' True only when BufferBuilder.SplitByAttribute returned True.
            If bRes = False Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return bRes
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return bRes
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(56658), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits pInFC by the polygons of pClipFC into outputs inside sOutWorkSpace, naming them from
    ''' sField and the optional sPrefix, and returns whether the split succeeded. The clip class
    ''' must match the polygon type string. As with SplitByAttributes, there is no output-exists
    ''' check.
    ''' </summary>
    Function SplitByLocation( _
                    ByVal pInFC As IFeatureClass, _
                    ByVal pClipFC As IFeatureClass, _
                    ByVal sOutWorkSpace As String, _
                    ByVal dFuzzy As Double, _
                    ByVal sField As String, _
                    Optional ByVal sPrefix As String = "") As Boolean

        Try
            NativeMethods.CleanUp()
            Dim sFunc As String = ResourceLoader.GetMessage(14268) 'Split by Location
            Dim sErrMessage As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bRes As Boolean
            Dim bShown As Boolean
            bRes = False

            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return False
            End If

            If pClipFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return False
            End If

            If NativeMethods.GeometryType(pClipFC) <> ResourceLoader.GetMessage(9171) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56249), sFunc, True) 'Invalid Clip Feature Class: Must be a polygon feature class
                Return False
            End If

            ' A tolerance of zero or less is replaced by one derived from the input class. For
            ' example, 0 or -1 becomes NativeMethods.GetFuzzyFactor(pInFC), while 0.5 is passed on
            ' as given. This replacement happens before the gate, so the factor is computed even
            ' when the job is then refused.
            If dFuzzy <= 0 Then dFuzzy = NativeMethods.GetFuzzyFactor(pInFC)

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bShown = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                Dim sSource As String = FieldHelper.GetSourceDataset(sOutWorkSpace)
                ' BufferBuilder.SplitByLocation takes sPrefix before sField, the reverse of this
                ' method's parameter order. The last two arguments are fixed to False and Nothing.
                bRes = BufferBuilder.SplitByLocation(pInFC, pClipFC, sOutWorkSpace, dFuzzy, sPrefix, sField, False, Nothing)
            End If

            ' A refusal and a split that returns False look the same to the caller. Only the log
            ' entry tells them apart, through the reason text appended after 54021.
            If bRes = False Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return bRes
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return bRes
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(14268), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Computes the symmetrical difference of two polygon classes into a new class named sOutFName,
    ''' returning it or Nothing. Both classes must match the polygon type string. A tolerance of
    ''' zero or less is replaced by the one derived from pInFC, as in SplitByLocation.
    ''' </summary>
    Function SymmetricalDifference(ByVal pInFC As IFeatureClass, ByVal pRefFc As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Try
            NativeMethods.CleanUp()


            Dim sFunc As String = ResourceLoader.GetMessage(26296) 'Symmetrical Difference
            Dim sErrMessage As String = String.Empty
            Dim bRes As Boolean
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If
            ' The input's geometry type is tested before pRefFc is checked for Nothing. A
            ' non-polygon input is therefore reported with reason 56695 even when the reference is
            ' also missing.
            If NativeMethods.GeometryType(pInFC) <> ResourceLoader.GetMessage(9171) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56695), sFunc, True) 'Invalid Input Feature Class: Must be a polygon feature class
                Return Nothing
            End If
            If pRefFc Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(53821), sFunc, True) 'Invalid input data
                Return Nothing
            End If


            ' The reference class gets its own reason text, 56770, so the log shows which of the
            ' two classes failed the polygon test.
            If NativeMethods.GeometryType(pRefFc) <> ResourceLoader.GetMessage(9171) Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(56770), sFunc, True) 'Invalid Reference Feature Class: Must be a polygon feature class
                Return Nothing
            End If


            ' For example, dFuzzy = 0 becomes GetFuzzyFactor(pInFC), which is based on the input
            ' class, not the reference class, while a positive value such as 0.01 is kept.
            If dFuzzy <= 0 Then dFuzzy = NativeMethods.GetFuzzyFactor(pInFC)

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bRes = NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53921)
            ElseIf Not KeyTable.IsValidDataFrame(KeyTable.FocusDataFrameName()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetMessage(148))
                sErrMessage = ResourceLoader.GetMessage(53962) 'Focus data frame is not valid
            ElseIf FieldHelper.Exists(sOutFName) Then
                sErrMessage = ResourceLoader.GetMessage(53983) 'Output already exists
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54010), sFunc, True)
                ' The adjusted tolerance goes to FeatureMerger.SymmetricalDifference with no
                ' resource strings, the same argument shape as Erase1.
                pOutFC = FeatureMerger.SymmetricalDifference(pInFC, pRefFc, sOutFName, dFuzzy)
            End If

            If pOutFC Is Nothing Then
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & sErrMessage, sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54127), sFunc, True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Try
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54021) & ex.Message, ResourceLoader.GetMessage(26296), True)
                DialogHelper.WriteLog(ResourceLoader.GetMessage(54036), "", False)
            Catch
            End Try
            Return Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
