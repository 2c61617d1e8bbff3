' Provides a progress dialog that a long-running caller drives from outside. The caller sets the
' public fields before showing the form, and Load copies them onto the title, labels and progress
' bar. After that, initStep starts a new phase and updateProgress moves the bar within it. Each
' update repaints and pumps pending messages with DoEvents, so the form stays responsive and
' Cancel can be clicked during the caller's loop. The caller learns of cancellation by polling
' cancelPressed.
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports App

Namespace JalneVik
Public Class frmRun

    Public titleText As String
    Public descriptionText As String
    Public progressMessage As String
    Public minRange As Integer
    Public maxRange As Integer
    Public stepValue As Integer
    Public curPosition As Integer
    ''' <summary>
    ''' Set by Cancel and cleared only on Load; initStep and updateProgress leave it alone, so
    ''' callers must poll it between steps.
    ''' </summary>
    Public cancelPressed As Boolean
    ''' <summary>Description shown while a line file is simplified (Tin.SimplifyToFile).</summary>
    Friend Const cProgress As String = "Exporting section index ..."

    Private Sub frmRun_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Text = Me.titleText
            Me.cancelPressed = False
            Me.DescriptionLabel.Text = Me.descriptionText
            Me.ProgressBar.Minimum = minRange
            Me.ProgressBar.Maximum = maxRange
            Me.ProgressBar.Step = stepValue
            Me.ProgressBar.Value = minRange
            ' With no fixed message, the label is built from the position and the maximum with
            ' resource text around them, e.g. curPosition 3 and maxRange 10 give 3, resource text,
            ' 10, resource text.
            If Me.progressMessage = String.Empty Then
                Me.ProgressLabel.Text = Me.curPosition.ToString & ResourceLoader.ane(64918) & Me.maxRange.ToString & ResourceLoader.ane(200272)
            Else
                Me.ProgressLabel.Text = Me.progressMessage
            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub initStep(ByVal desc As String, ByVal mess As String, ByVal minR As Integer, ByVal maxR As Integer, ByVal iStep As Integer)
        Try
            Me.descriptionText = desc
            Me.progressMessage = mess
            Me.minRange = minR
            Me.maxRange = maxR
            Me.stepValue = iStep
            Me.curPosition = Me.minRange

            Me.DescriptionLabel.Text = desc
            Me.ProgressLabel.Text = mess
            Me.ProgressBar.Minimum = minR
            Me.ProgressBar.Maximum = maxR
            Me.ProgressBar.Step = iStep
            Me.ProgressBar.Value = Me.minRange
            Me.Refresh()
            ' DoEvents lets the new labels paint and lets queued clicks such as Cancel run before
            ' control returns to the caller.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' newValue must lie within the range set by the last initStep. Otherwise setting
    ''' ProgressBar.Value throws, and the swallowed exception leaves the bar unchanged while
    ''' curPosition and the labels are already updated.
    ''' </summary>
    Sub updateProgress(Optional ByVal desc As String = "", Optional ByVal mess As String = "", Optional ByVal newValue As Integer = 0)

        Try
            Me.curPosition = newValue
            If desc <> String.Empty Then Me.DescriptionLabel.Text = desc
            If mess <> String.Empty Then
                Me.ProgressLabel.Text = mess
            Else
                If Me.progressMessage = String.Empty Then
                    Me.ProgressLabel.Text = Me.curPosition.ToString & ResourceLoader.ane(64918) & Me.maxRange.ToString & ResourceLoader.ane(200272)
                Else
                    Me.ProgressLabel.Text = Me.progressMessage
                End If
            End If
            Me.ProgressBar.Value = Me.curPosition
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Try
            Me.cancelPressed = True
            Me.curPosition = 0
            Me.DescriptionLabel.Text = ResourceLoader.ane(200295)
            Me.ProgressLabel.Text = String.Empty
            Me.ProgressBar.Value = 0
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
