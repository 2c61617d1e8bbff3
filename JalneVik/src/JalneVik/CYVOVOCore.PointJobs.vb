' Wraps eight point and feature-class operations, one public function each, for callers that want
' a result or Nothing rather than an exception. Each function calls
' NativeMethods.CheckRegistration, then validates its inputs: null checks, the string
' GetWorkspaceType returns compared with resource strings, and option strings. Then it runs the
' same three ordered gates: a LookupTables.Offsets sum, a KeyTable key check and a
' FieldHelper.Exists test on the output name. Only when all gates pass does it log a start line
' and delegate to FeatureMerger, OutputBuilder or ConnectPointsProcessor. Outcomes are logged
' through DialogHelper with captions from ResourceLoader, and any exception is caught, logged and
' turned into Nothing.
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Partial Public Class CYVOVOCore
#Region "Transfer Attributes"
    ''' <summary>
    ''' Hands pTargetFC, pSourceFC, sOutFName and transferDic unchanged to
    ''' FeatureMerger.TransferAttributes and returns the class it builds. Each failure, whether a
    ''' bad input, a failed gate, a Nothing result or an exception, ends in Nothing, so callers must
    ''' test the result for Nothing.
    ''' </summary>
    Public Function TransferAttributes(ByVal pTargetFC As IFeatureClass, ByVal pSourceFC As IFeatureClass, ByVal sOutFName As String, ByVal transferDic As Dictionary(Of String, String)) As IFeatureClass
        Try
            ' Runs before any parameter check, so if it throws, the Catch logs the exception
            ' message under this function's caption and no validation message is written.
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(17451)
            ' Holds the reason a gate failed and is appended to the failure log line. It stays
            ' empty when the merger itself returns Nothing, so that failure line carries no
            ' reason.
            Dim sStatus As String = String.Empty
            Dim msg As String
            ' Only the final Else branch of the gates assigns this, so every gate failure reaches
            ' the Nothing check below with OutpFC still Nothing.
            Dim OutpFC As IFeatureClass = Nothing

            ' Tests for Nothing before GetWorkspaceType reads the class, and returns at once
            ' without writing the closing log line that the later exits write.
            If pTargetFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Both inputs must yield the string in resource 9171. The messages differ by input
                ' (56853 for the target, 56930 for the source), while a null input of either kind
                ' gets the shared 53821.
                If NativeMethods.GetWorkspaceType(pTargetFC) <> ResourceLoader.GetString(9171) Then
                    msg = ResourceLoader.GetString(56853)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If

                ' Checked only after the target passes, so when both inputs are bad, only the
                ' target's message is logged.
                If pSourceFC Is Nothing Then
                    msg = ResourceLoader.GetString(53821)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                Else
                    If NativeMethods.GetWorkspaceType(pSourceFC) <> ResourceLoader.GetString(9171) Then
                        msg = ResourceLoader.GetString(56930)
                        DialogHelper.WriteMessage(msg, strFunctionName, True)
                        Return Nothing
                    End If
                End If
            End If

            ' Unlike the parameter checks, a failed gate does not return. It records sStatus and
            ' leaves OutpFC Nothing, so control reaches the shared failure reporting. This first
            ' gate and the key gate also raise a popup through ShowMessage with resource 148, on
            ' top of the log line.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                ' The start line is logged only after all three gates pass, so its presence in the
                ' log shows the merger was reached.
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' A Nothing returned here is handled like a gate failure, except that sStatus is
                ' still empty.
                OutpFC = FeatureMerger.TransferAttributes(pTargetFC, pSourceFC, sOutFName, transferDic)
            End If

            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            ' Success exit. It logs 54127 and the closing line, then returns the class built by
            ' the merger.
            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            ' Any exception, including one from CheckRegistration, logs its message and returns
            ' Nothing.
            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(17451), True)
            ' Writes the same closing line as the gate and success exits. The early
            ' parameter-check returns above skip it.
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Clean Points"
    ''' <summary>
    ''' Passes pInFC to OutputBuilder.CleanPoints, which writes to sOutFName. A non-blank sDupFName
    ''' whose name is not already reported by FieldHelper.Exists also sets the flag that asks the
    ''' builder for duplicates under that name.
    ''' </summary>
    Public Function CleanPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDupFName As String) As IFeatureClass
        Try
            ' As in the other functions, a throw here goes to the Catch before any parameter is
            ' checked.
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(51037)
            ' May be set twice: by a failed gate, or by a rejected duplicate name that still lets
            ' the run go ahead.
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim bAddDuplicates As Boolean
            Dim pDupFeatCls As IFeatureClass
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Requires the string in resource 16459, not the 9171 that TransferAttributes
                ' requires. Message 54276 is shared with every single-input check on pInFC in this
                ' class except PointIntersection.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same gate chain as in TransferAttributes; the duplicate-name handling below runs
            ' only when all three gates pass.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)

                ' Set to Nothing and passed to the builder. This method does not read it after the
                ' call.
                pDupFeatCls = Nothing
                ' A blank or whitespace-only name turns duplicates off. For example, "   " trims
                ' to length 0, so bAddDuplicates is False and the name is passed as given.
                If Len(Trim(sDupFName)) = 0 Then
                    bAddDuplicates = False
                Else
                    ' An existing duplicate name does not stop the run. Duplicates are turned off,
                    ' the name is cleared and sStatus is set to 57007, but that status is logged
                    ' only if the builder then returns Nothing, not after a success.
                    If FieldHelper.Exists(sDupFName) Then
                        sStatus = ResourceLoader.GetString(57007)
                        bAddDuplicates = False
                        sDupFName = ""
                    Else
                        bAddDuplicates = True
                    End If
                End If

                ' Reached with bAddDuplicates True only when sDupFName is non-blank and not
                ' reported by FieldHelper.Exists; otherwise False with either a blank or a cleared
                ' name.
                OutpFC = OutputBuilder.CleanPoints(pInFC, sOutFName, bAddDuplicates, sDupFName, pDupFeatCls)
            End If

            ' Failure exit. sStatus may hold a gate reason, the duplicate-name reason, or nothing.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(51037), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Connect Points"
    ''' <summary>
    ''' Delegates to ConnectPointsProcessor.ConnectPoints. iNumPoints defaults to 1 and
    ''' bAddDuplicates to False when callers omit them. Both are passed through without range
    ''' checks, as is dCutOff.
    ''' </summary>
    Public Function ConnectPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double, Optional ByVal iNumPoints As Integer = 1, Optional ByVal bAddDuplicates As Boolean = False) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(30678)
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Same single-input check as CleanPoints, so the processor receives only classes
                ' whose GetWorkspaceType string matches resource 16459.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same three-gate chain; a failure sets sStatus and skips the processor call.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' The processor takes iNumPoints before dCutOff, the reverse of this method's own
                ' parameter order. Keep that order when editing either signature, since both
                ' Integer and Double arguments would still compile if swapped.
                OutpFC = ConnectPointsProcessor.ConnectPoints(pInFC, sOutFName, iNumPoints, dCutOff, bAddDuplicates)
            End If

            ' Failure exit for both a failed gate and a Nothing returned by the processor.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            ' The caption is looked up again from resource 30678 because strFunctionName is
            ' declared inside the Try and cannot be seen here.
            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(30678), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Disperse Points"
    ''' <summary>
    ''' Disperses the points of pInFC through OutputBuilder.DispersePoints with tolerance dTol.
    ''' sDisperseMethod is first validated and then reduced to the Boolean bInVer that the builder
    ''' takes.
    ''' </summary>
    Public Function DispersePoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal sDisperseMethod As String) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(33217)
            Dim sStatus As String = String.Empty
            Dim msg As String
            ' Set only in the final Else branch, just before the builder call, and used nowhere
            ' else.
            Dim bInVer As Boolean
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Same pInFC check as the other single-input point functions.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' The empty Then branch lets a valid method fall through. VB's Or evaluates both
            ' comparisons, so both resource strings are loaded on every call.
            If sDisperseMethod = ResourceLoader.GetString(57124) Or sDisperseMethod = ResourceLoader.GetString(57137) Then

            Else
                ' A method matching neither resource 57124 nor 57137 is rejected before the gates,
                ' with no closing log line.
                msg = ResourceLoader.GetString(57152)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            End If

            ' The method check above runs before this gate chain, so a bad method is reported even
            ' when a gate would also have failed.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)

                ' This branch lowercases sDisperseMethod and tests resource ids 57203 and 57216,
                ' not the ids used in validation. A value that passed validation but matches
                ' neither of these ids takes the final Else and gets bInVer False.
                If LCase(sDisperseMethod) = ResourceLoader.GetString(57203) Then
                    bInVer = False
                ElseIf LCase(sDisperseMethod) = ResourceLoader.GetString(57216) Then
                    ' Only this branch sets bInVer to True.
                    bInVer = True
                Else
                    bInVer = False
                End If

                ' dTol is passed as given, with no sign or zero check.
                OutpFC = OutputBuilder.DispersePoints(pInFC, sOutFName, dTol, bInVer)
            End If

            ' Failure exit for gates or a Nothing from the builder.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(33217), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Perpendiculars to Polylines"
    ''' <summary>
    ''' Builds output from point class pInFC and reference class pRefFC through
    ''' OutputBuilder.PerpendicularsToPolylines with search tolerance dSearchTol. The two inputs
    ''' must yield different GetWorkspaceType strings.
    ''' </summary>
    Public Function PerpendicularsToPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(34151)
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' pInFC must match resource 16459.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Checked only after pInFC passes. A null reference class gets the same 53821 message
            ' as a null input, so the log does not show which one was missing.
            If pRefFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' pRefFC must match resource 9338; a mismatch logs 57231.
                If NativeMethods.GetWorkspaceType(pRefFC) <> ResourceLoader.GetString(9338) Then
                    msg = ResourceLoader.GetString(57231)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same gate chain, reached only after both inputs pass.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' dSearchTol goes through unchanged; this method sets no range for it.
                OutpFC = OutputBuilder.PerpendicularsToPolylines(pInFC, pRefFC, sOutFName, dSearchTol)
            End If

            ' Failure exit, with sStatus empty when the builder itself returned Nothing.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(34151), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Point Angle and Position"
    ''' <summary>
    ''' Same input rules as PerpendicularsToPolylines: pInFC must match 16459 and pRefFC must match
    ''' 9338. Only the caption resource and the builder method called differ.
    ''' </summary>
    Public Function PointAngleAndPosition(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(57332)
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Shares the 54276 message with the other single-input checks.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            If pRefFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Same reference rule and message 57231 as in PerpendicularsToPolylines.
                If NativeMethods.GetWorkspaceType(pRefFC) <> ResourceLoader.GetString(9338) Then
                    msg = ResourceLoader.GetString(57231)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same gate chain as the other functions.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' Passes dSearchTol through unchanged.
                OutpFC = OutputBuilder.PointAngleAndPosition(pInFC, pRefFC, sOutFName, dSearchTol)
            End If

            ' Failure exit shared with the gates.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(57332), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Point Intersection"
    ''' <summary>
    ''' Sends pInFC and pRefFC to OutputBuilder.PointIntersection. Unlike the other point functions
    ''' here, pInFC must match resource 9338, not 16459, and pRefFC may match either of two
    ''' resources.
    ''' </summary>
    Public Function PointIntersection(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(21896)
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Uses resource 9338 and its own message 57381, not the 16459/54276 pair the other
                ' functions use for pInFC.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(9338) Then
                    msg = ResourceLoader.GetString(57381)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            If pRefFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Accepts pRefFC when its string equals resource 9171 or 9338. VB's Or evaluates
                ' both sides, so GetWorkspaceType runs twice on every call even when the first
                ' comparison already matches.
                If NativeMethods.GetWorkspaceType(pRefFC) = ResourceLoader.GetString(9171) Or NativeMethods.GetWorkspaceType(pRefFC) = ResourceLoader.GetString(9338) Then

                Else
                    ' Reached only when neither string matches; valid values fall through the
                    ' empty Then branch.
                    msg = ResourceLoader.GetString(57458)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same gate chain, reached after both inputs pass.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' The tolerance argument is fixed at 0.0 because this method takes no tolerance
                ' parameter.
                OutpFC = OutputBuilder.PointIntersection(pInFC, pRefFC, sOutFName, 0.0)
            End If

            ' Failure exit for gates or a Nothing from the builder.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(21896), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Points To Rectangles"
    ''' <summary>
    ''' Passes pInFC to OutputBuilder.PointsToRectangles along with three field names and sLocation.
    ''' sLocation must equal one of five resource strings, or the method returns Nothing before any
    ''' gate runs.
    ''' </summary>
    Public Function PointsToRectangles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sWidthField As String, ByVal sHeightField As String, ByVal sAngleField As String, ByVal sLocation As String) As IFeatureClass
        Try
            NativeMethods.CheckRegistration()

            '1. Parameter Check
            Dim strFunctionName As String = ResourceLoader.GetString(39600)
            Dim sStatus As String = String.Empty
            Dim msg As String
            Dim OutpFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                msg = ResourceLoader.GetString(53821)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            Else
                ' Same pInFC check and message as the other single-input functions.
                If NativeMethods.GetWorkspaceType(pInFC) <> ResourceLoader.GetString(16459) Then
                    msg = ResourceLoader.GetString(54276)
                    DialogHelper.WriteMessage(msg, strFunctionName, True)
                    Return Nothing
                End If
            End If

            ' VB's Or evaluates all five comparisons, so all five resources are loaded on every
            ' call. The combined result is compared with False, so a value matching none of them
            ' is rejected with 54411.
            If (sLocation = ResourceLoader.GetString(57565) Or sLocation = ResourceLoader.GetString(57584) Or sLocation = ResourceLoader.GetString(57603) Or sLocation = ResourceLoader.GetString(57624) Or sLocation = ResourceLoader.GetString(9158)) = False Then
                msg = ResourceLoader.GetString(54411)
                DialogHelper.WriteMessage(msg, strFunctionName, True)
                Return Nothing
            End If

            ' Same gate chain; reached only when sLocation is one of the five accepted values.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sStatus = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) Then
                sStatus = ResourceLoader.GetString(53983)
            Else
                DialogHelper.WriteMessage(ResourceLoader.GetString(54010), strFunctionName, True)
                ' Passes the fixed pair 0.0 and True ahead of each of sWidthField, sHeightField
                ' and sAngleField. None of those six values is exposed as a parameter of this
                ' method, and the three field names are not checked here.
                OutpFC = OutputBuilder.PointsToRectangles(pInFC, sOutFName, 0.0, True, sWidthField, 0.0, True, sHeightField, 0.0, True, sAngleField, sLocation)
            End If

            ' Failure exit for gates or a Nothing from the builder.
            If OutpFC Is Nothing Then
                DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & sStatus, strFunctionName, True)
                DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If

            DialogHelper.WriteMessage(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return OutpFC

        Catch e As Exception

            ' Looks up the caption again from resource 39600, because strFunctionName is scoped to
            ' the Try block.
            DialogHelper.WriteMessage(ResourceLoader.GetString(54021) & e.Message, ResourceLoader.GetString(39600), True)
            DialogHelper.WriteMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing

        End Try

    End Function

#End Region

End Class
End Namespace
