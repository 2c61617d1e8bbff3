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
Imports System.Collections.Generic
Imports App


Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETGWCommand
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RunButton = New System.Windows.Forms.Button()
        Me.EtgwPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'RunButton
        '
        Me.RunButton.AutoSize = True
        Me.RunButton.BackgroundImage = ImageResources.etgw_command3
        Me.RunButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RunButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.RunButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RunButton.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunButton.ForeColor = System.Drawing.SystemColors.Control
        Me.RunButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RunButton.Location = New System.Drawing.Point(23, 20)
        Me.RunButton.Margin = New System.Windows.Forms.Padding(0)
        Me.RunButton.MaximumSize = New System.Drawing.Size(50, 24)
        Me.RunButton.Name = ResourceLoader.ane(135754)
        Me.RunButton.Size = New System.Drawing.Size(46, 24)
        Me.RunButton.TabIndex = 0
        Me.RunButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'EtgwPanel
        '
        Me.EtgwPanel.BackgroundImage = ImageResources.etgw_command3
        Me.EtgwPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.EtgwPanel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.EtgwPanel.Location = New System.Drawing.Point(107, 47)
        Me.EtgwPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.EtgwPanel.Name = ResourceLoader.ane(135775)
        Me.EtgwPanel.Size = New System.Drawing.Size(46, 22)
        Me.EtgwPanel.TabIndex = 1
        '
        'frmETGWCommand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(232, 92)
        Me.ControlBox = False
        Me.Controls.Add(Me.EtgwPanel)
        Me.Controls.Add(Me.RunButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceLoader.ane(135790)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = ResourceLoader.ane(135819)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents EtgwPanel As System.Windows.Forms.Panel

End Class
End Namespace
