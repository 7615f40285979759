' Collects input and output file settings (path, format, XY and elevation units, precision,
' delimiter, header row) and hands the conversion to subConvertFile. On load it reads saved
' settings with subGetRegistry and works out where the format and units text files live, creating
' either file if it is missing. It then fills the combo boxes and finally restores the last
' selections. The shared flags bFormLoaded and bTerminateRun steer the load sequence. Selection
' handlers move focus through a fixed chain, and the delimiter box is enabled only when the output
' format text lacks "_FW:". Exit saves the settings before the application ends.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.IO
Imports System.Security

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ofdInputFile = New System.Windows.Forms.OpenFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuConvertFile = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuTools = New System.Windows.Forms.MenuItem()
        Me.mnuDNRGarmin = New System.Windows.Forms.MenuItem()
        Me.mnuApplyAdjustments = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuF1 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ofdOutputFile = New System.Windows.Forms.OpenFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.gbInputFile = New System.Windows.Forms.GroupBox()
        Me.gbElevUnitsInputFile = New System.Windows.Forms.GroupBox()
        Me.cbElevUnitsInputFile = New System.Windows.Forms.ComboBox()
        Me.gbXYUnitsInputFile = New System.Windows.Forms.GroupBox()
        Me.cbXYUnitsInputFile = New System.Windows.Forms.ComboBox()
        Me.cbFileFormatInputFile = New System.Windows.Forms.ComboBox()
        Me.tbInputFile = New System.Windows.Forms.TextBox()
        Me.btnInputFile = New System.Windows.Forms.Button()
        Me.cbHeaderRowInputFile = New System.Windows.Forms.CheckBox()
        Me.gbOutputFile = New System.Windows.Forms.GroupBox()
        Me.gbElevUnitsOutputFile = New System.Windows.Forms.GroupBox()
        Me.cbElevPrecision = New System.Windows.Forms.ComboBox()
        Me.cbElevUnitsOutputFile = New System.Windows.Forms.ComboBox()
        Me.gbXYUnitsOutputFile = New System.Windows.Forms.GroupBox()
        Me.cbXYPrecision = New System.Windows.Forms.ComboBox()
        Me.cbXYUnitsOutputFile = New System.Windows.Forms.ComboBox()
        Me.gbDelimiter = New System.Windows.Forms.GroupBox()
        Me.cbDelimiter = New System.Windows.Forms.ComboBox()
        Me.cbHeaderRowOutputFile = New System.Windows.Forms.CheckBox()
        Me.cbFileFormatOutputFile = New System.Windows.Forms.ComboBox()
        Me.btnOutputFile = New System.Windows.Forms.Button()
        Me.tbOutputFile = New System.Windows.Forms.TextBox()
        Me.btnConvertFile = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.gbInputFile.SuspendLayout()
        Me.gbElevUnitsInputFile.SuspendLayout()
        Me.gbXYUnitsInputFile.SuspendLayout()
        Me.gbOutputFile.SuspendLayout()
        Me.gbElevUnitsOutputFile.SuspendLayout()
        Me.gbXYUnitsOutputFile.SuspendLayout()
        Me.gbDelimiter.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConvertFile, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuConvertFile
        '
        Me.mnuConvertFile.Index = 0
        Me.mnuConvertFile.Text = "&Convert File"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 1
        Me.mnuExit.Text = "&Exit"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 1
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDNRGarmin, Me.mnuApplyAdjustments})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuDNRGarmin
        '
        Me.mnuDNRGarmin.Index = 0
        Me.mnuDNRGarmin.Text = "&DNR Garmin Adjustments ..."
        '
        'mnuApplyAdjustments
        '
        Me.mnuApplyAdjustments.Index = 1
        Me.mnuApplyAdjustments.Text = "&Apply DNR Garmin Adjustments"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuF1, Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuF1
        '
        Me.mnuF1.Index = 0
        Me.mnuF1.Text = "&F1 Help ..."
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 1
        Me.mnuAbout.Text = "&About..."
        '
        'gbInputFile
        '
        Me.gbInputFile.Controls.Add(Me.gbElevUnitsInputFile)
        Me.gbInputFile.Controls.Add(Me.gbXYUnitsInputFile)
        Me.gbInputFile.Controls.Add(Me.cbFileFormatInputFile)
        Me.gbInputFile.Controls.Add(Me.tbInputFile)
        Me.gbInputFile.Controls.Add(Me.btnInputFile)
        Me.gbInputFile.Controls.Add(Me.cbHeaderRowInputFile)
        Me.gbInputFile.Location = New System.Drawing.Point(8, 5)
        Me.gbInputFile.Name = "gbInputFile"
        Me.gbInputFile.Size = New System.Drawing.Size(369, 139)
        Me.gbInputFile.TabIndex = 100
        Me.gbInputFile.TabStop = False
        Me.gbInputFile.Text = "Input File"
        '
        'gbElevUnitsInputFile
        '
        Me.gbElevUnitsInputFile.Controls.Add(Me.cbElevUnitsInputFile)
        Me.gbElevUnitsInputFile.Location = New System.Drawing.Point(230, 81)
        Me.gbElevUnitsInputFile.Name = "gbElevUnitsInputFile"
        Me.gbElevUnitsInputFile.Size = New System.Drawing.Size(131, 48)
        Me.gbElevUnitsInputFile.TabIndex = 105
        Me.gbElevUnitsInputFile.TabStop = False
        Me.gbElevUnitsInputFile.Text = "Elev. Units"
        '
        'cbElevUnitsInputFile
        '
        Me.cbElevUnitsInputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbElevUnitsInputFile.Location = New System.Drawing.Point(8, 18)
        Me.cbElevUnitsInputFile.Name = "cbElevUnitsInputFile"
        Me.cbElevUnitsInputFile.Size = New System.Drawing.Size(115, 21)
        Me.cbElevUnitsInputFile.TabIndex = 105
        '
        'gbXYUnitsInputFile
        '
        Me.gbXYUnitsInputFile.Controls.Add(Me.cbXYUnitsInputFile)
        Me.gbXYUnitsInputFile.Location = New System.Drawing.Point(93, 81)
        Me.gbXYUnitsInputFile.Name = "gbXYUnitsInputFile"
        Me.gbXYUnitsInputFile.Size = New System.Drawing.Size(131, 48)
        Me.gbXYUnitsInputFile.TabIndex = 104
        Me.gbXYUnitsInputFile.TabStop = False
        Me.gbXYUnitsInputFile.Text = "XY Units"
        '
        'cbXYUnitsInputFile
        '
        Me.cbXYUnitsInputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbXYUnitsInputFile.Location = New System.Drawing.Point(10, 18)
        Me.cbXYUnitsInputFile.Name = "cbXYUnitsInputFile"
        Me.cbXYUnitsInputFile.Size = New System.Drawing.Size(115, 21)
        Me.cbXYUnitsInputFile.TabIndex = 104
        '
        'cbFileFormatInputFile
        '
        Me.cbFileFormatInputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFileFormatInputFile.Location = New System.Drawing.Point(11, 52)
        Me.cbFileFormatInputFile.Name = "cbFileFormatInputFile"
        Me.cbFileFormatInputFile.Size = New System.Drawing.Size(352, 21)
        Me.cbFileFormatInputFile.TabIndex = 102
        '
        'tbInputFile
        '
        Me.tbInputFile.Location = New System.Drawing.Point(11, 20)
        Me.tbInputFile.Name = "tbInputFile"
        Me.tbInputFile.Size = New System.Drawing.Size(313, 20)
        Me.tbInputFile.TabIndex = 100
        Me.tbInputFile.Text = "File.txt"
        '
        'btnInputFile
        '
        Me.btnInputFile.Image = CType(resources.GetObject("btnInputFile.Image"), System.Drawing.Image)
        Me.btnInputFile.Location = New System.Drawing.Point(332, 19)
        Me.btnInputFile.Name = "btnInputFile"
        Me.btnInputFile.Size = New System.Drawing.Size(30, 25)
        Me.btnInputFile.TabIndex = 101
        '
        'cbHeaderRowInputFile
        '
        Me.cbHeaderRowInputFile.Location = New System.Drawing.Point(10, 90)
        Me.cbHeaderRowInputFile.Name = "cbHeaderRowInputFile"
        Me.cbHeaderRowInputFile.TabIndex = 103
        Me.cbHeaderRowInputFile.Text = "Header Row"
        '
        'gbOutputFile
        '
        Me.gbOutputFile.Controls.Add(Me.gbElevUnitsOutputFile)
        Me.gbOutputFile.Controls.Add(Me.gbXYUnitsOutputFile)
        Me.gbOutputFile.Controls.Add(Me.gbDelimiter)
        Me.gbOutputFile.Controls.Add(Me.cbHeaderRowOutputFile)
        Me.gbOutputFile.Controls.Add(Me.cbFileFormatOutputFile)
        Me.gbOutputFile.Controls.Add(Me.btnOutputFile)
        Me.gbOutputFile.Controls.Add(Me.tbOutputFile)
        Me.gbOutputFile.Location = New System.Drawing.Point(8, 149)
        Me.gbOutputFile.Name = "gbOutputFile"
        Me.gbOutputFile.Size = New System.Drawing.Size(369, 167)
        Me.gbOutputFile.TabIndex = 106
        Me.gbOutputFile.TabStop = False
        Me.gbOutputFile.Text = "Output File"
        '
        'gbElevUnitsOutputFile
        '
        Me.gbElevUnitsOutputFile.Controls.Add(Me.cbElevPrecision)
        Me.gbElevUnitsOutputFile.Controls.Add(Me.cbElevUnitsOutputFile)
        Me.gbElevUnitsOutputFile.Location = New System.Drawing.Point(232, 81)
        Me.gbElevUnitsOutputFile.Name = "gbElevUnitsOutputFile"
        Me.gbElevUnitsOutputFile.Size = New System.Drawing.Size(129, 78)
        Me.gbElevUnitsOutputFile.TabIndex = 113
        Me.gbElevUnitsOutputFile.TabStop = False
        Me.gbElevUnitsOutputFile.Text = "Elev Units & Precision"
        '
        'cbElevPrecision
        '
        Me.cbElevPrecision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbElevPrecision.Location = New System.Drawing.Point(8, 48)
        Me.cbElevPrecision.Name = "cbElevPrecision"
        Me.cbElevPrecision.Size = New System.Drawing.Size(114, 21)
        Me.cbElevPrecision.TabIndex = 114
        '
        'cbElevUnitsOutputFile
        '
        Me.cbElevUnitsOutputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbElevUnitsOutputFile.Location = New System.Drawing.Point(8, 18)
        Me.cbElevUnitsOutputFile.Name = "cbElevUnitsOutputFile"
        Me.cbElevUnitsOutputFile.Size = New System.Drawing.Size(114, 21)
        Me.cbElevUnitsOutputFile.TabIndex = 113
        '
        'gbXYUnitsOutputFile
        '
        Me.gbXYUnitsOutputFile.Controls.Add(Me.cbXYPrecision)
        Me.gbXYUnitsOutputFile.Controls.Add(Me.cbXYUnitsOutputFile)
        Me.gbXYUnitsOutputFile.Location = New System.Drawing.Point(97, 81)
        Me.gbXYUnitsOutputFile.Name = "gbXYUnitsOutputFile"
        Me.gbXYUnitsOutputFile.Size = New System.Drawing.Size(129, 78)
        Me.gbXYUnitsOutputFile.TabIndex = 111
        Me.gbXYUnitsOutputFile.TabStop = False
        Me.gbXYUnitsOutputFile.Text = "XY Units & Precision"
        '
        'cbXYPrecision
        '
        Me.cbXYPrecision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbXYPrecision.Location = New System.Drawing.Point(8, 48)
        Me.cbXYPrecision.Name = "cbXYPrecision"
        Me.cbXYPrecision.Size = New System.Drawing.Size(114, 21)
        Me.cbXYPrecision.TabIndex = 112
        '
        'cbXYUnitsOutputFile
        '
        Me.cbXYUnitsOutputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbXYUnitsOutputFile.Location = New System.Drawing.Point(8, 18)
        Me.cbXYUnitsOutputFile.Name = "cbXYUnitsOutputFile"
        Me.cbXYUnitsOutputFile.Size = New System.Drawing.Size(114, 21)
        Me.cbXYUnitsOutputFile.TabIndex = 111
        '
        'gbDelimiter
        '
        Me.gbDelimiter.Controls.Add(Me.cbDelimiter)
        Me.gbDelimiter.Location = New System.Drawing.Point(8, 111)
        Me.gbDelimiter.Name = "gbDelimiter"
        Me.gbDelimiter.Size = New System.Drawing.Size(83, 48)
        Me.gbDelimiter.TabIndex = 110
        Me.gbDelimiter.TabStop = False
        Me.gbDelimiter.Text = "Delimiter"
        '
        'cbDelimiter
        '
        Me.cbDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDelimiter.Location = New System.Drawing.Point(10, 18)
        Me.cbDelimiter.Name = "cbDelimiter"
        Me.cbDelimiter.Size = New System.Drawing.Size(65, 21)
        Me.cbDelimiter.TabIndex = 110
        '
        'cbHeaderRowOutputFile
        '
        Me.cbHeaderRowOutputFile.Location = New System.Drawing.Point(10, 85)
        Me.cbHeaderRowOutputFile.Name = "cbHeaderRowOutputFile"
        Me.cbHeaderRowOutputFile.Size = New System.Drawing.Size(90, 24)
        Me.cbHeaderRowOutputFile.TabIndex = 109
        Me.cbHeaderRowOutputFile.Text = "Header Row"
        '
        'cbFileFormatOutputFile
        '
        Me.cbFileFormatOutputFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFileFormatOutputFile.Location = New System.Drawing.Point(11, 52)
        Me.cbFileFormatOutputFile.Name = "cbFileFormatOutputFile"
        Me.cbFileFormatOutputFile.Size = New System.Drawing.Size(352, 21)
        Me.cbFileFormatOutputFile.TabIndex = 108
        '
        'btnOutputFile
        '
        Me.btnOutputFile.Image = CType(resources.GetObject("btnOutputFile.Image"), System.Drawing.Image)
        Me.btnOutputFile.Location = New System.Drawing.Point(332, 19)
        Me.btnOutputFile.Name = "btnOutputFile"
        Me.btnOutputFile.Size = New System.Drawing.Size(30, 25)
        Me.btnOutputFile.TabIndex = 107
        '
        'tbOutputFile
        '
        Me.tbOutputFile.Location = New System.Drawing.Point(11, 20)
        Me.tbOutputFile.Name = "tbOutputFile"
        Me.tbOutputFile.Size = New System.Drawing.Size(313, 20)
        Me.tbOutputFile.TabIndex = 106
        Me.tbOutputFile.Text = "File.txt"
        '
        'btnConvertFile
        '
        Me.btnConvertFile.Location = New System.Drawing.Point(12, 325)
        Me.btnConvertFile.Name = "btnConvertFile"
        Me.btnConvertFile.Size = New System.Drawing.Size(175, 23)
        Me.btnConvertFile.TabIndex = 107
        Me.btnConvertFile.Text = "Convert File"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(196, 325)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(175, 23)
        Me.btnExit.TabIndex = 108
        Me.btnExit.Text = "Exit"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 355)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnConvertFile)
        Me.Controls.Add(Me.gbOutputFile)
        Me.Controls.Add(Me.gbInputFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PELVILIA File Conversion"
        Me.gbInputFile.ResumeLayout(False)
        Me.gbElevUnitsInputFile.ResumeLayout(False)
        Me.gbXYUnitsInputFile.ResumeLayout(False)
        Me.gbOutputFile.ResumeLayout(False)
        Me.gbElevUnitsOutputFile.ResumeLayout(False)
        Me.gbXYUnitsOutputFile.ResumeLayout(False)
        Me.gbDelimiter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    '==============================================================================
    Private Sub btnConvertFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles btnConvertFile.Click, mnuConvertFile.Click

        ' The Convert button and the File > Convert File menu item both end up here, so the
        ' conversion logic sits in one place.
        subConvertFile()

    End Sub
    '==============================================================================
    Private Sub btnInputFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnInputFile.Click

        ' The handler only wires the click; the browse logic lives in subBtnInputFile_Clicked.
        subBtnInputFile_Clicked()

    End Sub
    '==============================================================================
    Private Sub btnOutputFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOutputFile.Click

        ' Same pattern as the input browse button, for the output path.
        subBtnOutputFile_Clicked()

    End Sub
    '==============================================================================
    Private Sub frmPELVILIA_Conversion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        ' bFormLoaded is True for the whole load sequence and is set back to False only at the end
        ' of the normal path; the error path leaves it True.
        bFormLoaded = True
        Help()

        ' The outer Try covers file setup and combo filling; any exception there shows the error
        ' and ends the handler before the saved selections are restored.
        Try
            ' The inner Try contains failures of subGetRegistry, so they only warn and loading
            ' continues with whatever sRegProgramFilePath then holds.
            Try

                'gets any previously saved registry settings
                subGetRegistry()

            Catch SecEx As SecurityException
                ' A SecurityException here is reported to the user as the program folder not being
                ' writable.
                Dim sMsg As String
                sMsg = "Default settings cannot be save at the program file location." & vbCr
                sMsg = sMsg & "Save 'PELVILIA File Conversion.exe' at a different drive or folder location."
                ' Shown as a warning only; the load carries on after the user presses OK.
                MessageBox.Show(sMsg, "File Location Invalid", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Catch ex As Exception
                Dim sMsg As String = "An error occured while trying to Save the program at a different location."
                ' The full exception text is what the user sees.
                MessageBox.Show(ex.ToString(), "Error 01", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' Both text files are first expected in the saved program folder.
            sFullPathFormatFileName = sRegProgramFilePath & "\PELVILIA File Formats.txt"
            sFullPathUnitsFileName = sRegProgramFilePath & "\PELVILIA File Units.txt"

            'this checks that the application has been moved and allows sharing
            'of the format and units file with a new computer user
            Dim sAppStartupPath As String = Application.StartupPath
            ' The Then branch is empty on purpose: when the startup path matches the saved path
            ' the paths above stand. Otherwise both files are looked up beside the running
            ' program. For example, saved C:\A and run from D:\B gives D:\B\PELVILIA File
            ' Formats.txt. The comparison is plain string equality, so a trailing backslash on one
            ' side counts as a move.
            If sAppStartupPath = sRegProgramFilePath Then
            Else
                sFullPathFormatFileName = sAppStartupPath & "\PELVILIA File Formats.txt"
                sFullPathUnitsFileName = sAppStartupPath & "\PELVILIA File Units.txt"

            End If

            'see if format file exist
            If File.Exists(sFullPathFormatFileName) = False Then
                ' Each create and populate step is skipped once bTerminateRun is True, whereas
                ' subSetToolTip and the delimiter check below always run.
                If bTerminateRun = False Then
                    ' The file is created only when it is absent, so an existing file is never
                    ' overwritten here.
                    subCreatePELVILIAFormatFile()

                End If

            End If

            'see if units file exist
            If File.Exists(sFullPathUnitsFileName) = False Then
                ' The units file is handled exactly like the format file, so each file is checked
                ' on its own.
                If bTerminateRun = False Then
                    subCreateUnitsFile()

                End If

            End If

            'populates all the format type
            If bTerminateRun = False Then
                ' The lists are filled inside the Try, and the subDisplayComboBoxText calls after
                ' it work on these filled lists.
                subPopulateFormatComboBoxes()

            End If

            'populates all the units type
            If bTerminateRun = False Then
                subPopulateUnitsComboBoxes()

            End If

            'populates the delimeter type
            If bTerminateRun = False Then
                subPopulateDelimeterType()

            End If

            'populates the precision boxes
            If bTerminateRun = False Then
                subPopulatePrecisionBoxes()

            End If

            'sets the tooltip statements for each control
            subSetToolTip()

            'if the output format is fixed width then
            'do not allow delimeter slection
            Dim sOutStringFormat As String
            ' This is a flag despite its name: True when the output format text contains "_FW:".
            Dim sOutFormatType As Boolean

            ' This reads the output combo as filling left it; the saved output format is applied
            ' only later by subDisplayComboBoxText.
            sOutStringFormat = cbFileFormatOutputFile.Text

            'checks if the string contains the fixed width marker
            sOutFormatType = objTextHelpers.fcnInStringB(sOutStringFormat, "_FW:")

            'to check if the string tests true
            If sOutFormatType = True Then
                'disables the delimiter combobox
                cbDelimiter.Enabled = False
            Else
                'enables the delimiter combobox
                cbDelimiter.Enabled = True
            End If

        Catch ex As Exception
            ' The error path shows the error, disposes the form and ends this thread's message
            ' loop; if that itself throws, the form is only hidden.
            MessageBox.Show(ex.ToString(), "Error 01", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Try
                Me.Dispose()

                Application.ExitThread()
            Catch ex2 As Exception
                Call Me.Hide()

            End Try
            ' This skips the restore calls below, so no saved selection is shown.
            Exit Sub

        End Try

        'loads the recent input format type displayed on the combobox
        Call subDisplayComboBoxText(cbFileFormatInputFile, sRegFileFormatInput)

        'loads the recent input xy unit type displayed on the combobox
        Call subDisplayComboBoxText(cbXYUnitsInputFile, sRegXYUnitsInput)

        'loads the recent input z unit type displayed on the combobox
        Call subDisplayComboBoxText(cbElevUnitsInputFile, sRegElevUnitsInput)

        'loads the recent output format type displayed on the combobox
        Call subDisplayComboBoxText(cbFileFormatOutputFile, sRegFileFormatOutput)

        'loads the recent output xy unit type displayed on the combobox
        Call subDisplayComboBoxText(cbXYUnitsOutputFile, sRegXYUnitsOutput)

        'loads the recent output z unit type displayed on the combobox
        Call subDisplayComboBoxText(cbElevUnitsOutputFile, sRegElevUnitsOutput)

        'loads the recent output delimiter type displayed on the combobox
        Call subDisplayComboBoxText(cbDelimiter, sRegDelimiterOutput)

        'loads the recent output xy precision type displayed on the combobox
        Call subDisplayComboBoxText(cbXYPrecision, sRegPrecisionXYOutput)

        'loads the recent output z precision type displayed on the combobox
        Call subDisplayComboBoxText(cbElevPrecision, sRegPrecisionElevOutput)

        ' This is reached only when the setup block succeeded.
        bFormLoaded = False
    End Sub
    '==============================================================================
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnExit.Click, mnuExit.Click

        'saves the last program parameter options
        subSetRegistry()

        'Exits the program
        Application.Exit()

    End Sub
    '==============================================================================
    Private Sub cbFileFormatInputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbFileFormatInputFile.SelectedIndexChanged, cbFileFormatInputFile.DropDownClosed

        ' Acts only when the list is not dropped down. Changes fired while the list is open are
        ' skipped, so defaults and focus move only on a closed selection; DropDownClosed runs it
        ' for a selection made in the open list.
        If Me.cbFileFormatInputFile.DroppedDown = False Then

            'if the output format is fixed width then
            'do not allow delimeter slection
            Dim sOutStringFormat As String
            ' Even in the input-format handler, the delimiter state follows the output format. For
            ' example, an output text containing "_FW:" disables cbDelimiter whichever input
            ' format is picked.
            Dim sOutFormatType As Boolean

            ' The value is read from the output combo, not the input one, so picking an input
            ' format re-applies the current output-driven delimiter state.
            sOutStringFormat = Me.cbFileFormatOutputFile.Text

            'checks if the string contains the fixed width marker
            sOutFormatType = objTextHelpers.fcnInStringB(sOutStringFormat, "_FW:")

            'to check if the string tests true
            If sOutFormatType = True Then
                'disables the delimiter combobox
                cbDelimiter.Enabled = False
            Else
                'enables the delimiter combobox
                cbDelimiter.Enabled = True
            End If

            ' Input defaults are applied after the delimiter state is set and before focus moves
            ' on.
            subSetDefaultFormatsInput()

            'sets the focus to the header row check box
            cbHeaderRowInputFile.Focus()

        End If

    End Sub
    '================================================================================
    Private Sub cbFileFormatOutputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbFileFormatOutputFile.SelectedIndexChanged, cbFileFormatOutputFile.DropDownClosed

        ' Both SelectedIndexChanged and DropDownClosed run this handler. A keyboard change on the
        ' closed list acts at once, while a change made while the list is open waits for
        ' DropDownClosed.
        If Me.cbFileFormatOutputFile.DroppedDown = False Then
            'if the output format is fixed width then
            'do not allow delimeter selection
            Dim sOutStringFormat As String
            ' True when the chosen output format text contains "_FW:".
            Dim sOutFormatType As Boolean

            ' The check uses the displayed text, so the marker must appear in the list entry
            ' itself.
            sOutStringFormat = Me.cbFileFormatOutputFile.Text
            'checks if the string contains the fixed width marker
            sOutFormatType = objTextHelpers.fcnInStringB(sOutStringFormat, "_FW:")

            'to check if the string tests true
            If sOutFormatType = True Then
                'disables the delimiter combobox
                cbDelimiter.Enabled = False
            Else
                'enables the delimiter combobox
                cbDelimiter.Enabled = True
            End If

            ' Output defaults are applied after the delimiter state is decided. The focus move
            ' that follows has no effect when cbDelimiter was just disabled, because a disabled
            ' control cannot take focus.
            subSetDefaultFormatsOutput()

            'sets the focus to the delimiter drop down
            cbDelimiter.Focus()

        End If

    End Sub
    '================================================================================
    Private Sub cbDelimiter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbDelimiter.SelectedIndexChanged

        ' This is part of a focus chain for keyboard entry: delimiter, XY units, elevation units,
        ' XY precision, elevation precision, then the Convert button. Each hop happens only when
        ' the list is closed.
        If Me.cbDelimiter.DroppedDown = False Then

            'sets the focus to the units drop down
            cbXYUnitsOutputFile.Focus()

        End If

    End Sub
    '================================================================================
    Private Sub cbXYUnitsInputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbXYUnitsInputFile.SelectedIndexChanged
        ' Input side of the chain: XY units, then elevation units, then the output path box.
        If Me.cbXYUnitsInputFile.DroppedDown = False Then

            'sets the focus to the units drop down
            cbElevUnitsInputFile.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub cbElevUnitsInputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbElevUnitsInputFile.SelectedIndexChanged
        ' This hands over from the input group to the output group by focusing the output path
        ' text box.
        If Me.cbElevUnitsInputFile.DroppedDown = False Then

            'sets the focus to the next control
            tbOutputFile.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub cbXYUnitsOutputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbXYUnitsOutputFile.SelectedIndexChanged
        ' Output XY units lead on to output elevation units.
        If Me.cbXYUnitsOutputFile.DroppedDown = False Then

            'sets the focus to the next control
            cbElevUnitsOutputFile.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub cbElevUnitsOutputFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbElevUnitsOutputFile.SelectedIndexChanged
        ' Elevation units lead on to XY precision, the lower box in the XY group.
        If Me.cbElevUnitsOutputFile.DroppedDown = False Then

            'sets the focus to the next control
            cbXYPrecision.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub cbXYPrecision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbXYPrecision.SelectedIndexChanged
        ' XY precision leads on to elevation precision.
        If Me.cbXYPrecision.DroppedDown = False Then

            'sets the focus to the next control
            cbElevPrecision.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub cbElevPrecision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbElevPrecision.SelectedIndexChanged
        ' This is the last hop: focus lands on Convert, so Enter can start the conversion.
        If Me.cbElevPrecision.DroppedDown = False Then

            'sets the focus to the next control
            btnConvertFile.Focus()

        End If
    End Sub
    '================================================================================
    Private Sub mnuF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuF1.Click

        'shows the F1 help of the control that has the focus
        MessageBox.Show(HelpProvider1.GetHelpString(Me.ActiveControl), "F1 Help", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    '================================================================================
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        ' The dialog shows the form caption with sVersionDate after the word "Version" on a second
        ' line.
        MessageBox.Show(Me.Text & vbCr & "Version " & sVersionDate, "About", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    '================================================================================
    Private Sub mnuDNRGarmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDNRGarmin.Click

        'the HI flags and the elevation divide factor
        Dim frmDNR As New frmDNRGarmin
        ' ShowDialog blocks this form until the adjustments dialog closes; its settings are not
        ' read here.
        frmDNR.ShowDialog()

    End Sub
    '================================================================================
    Private Sub mnuApplyAdjustments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuApplyAdjustments.Click

        'Exit saves the setting
        mnuApplyAdjustments.Checked = Not mnuApplyAdjustments.Checked

    End Sub
    '================================================================================
End Class
