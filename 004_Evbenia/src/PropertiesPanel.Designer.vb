Partial Class PropertiesPanel

#Region " Windows Form Designer generated code "
    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents grdProperties As System.Windows.Forms.PropertyGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdProperties = New System.Windows.Forms.PropertyGrid
        Me.SuspendLayout()
        '
        'grdProperties
        '
        Me.grdProperties.CommandsVisibleIfAvailable = True
        Me.grdProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdProperties.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdProperties.HelpBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.grdProperties.HelpForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdProperties.LargeButtons = False
        Me.grdProperties.LineColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.grdProperties.Location = New System.Drawing.Point(0, 0)
        Me.grdProperties.Name = "grdProperties"
        Me.grdProperties.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.grdProperties.Size = New System.Drawing.Size(240, 416)
        Me.grdProperties.TabIndex = 0
        Me.grdProperties.Text = "PropertyGrid1"
        Me.grdProperties.ToolbarVisible = False
        Me.grdProperties.ViewBackColor = System.Drawing.Color.WhiteSmoke
        Me.grdProperties.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'PropertiesPanel
        '
        Me.Controls.Add(Me.grdProperties)
        Me.Name = "PropertiesPanel"
        Me.Size = New System.Drawing.Size(240, 416)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
