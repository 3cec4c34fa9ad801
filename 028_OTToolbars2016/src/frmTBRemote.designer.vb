Partial Class frmTBRemote
    Inherits frmTBBase

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdRealMode As System.Windows.Forms.Button
    Friend WithEvents cmdViewFL As System.Windows.Forms.Button
    Friend WithEvents cmdPortfolio As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdShort As System.Windows.Forms.Button
    Friend WithEvents cmdLong As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTBRemote))
        Me.cmdRealMode = New System.Windows.Forms.Button()
        Me.cmdViewFL = New System.Windows.Forms.Button()
        Me.cmdPortfolio = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdShort = New System.Windows.Forms.Button()
        Me.cmdLong = New System.Windows.Forms.Button()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.opt12 = New System.Windows.Forms.RadioButton()
        Me.opt9 = New System.Windows.Forms.RadioButton()
        Me.opt6 = New System.Windows.Forms.RadioButton()
        Me.opt3 = New System.Windows.Forms.RadioButton()
        Me.ImageListRT = New System.Windows.Forms.ImageList(Me.components)
        Me.lblHandle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdRealMode
        '
        Me.cmdRealMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRealMode.Location = New System.Drawing.Point(8, 80)
        Me.cmdRealMode.Name = "cmdRealMode"
        Me.cmdRealMode.Size = New System.Drawing.Size(24, 24)
        Me.cmdRealMode.TabIndex = 0
        Me.cmdRealMode.Text = "R"
        '
        'cmdViewFL
        '
        Me.cmdViewFL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewFL.Location = New System.Drawing.Point(32, 80)
        Me.cmdViewFL.Name = "cmdViewFL"
        Me.cmdViewFL.Size = New System.Drawing.Size(24, 24)
        Me.cmdViewFL.TabIndex = 3
        Me.cmdViewFL.Text = "F"
        '
        'cmdPortfolio
        '
        Me.cmdPortfolio.Image = CType(resources.GetObject("cmdPortfolio.Image"), System.Drawing.Image)
        Me.cmdPortfolio.Location = New System.Drawing.Point(248, 80)
        Me.cmdPortfolio.Name = "cmdPortfolio"
        Me.cmdPortfolio.Size = New System.Drawing.Size(24, 24)
        Me.cmdPortfolio.TabIndex = 13
        '
        'cmdExit
        '
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Location = New System.Drawing.Point(224, 80)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(24, 24)
        Me.cmdExit.TabIndex = 12
        '
        'cmdShort
        '
        Me.cmdShort.Image = CType(resources.GetObject("cmdShort.Image"), System.Drawing.Image)
        Me.cmdShort.Location = New System.Drawing.Point(200, 80)
        Me.cmdShort.Name = "cmdShort"
        Me.cmdShort.Size = New System.Drawing.Size(24, 24)
        Me.cmdShort.TabIndex = 11
        '
        'cmdLong
        '
        Me.cmdLong.Image = CType(resources.GetObject("cmdLong.Image"), System.Drawing.Image)
        Me.cmdLong.Location = New System.Drawing.Point(176, 80)
        Me.cmdLong.Name = "cmdLong"
        Me.cmdLong.Size = New System.Drawing.Size(24, 24)
        Me.cmdLong.TabIndex = 10
        '
        'optAll
        '
        Me.optAll.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAll.Location = New System.Drawing.Point(152, 80)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(26, 24)
        Me.optAll.TabIndex = 18
        Me.optAll.Tag = "Display All Data"
        Me.optAll.Text = "All"
        Me.optAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt12
        '
        Me.opt12.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt12.Location = New System.Drawing.Point(128, 80)
        Me.opt12.Name = "opt12"
        Me.opt12.Size = New System.Drawing.Size(24, 24)
        Me.opt12.TabIndex = 17
        Me.opt12.Tag = "Display 12 Months"
        Me.opt12.Text = "12"
        Me.opt12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt9
        '
        Me.opt9.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt9.Location = New System.Drawing.Point(104, 80)
        Me.opt9.Name = "opt9"
        Me.opt9.Size = New System.Drawing.Size(26, 24)
        Me.opt9.TabIndex = 16
        Me.opt9.Tag = "Display 9 Months"
        Me.opt9.Text = "9"
        Me.opt9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt6
        '
        Me.opt6.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt6.Location = New System.Drawing.Point(80, 80)
        Me.opt6.Name = "opt6"
        Me.opt6.Size = New System.Drawing.Size(24, 24)
        Me.opt6.TabIndex = 15
        Me.opt6.Tag = "Display 6 Months"
        Me.opt6.Text = "6"
        Me.opt6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'opt3
        '
        Me.opt3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opt3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt3.Location = New System.Drawing.Point(56, 80)
        Me.opt3.Name = "opt3"
        Me.opt3.Size = New System.Drawing.Size(26, 24)
        Me.opt3.TabIndex = 14
        Me.opt3.Tag = "Display 3 Months"
        Me.opt3.Text = "3"
        Me.opt3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageListRT
        '
        Me.ImageListRT.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListRT.ImageSize = New System.Drawing.Size(19, 11)
        Me.ImageListRT.ImageStream = CType(resources.GetObject("ImageListRT.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListRT.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblHandle
        '
        Me.lblHandle.Image = CType(resources.GetObject("lblHandle.Image"), System.Drawing.Image)
        Me.lblHandle.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblHandle.Location = New System.Drawing.Point(-2, -2)
        Me.lblHandle.Name = "lblHandle"
        Me.lblHandle.Size = New System.Drawing.Size(16, 56)
        Me.lblHandle.TabIndex = 20
        '
        'frmTBRemote
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 136)
        Me.Controls.Add(Me.lblHandle)
        Me.Controls.Add(Me.optAll)
        Me.Controls.Add(Me.opt12)
        Me.Controls.Add(Me.opt9)
        Me.Controls.Add(Me.opt6)
        Me.Controls.Add(Me.opt3)
        Me.Controls.Add(Me.cmdPortfolio)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdShort)
        Me.Controls.Add(Me.cmdLong)
        Me.Controls.Add(Me.cmdViewFL)
        Me.Controls.Add(Me.cmdRealMode)
        Me.Name = "frmTBRemote"
        Me.Text = "frmTBRemote"
        Me.Controls.SetChildIndex(Me.cmdRealMode, 0)
        Me.Controls.SetChildIndex(Me.cmdViewFL, 0)
        Me.Controls.SetChildIndex(Me.cmdLong, 0)
        Me.Controls.SetChildIndex(Me.cmdShort, 0)
        Me.Controls.SetChildIndex(Me.cmdExit, 0)
        Me.Controls.SetChildIndex(Me.cmdPortfolio, 0)
        Me.Controls.SetChildIndex(Me.opt3, 0)
        Me.Controls.SetChildIndex(Me.opt6, 0)
        Me.Controls.SetChildIndex(Me.opt9, 0)
        Me.Controls.SetChildIndex(Me.opt12, 0)
        Me.Controls.SetChildIndex(Me.optAll, 0)
        Me.Controls.SetChildIndex(Me.lblHandle, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    Friend WithEvents opt12 As System.Windows.Forms.RadioButton
    Friend WithEvents opt9 As System.Windows.Forms.RadioButton
    Friend WithEvents opt6 As System.Windows.Forms.RadioButton
    Friend WithEvents opt3 As System.Windows.Forms.RadioButton
    Friend WithEvents ImageListRT As System.Windows.Forms.ImageList
    Friend WithEvents lblHandle As System.Windows.Forms.Label
End Class
