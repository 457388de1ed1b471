Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dgRegions As System.Windows.Forms.DataGrid
    Friend WithEvents btnApply As System.Windows.Forms.Button

    'This call is required by the Windows Form Designer.
    Private Sub InitializeComponent()
        Me.dgRegions = New System.Windows.Forms.DataGrid()
        Me.btnApply = New System.Windows.Forms.Button()
        CType(Me.dgRegions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgRegions
        '
        Me.dgRegions.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.dgRegions.BackColor = System.Drawing.Color.DarkGray
        Me.dgRegions.CaptionBackColor = System.Drawing.Color.White
        Me.dgRegions.CaptionFont = New System.Drawing.Font("Verdana", 10.0!)
        Me.dgRegions.CaptionForeColor = System.Drawing.Color.Navy
        Me.dgRegions.CaptionText = "Regions"
        Me.dgRegions.DataMember = ""
        Me.dgRegions.ForeColor = System.Drawing.Color.Black
        Me.dgRegions.GridLineColor = System.Drawing.Color.Black
        Me.dgRegions.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.dgRegions.HeaderBackColor = System.Drawing.Color.Silver
        Me.dgRegions.HeaderForeColor = System.Drawing.Color.Black
        Me.dgRegions.LinkColor = System.Drawing.Color.Navy
        Me.dgRegions.Location = New System.Drawing.Point(0, 0)
        Me.dgRegions.Name = "dgRegions"
        Me.dgRegions.ParentRowsBackColor = System.Drawing.Color.White
        Me.dgRegions.ParentRowsForeColor = System.Drawing.Color.Black
        Me.dgRegions.SelectionBackColor = System.Drawing.Color.Navy
        Me.dgRegions.SelectionForeColor = System.Drawing.Color.White
        Me.dgRegions.Size = New System.Drawing.Size(296, 272)
        Me.dgRegions.TabIndex = 0
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(0, 280)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(288, 23)
        Me.btnApply.TabIndex = 1
        Me.btnApply.Text = "Apply Changes"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 309)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.dgRegions)
        Me.Name = "frmMain"
        Me.Text = "DataGrid Example"
        CType(Me.dgRegions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
