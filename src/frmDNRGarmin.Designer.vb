<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDNRGarmin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbHI As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbElevationAdjustment As System.Windows.Forms.GroupBox
    Friend WithEvents cbDivide As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbHIFlag As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDNRGarmin))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gbHI = New System.Windows.Forms.GroupBox()
        Me.tbHIFlag = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbElevationAdjustment = New System.Windows.Forms.GroupBox()
        Me.cbDivide = New System.Windows.Forms.ComboBox()
        Me.gbHI.SuspendLayout()
        Me.gbElevationAdjustment.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(30, 142)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(142, 142)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'gbHI
        '
        Me.gbHI.Controls.Add(Me.tbHIFlag)
        Me.gbHI.Controls.Add(Me.Label2)
        Me.gbHI.Location = New System.Drawing.Point(8, 8)
        Me.gbHI.Name = "gbHI"
        Me.gbHI.Size = New System.Drawing.Size(240, 64)
        Me.gbHI.TabIndex = 5
        Me.gbHI.TabStop = False
        Me.gbHI.Text = "HI Flag"
        '
        'tbHIFlag
        '
        Me.tbHIFlag.Location = New System.Drawing.Point(144, 26)
        Me.tbHIFlag.Name = "tbHIFlag"
        Me.tbHIFlag.Size = New System.Drawing.Size(80, 20)
        Me.tbHIFlag.TabIndex = 7
        Me.tbHIFlag.Text = "HI"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 32)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Valid HI Flag:                  (In Comment Field)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Divide the Elevation Field by:"
        '
        'gbElevationAdjustment
        '
        Me.gbElevationAdjustment.Controls.Add(Me.cbDivide)
        Me.gbElevationAdjustment.Controls.Add(Me.Label1)
        Me.gbElevationAdjustment.Location = New System.Drawing.Point(8, 79)
        Me.gbElevationAdjustment.Name = "gbElevationAdjustment"
        Me.gbElevationAdjustment.Size = New System.Drawing.Size(240, 50)
        Me.gbElevationAdjustment.TabIndex = 6
        Me.gbElevationAdjustment.TabStop = False
        Me.gbElevationAdjustment.Text = "Elevation Field Adjustment"
        '
        'cbDivide
        '
        Me.cbDivide.Location = New System.Drawing.Point(168, 18)
        Me.cbDivide.Name = "cbDivide"
        Me.cbDivide.Size = New System.Drawing.Size(56, 21)
        Me.cbDivide.TabIndex = 5
        Me.cbDivide.Text = "1000"
        '
        'frmDNRGarmin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(258, 175)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbHI)
        Me.Controls.Add(Me.gbElevationAdjustment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDNRGarmin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DNR Garmin Adjustments"
        Me.gbHI.ResumeLayout(False)
        Me.gbElevationAdjustment.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
