<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPanService
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPanService))
        Me.EventControl1 = New AxIntergraph.GeoMedia.GMEventControlLib.AxEventControl()
        CType(Me.EventControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EventControl1
        '
        Me.EventControl1.Enabled = True
        Me.EventControl1.Location = New System.Drawing.Point(12, 12)
        Me.EventControl1.Name = "EventControl1"
        Me.EventControl1.OcxState = CType(resources.GetObject("EventControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EventControl1.Size = New System.Drawing.Size(28, 28)
        Me.EventControl1.TabIndex = 3
        '
        'frmPanService
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(178, 71)
        Me.Controls.Add(Me.EventControl1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(158, 422)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPanService"
        Me.Text = "Panning with Alt-Key"
        CType(Me.EventControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EventControl1 As AxIntergraph.GeoMedia.GMEventControlLib.AxEventControl
End Class
