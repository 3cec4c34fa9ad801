Partial Class frmTBChartMonths
    Inherits OTToolbars2016.frmTBBase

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents opt3 As System.Windows.Forms.RadioButton
    Friend WithEvents opt6 As System.Windows.Forms.RadioButton
    Friend WithEvents opt9 As System.Windows.Forms.RadioButton
    Friend WithEvents opt12 As System.Windows.Forms.RadioButton
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label
        Me.opt3 = New System.Windows.Forms.RadioButton
        Me.opt6 = New System.Windows.Forms.RadioButton
        Me.opt9 = New System.Windows.Forms.RadioButton
        Me.opt12 = New System.Windows.Forms.RadioButton
        Me.optAll = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(8, 80)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(84, 32)
        Me.lblDescription.TabIndex = 7
        Me.lblDescription.Text = "Chart Periods"
        '
        'opt3
        '
        Me.opt3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt3.Location = New System.Drawing.Point(8, 44)
        Me.opt3.Name = "opt3"
        Me.opt3.Size = New System.Drawing.Size(28, 28)
        Me.opt3.TabIndex = 8
        Me.opt3.Tag = "Display 3 Months"
        Me.opt3.Text = "3"
        Me.opt3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt6
        '
        Me.opt6.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt6.Location = New System.Drawing.Point(44, 44)
        Me.opt6.Name = "opt6"
        Me.opt6.Size = New System.Drawing.Size(28, 28)
        Me.opt6.TabIndex = 9
        Me.opt6.Tag = "Display 6 Months"
        Me.opt6.Text = "6"
        Me.opt6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt9
        '
        Me.opt9.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt9.Location = New System.Drawing.Point(80, 44)
        Me.opt9.Name = "opt9"
        Me.opt9.Size = New System.Drawing.Size(28, 28)
        Me.opt9.TabIndex = 10
        Me.opt9.Tag = "Display 9 Months"
        Me.opt9.Text = "9"
        Me.opt9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt12
        '
        Me.opt12.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt12.Location = New System.Drawing.Point(116, 44)
        Me.opt12.Name = "opt12"
        Me.opt12.Size = New System.Drawing.Size(28, 28)
        Me.opt12.TabIndex = 11
        Me.opt12.Tag = "Display 12 Months"
        Me.opt12.Text = "12"
        Me.opt12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optAll
        '
        Me.optAll.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAll.Location = New System.Drawing.Point(152, 44)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(28, 28)
        Me.optAll.TabIndex = 12
        Me.optAll.Tag = "Display All Data"
        Me.optAll.Text = "All"
        Me.optAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmTBChartMonths
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.ClientSize = New System.Drawing.Size(292, 120)
        Me.Controls.Add(Me.optAll)
        Me.Controls.Add(Me.opt12)
        Me.Controls.Add(Me.opt9)
        Me.Controls.Add(Me.opt6)
        Me.Controls.Add(Me.opt3)
        Me.Controls.Add(Me.lblDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmTBChartMonths"
        Me.Text = "frmTBChartMonths"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.opt3, 0)
        Me.Controls.SetChildIndex(Me.opt6, 0)
        Me.Controls.SetChildIndex(Me.opt9, 0)
        Me.Controls.SetChildIndex(Me.opt12, 0)
        Me.Controls.SetChildIndex(Me.optAll, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
