<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowDesignerControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            UnloadWorkflow()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Do not modify with the Code Editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.workflowViewSplitter = New System.Windows.Forms.SplitContainer()
        Me.propertyGridSplitter = New System.Windows.Forms.SplitContainer()
        Me.propertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.workflowViewSplitter.Panel2.SuspendLayout()
        Me.workflowViewSplitter.SuspendLayout()
        Me.propertyGridSplitter.Panel2.SuspendLayout()
        Me.propertyGridSplitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'workflowViewSplitter
        '
        Me.workflowViewSplitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.workflowViewSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.workflowViewSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.workflowViewSplitter.Location = New System.Drawing.Point(0, 0)
        Me.workflowViewSplitter.Name = "workflowViewSplitter"
        '
        'workflowViewSplitter.Panel2
        '
        Me.workflowViewSplitter.Panel2.Controls.Add(Me.propertyGridSplitter)
        Me.workflowViewSplitter.Size = New System.Drawing.Size(519, 393)
        Me.workflowViewSplitter.SplitterDistance = 244
        Me.workflowViewSplitter.TabIndex = 0
        '
        'propertyGridSplitter
        '
        Me.propertyGridSplitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.propertyGridSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propertyGridSplitter.Location = New System.Drawing.Point(0, 0)
        Me.propertyGridSplitter.Name = "propertyGridSplitter"
        Me.propertyGridSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'propertyGridSplitter.Panel2
        '
        Me.propertyGridSplitter.Panel2.Controls.Add(Me.propertyGrid)
        Me.propertyGridSplitter.Size = New System.Drawing.Size(271, 393)
        Me.propertyGridSplitter.SplitterDistance = 200
        Me.propertyGridSplitter.TabIndex = 0
        '
        'propertyGrid
        '
        Me.propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.propertyGrid.Name = "propertyGrid"
        Me.propertyGrid.Size = New System.Drawing.Size(269, 187)
        Me.propertyGrid.TabIndex = 0
        '
        'WorkflowDesignerControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.workflowViewSplitter)
        MyBase.Name = "WorkflowDesignerControl"
        Me.Size = New System.Drawing.Size(519, 393)
        Me.workflowViewSplitter.Panel2.ResumeLayout(False)
        Me.workflowViewSplitter.ResumeLayout(False)
        Me.propertyGridSplitter.Panel2.ResumeLayout(False)
        Me.propertyGridSplitter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents workflowViewSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents propertyGridSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents propertyGrid As System.Windows.Forms.PropertyGrid

End Class
