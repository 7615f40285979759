Partial Class frmViewOutput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tbOutput As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblCompleted As System.Windows.Forms.Label
    Friend WithEvents btnWordPad As System.Windows.Forms.Button
    Friend WithEvents btnXL As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmViewOutput))
        Me.tbOutput = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblCompleted = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnXL = New System.Windows.Forms.Button()
        Me.btnWordPad = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'tbOutput
        '
        Me.tbOutput.Anchor = (CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.tbOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbOutput.Location = New System.Drawing.Point(8, 37)
        Me.tbOutput.Multiline = True
        Me.tbOutput.Name = "tbOutput"
        Me.tbOutput.ReadOnly = True
        Me.tbOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbOutput.Size = New System.Drawing.Size(361, 309)
        Me.tbOutput.TabIndex = 0
        Me.tbOutput.TabStop = False
        Me.tbOutput.Text = ""
        Me.tbOutput.WordWrap = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(256, 352)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(112, 26)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'lblCompleted
        '
        Me.lblCompleted.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.lblCompleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompleted.Location = New System.Drawing.Point(9, 3)
        Me.lblCompleted.Name = "lblCompleted"
        Me.lblCompleted.Size = New System.Drawing.Size(359, 31)
        Me.lblCompleted.TabIndex = 3
        Me.lblCompleted.Text = "Conversion Successful!  (Contents have been copied to the clipboard.)"
        Me.lblCompleted.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        '
        'btnXL
        '
        Me.btnXL.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
        Me.btnXL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnXL.Image = CType(resources.GetObject("btnXL.Image"), System.Drawing.Image)
        Me.btnXL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXL.Location = New System.Drawing.Point(8, 352)
        Me.btnXL.Name = "btnXL"
        Me.btnXL.Size = New System.Drawing.Size(113, 26)
        Me.btnXL.TabIndex = 2
        Me.btnXL.Text = "    Copy To Excel"
        '
        'btnWordPad
        '
        Me.btnWordPad.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnWordPad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWordPad.Image = CType(resources.GetObject("btnWordPad.Image"), System.Drawing.Image)
        Me.btnWordPad.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnWordPad.Location = New System.Drawing.Point(132, 352)
        Me.btnWordPad.Name = "btnWordPad"
        Me.btnWordPad.Size = New System.Drawing.Size(112, 26)
        Me.btnWordPad.TabIndex = 3
        Me.btnWordPad.Text = "   Open Editor"
        '
        'frmViewOutput
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(376, 381)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnWordPad)
        Me.Controls.Add(Me.btnXL)
        Me.Controls.Add(Me.lblCompleted)
        Me.Controls.Add(Me.tbOutput)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewOutput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Output"
        Me.ResumeLayout(False)

    End Sub

End Class
