Imports ExCB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.Excb1 = New ExCB.ExCB
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(377, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(278, 22)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "FIFA World Player of the Year"
        '
        'Excb1
        '
        Me.Excb1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Excb1.Colors.HeadBackColor = System.Drawing.Color.Bisque
        Me.Excb1.Colors.HeadForeColor = System.Drawing.Color.Firebrick
        Me.Excb1.Colors.ListBackColor = System.Drawing.SystemColors.Window
        Me.Excb1.Colors.ListForeColor = System.Drawing.SystemColors.WindowText
        Me.Excb1.Colors.TBoxBackColor = System.Drawing.Color.AliceBlue
        Me.Excb1.Colors.TBoxForeColor = System.Drawing.Color.MediumBlue
        Me.Excb1.CounterLoc = ExCB.ExCB._CounterLoc.BottomRight
        Me.Excb1.DisplayColumn = 3
        Me.Excb1.Filterable = True
        Me.Excb1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Excb1.GridLines = True
        Me.Excb1.Location = New System.Drawing.Point(2, 4)
        Me.Excb1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Excb1.MaxRowsDisp = 3
        Me.Excb1.MinimumWidth = 150
        Me.Excb1.Name = "Excb1"
        Me.Excb1.Read_Only = False
        Me.Excb1.Reordable = True
        Me.Excb1.Resizable = True
        Me.Excb1.SelectedIndex = -1
        Me.Excb1.Size = New System.Drawing.Size(150, 39)
        Me.Excb1.Sizes.Image_Height = 13
        Me.Excb1.Sizes.Image_Width = 13
        Me.Excb1.Sizes.ListHeader_Height = 40
        Me.Excb1.Sizes.ListRow_Height = 16
        Me.Excb1.Sizes.YesNo_Height = 13
        Me.Excb1.Sortable = True
        Me.Excb1.TabIndex = 30
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 538)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Excb1)
        Me.Name = "Form2"
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Excb1 As ExCB.ExCB
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
