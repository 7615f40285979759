' Manages the conversion form. It fills the format, units, delimiter and precision lists, keeps
' the form's settings in the registry through clsRegistry, and converts an input point file to an
' output file. The format file at sFullPathFormatFileName is the shared source for several steps.
' The format lists are built from the first quoted section of each record, and the chosen format's
' record supplies the header-row and unit defaults. subConvertFile then looks up that format's
' column letters and layout. The header-row checkboxes are set from a format record only while
' bFormLoaded is False. bTerminateRun is a shared stop flag: helpers set it, and subConvertFile
' checks it after each step and returns.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Twin of subSetDefaultFormatsOutput for the input side: sets the input units, and after
    ''' start-up the input header-row flag, from the format file line of the selected input format.
    ''' </summary>
    Public Sub subSetDefaultFormatsInput()
        Dim sMessage As String
        Dim sStringLine As String
        Try
            ' fcnInStringFile looks up the format file by the selected input format text. If it
            ' returns an empty string, or any step in this Try throws, the controls are left as
            ' they are and the warning below is shown.
            sStringLine = fcnInStringFile(sFullPathFormatFileName, cbFileFormatInputFile.Text, True, 1)
            If sStringLine <> "" Then
                ' The saved header-row setting is kept while the form loads.
                If Not bFormLoaded Then
                    ' Convert.ToBoolean accepts only True or False text, in any letter case. Any
                    ' other value throws before the units are set, the empty Catch swallows the
                    ' exception, and the warning appears.
                    cbHeaderRowInputFile.Checked = System.Convert.ToBoolean(fcnInString(sStringLine, "HeaderRow=", 1, ","))
                End If
                cbXYUnitsInputFile.Text = fcnInString(sStringLine, "XYUnits=", 1, ",")
                ' ElevUnits is the last setting in the third quoted section of each format record
                ' (see subCreatePELVILIAFormatFile), so the closing quote is passed as its
                ' terminator instead of a comma.
                cbElevUnitsInputFile.Text = fcnInString(sStringLine, "ElevUnits=", 1, """")
                ' Returning here is the only way to skip the warning, so only a record that is
                ' found and fully parsed avoids the message.
                Exit Sub
            End If
        Catch expError As Exception

        End Try

        'If no match exit sub and exit with no selection
        sMessage = "The header row codeing in the 'PELVILIA File Formats.txt'" & Chr(13)
        sMessage = sMessage & "is not correct.  Please revise this file."
        MessageBox.Show(sMessage, "Incorrect Format", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Output-side counterpart that reads the format file directly. The first line containing the
    ''' selected output format text supplies the header-row flag (only while bFormLoaded is False)
    ''' and both unit boxes. The scan does not skip lines beginning with ';', so a commented record
    ''' can match. In the built-in file, the commented PENZD_FW line has the same settings as the
    ''' live line that follows it.
    ''' </summary>
    Public Sub subSetDefaultFormatsOutput()
        Dim sMessage As String
        Try
            Dim sFormat As String
            Dim sStringLine As String
            Dim filePELVILIAFormat As New System.IO.StreamReader((sFullPathFormatFileName))
            Dim iPosition As Integer
            Dim sHeaderRow As String
            Dim sXYUnits As String
            Dim sElevUnits As String

            sFormat = cbFileFormatOutputFile.Text
            sStringLine = filePELVILIAFormat.ReadLine()

            Do
                ' InStr is a plain substring test, not anchored to the name section. The first
                ' line that contains the text anywhere wins.
                iPosition = InStr(sStringLine, sFormat)
                If iPosition > 0 Then
                    sHeaderRow = fcnInString(sStringLine, "HeaderRow=", 1, ",")
                    sXYUnits = fcnInString(sStringLine, "XYUnits=", 1, ",")
                    sElevUnits = fcnInString(sStringLine, "ElevUnits=", 1, """")
                    Try
                        If Not bFormLoaded Then
                            ' If conversion fails here, the unit assignments are skipped and the
                            ' Catch closes the reader. The loop then calls ReadLine on the closed
                            ' reader, which throws to the outer Catch, and that path ends in the
                            ' warning.
                            cbHeaderRowOutputFile.Checked = System.Convert.ToBoolean(sHeaderRow)
                        End If
                        cbXYUnitsOutputFile.Text = sXYUnits
                        cbElevUnitsOutputFile.Text = sElevUnits
                        filePELVILIAFormat.Close()
                        Exit Sub
                    Catch expError As Exception

                        filePELVILIAFormat.Close()
                    End Try
                End If
                sStringLine = filePELVILIAFormat.ReadLine()
            Loop Until sStringLine Is Nothing
            filePELVILIAFormat.Close()

        Catch expError As Exception

        End Try

        'If no match exit sub and exit with no selection
        sMessage = "The header row codeing in the 'PELVILIA File Formats.txt'" & Chr(13)
        sMessage = sMessage & "is not correct.  Please revise this file."
        MessageBox.Show(sMessage, "Incorrect Format", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Copies the current control values into the sReg* fields, then writes each one under
    ''' sRegistryPath. Booleans are saved with ToString as True or False, which is exactly the text
    ''' Convert.ToBoolean in subGetRegistry reads back. The viewer window's position and size are
    ''' not taken from this form. They hold whatever subGetRegistry loaded, or what subConvertFile
    ''' copied back after the viewer closed.
    ''' </summary>
    Public Sub subSetRegistry()
        'Set registry with values from the form
        sRegProgramFilePath = Application.StartupPath
        sRegFileNameInput = sInputFileName
        sRegDefaultFolderInputFiles = sDefaultFolderInputFiles
        sRegDefaultFolderOutputFiles = sDefaultFolderOutputFiles
        sRegFileFormatInput = cbFileFormatInputFile.Text
        sRegHeaderRowInput = cbHeaderRowInputFile.Checked.ToString
        sRegXYUnitsInput = cbXYUnitsInputFile.Text
        sRegElevUnitsInput = cbElevUnitsInputFile.Text
        sRegFileNameOutput = sOutputFileName
        sRegFileFormatOutput = cbFileFormatOutputFile.Text
        sRegHeaderRowOutput = cbHeaderRowOutputFile.Checked.ToString
        sRegXYUnitsOutput = cbXYUnitsOutputFile.Text
        sRegElevUnitsOutput = cbElevUnitsOutputFile.Text
        sRegDelimiterOutput = cbDelimiter.Text
        sRegPrecisionXYOutput = cbXYPrecision.Text
        sRegPrecisionElevOutput = cbElevPrecision.Text
        ' The location is saved as two whole-number strings, and subGetRegistry rebuilds the Point
        ' with Convert.ToInt32.
        sRegFormLocationX = Me.Location.X.ToString
        sRegFormLocationY = Me.Location.Y.ToString
        sRegApplyDNRGarminAdjustments = mnuApplyAdjustments.Checked.ToString

        Dim objR As New clsRegistry

        'Set registry values
        objR.fcnSetValue(sRegistryPath, "ProgramFilePath", sRegProgramFilePath)
        objR.fcnSetValue(sRegistryPath, "DefaultFolderInputFiles", sRegDefaultFolderInputFiles)
        objR.fcnSetValue(sRegistryPath, "DefaultFolderOutputFiles", sRegDefaultFolderOutputFiles)
        objR.fcnSetValue(sRegistryPath, "FileNameInput", sRegFileNameInput)
        objR.fcnSetValue(sRegistryPath, "FileFormatInput", sRegFileFormatInput)
        objR.fcnSetValue(sRegistryPath, "HeaderRowInput", sRegHeaderRowInput)
        objR.fcnSetValue(sRegistryPath, "XYUnitsInput", sRegXYUnitsInput)
        objR.fcnSetValue(sRegistryPath, "ElevUnitsInput", sRegElevUnitsInput)
        objR.fcnSetValue(sRegistryPath, "FileNameOutput", sRegFileNameOutput)
        objR.fcnSetValue(sRegistryPath, "FileFormatOutput", sRegFileFormatOutput)
        objR.fcnSetValue(sRegistryPath, "HeaderRowOutput", sRegHeaderRowOutput)
        objR.fcnSetValue(sRegistryPath, "XYUnitsOutput", sRegXYUnitsOutput)
        objR.fcnSetValue(sRegistryPath, "ElevUnitsOutput", sRegElevUnitsOutput)
        objR.fcnSetValue(sRegistryPath, "DelimiterOutput", sRegDelimiterOutput)
        objR.fcnSetValue(sRegistryPath, "PrecisionXYOutput", sRegPrecisionXYOutput)
        objR.fcnSetValue(sRegistryPath, "PrecisionElevOutput", sRegPrecisionElevOutput)
        objR.fcnSetValue(sRegistryPath, "FormLocationX", sRegFormLocationX)
        objR.fcnSetValue(sRegistryPath, "FormLocationY", sRegFormLocationY)
        objR.fcnSetValue(sRegistryPath, "ViewFormLocationX", sRegViewFormLocationX)
        objR.fcnSetValue(sRegistryPath, "ViewFormLocationY", sRegViewFormLocationY)
        ' The FormHeight and FormWidth keys hold the viewer window's size, not this form's.
        objR.fcnSetValue(sRegistryPath, "FormHeight", sRegViewFormHeight)
        objR.fcnSetValue(sRegistryPath, "FormWidth", sRegViewFormWidth)
        objR.fcnSetValue(sRegistryPath, "ApplyDNRGarminAdjustments", sRegApplyDNRGarminAdjustments)

    End Sub

    ''' <summary>
    ''' Reads each setting, using the given default when the value is absent, then pushes the values
    ''' into the controls and into the shared folder and file-name fields. HIFlag and
    ''' DivideElevField are read here, but subSetRegistry does not write them.
    ''' </summary>
    Public Sub subGetRegistry()
        Dim objR As New clsRegistry()

        'Get program file pathto registry
        sRegProgramFilePath = objR.fcnGetValue(sRegistryPath, "ProgramFilePath", "C:\")

        'Get registry values and populate form
        sRegDefaultFolderInputFiles = objR.fcnGetValue(sRegistryPath, "DefaultFolderInputFiles", "C:\")
        sRegDefaultFolderOutputFiles = objR.fcnGetValue(sRegistryPath, "DefaultFolderOutputFiles", "C:\")
        ' The defaults for the file names are prompt texts rather than paths, and they are copied
        ' unchanged into the text boxes and into sInputFileName and sOutputFileName.
        sRegFileNameInput = objR.fcnGetValue(sRegistryPath, "FileNameInput", "Select Input File")
        sRegFileFormatInput = objR.fcnGetValue(sRegistryPath, "FileFormatInput", "Select Format Type")
        sRegHeaderRowInput = objR.fcnGetValue(sRegistryPath, "HeaderRowInput", "False")
        sRegXYUnitsInput = objR.fcnGetValue(sRegistryPath, "XYUnitsInput", "International Feet")
        sRegElevUnitsInput = objR.fcnGetValue(sRegistryPath, "ElevUnitsInput", "International Feet")
        sRegFileNameOutput = objR.fcnGetValue(sRegistryPath, "FileNameOutput", "Select Output File")
        sRegFileFormatOutput = objR.fcnGetValue(sRegistryPath, "FileFormatOutput", "Select Format Type")
        sRegHeaderRowOutput = objR.fcnGetValue(sRegistryPath, "HeaderRowOutput", "False")
        sRegXYUnitsOutput = objR.fcnGetValue(sRegistryPath, "XYUnitsOutput", "International Feet")
        sRegElevUnitsOutput = objR.fcnGetValue(sRegistryPath, "ElevUnitsOutput", "International Feet")
        ' The leading space matches the items added in subPopulateDelimeterType and
        ' subPopulatePrecisionBoxes.
        sRegDelimiterOutput = objR.fcnGetValue(sRegistryPath, "DelimiterOutput", " Comma")
        sRegPrecisionXYOutput = objR.fcnGetValue(sRegistryPath, "PrecisionXYOutput", " 0.0000")
        sRegPrecisionElevOutput = objR.fcnGetValue(sRegistryPath, "PrecisionElevOutput", " 0.0000")
        sRegFormLocationX = objR.fcnGetValue(sRegistryPath, "FormLocationX", "100")
        sRegFormLocationY = objR.fcnGetValue(sRegistryPath, "FormLocationY", "100")
        sRegViewFormLocationX = objR.fcnGetValue(sRegistryPath, "ViewFormLocationX", "100")
        sRegViewFormLocationY = objR.fcnGetValue(sRegistryPath, "ViewFormLocationY", "100")
        sRegViewFormHeight = objR.fcnGetValue(sRegistryPath, "FormHeight", "500")
        sRegViewFormWidth = objR.fcnGetValue(sRegistryPath, "FormWidth", "600")
        sRegHIFlag = objR.fcnGetValue(sRegistryPath, "HIFlag", "HI")
        sRegDivideElevField = objR.fcnGetValue(sRegistryPath, "DivideElevField", "1000")
        sRegApplyDNRGarminAdjustments = objR.fcnGetValue(sRegistryPath, "ApplyDNRGarminAdjustments", "False")

        'Set form and program variables from registry
        tbInputFile.Text = sRegFileNameInput
        sDefaultFolderInputFiles = sRegDefaultFolderInputFiles
        sDefaultFolderOutputFiles = sRegDefaultFolderOutputFiles
        sInputFileName = sRegFileNameInput
        cbFileFormatInputFile.Text = sRegFileFormatInput
        ' There is no Try in this method, so a stored value other than True or False text throws
        ' here and leaves the later controls unset.
        cbHeaderRowInputFile.Checked = System.Convert.ToBoolean(sRegHeaderRowInput)
        cbXYUnitsInputFile.Text = sRegXYUnitsInput
        cbElevUnitsInputFile.Text = sRegElevUnitsInput
        tbOutputFile.Text = sRegFileNameOutput
        sOutputFileName = sRegFileNameOutput
        cbFileFormatOutputFile.Text = sRegFileFormatOutput
        cbHeaderRowOutputFile.Checked = System.Convert.ToBoolean(sRegHeaderRowOutput)
        cbXYUnitsOutputFile.Text = sRegXYUnitsOutput
        cbElevUnitsOutputFile.Text = sRegElevUnitsOutput
        cbDelimiter.Text = sRegDelimiterOutput
        cbXYPrecision.Text = sRegPrecisionXYOutput
        cbElevPrecision.Text = sRegPrecisionElevOutput
        ' Both values must be whole-number text. The default of 100, 100 puts the form 100 pixels
        ' from the left and top of the screen.
        Me.Location = New Point(System.Convert.ToInt32(sRegFormLocationX), System.Convert.ToInt32(sRegFormLocationY))
        mnuApplyAdjustments.Checked = System.Convert.ToBoolean(sRegApplyDNRGarminAdjustments)

    End Sub

    ''' <summary>
    ''' FindString does a case-insensitive prefix match over the items and returns -1 when nothing
    ''' matches; assigning -1 clears the selection. The delimiter and precision items begin with a
    ''' space, so Text "Comma" finds nothing and clears the box, while " Comma" selects index 0.
    ''' </summary>
    Public Sub subDisplayComboBoxText(ByVal cb As ComboBox, ByVal Text As String)
        Dim Index As Integer

        Index = cb.FindString(Text)
        cb.SelectedIndex = Index
    End Sub

    ''' <summary>
    ''' Writes a two-dimensional array to sOutputFileName, one text line per row, with cells joined
    ''' by one delimiter character. Delimiter must be the trimmed name (Comma, Space or Tab), as
    ''' produced by subDetermineDelimiterTypeOutput. Every row from index 0 is written, so a header
    ''' row is written only if it is already row 0 of the array.
    ''' </summary>
    Public Sub subGenerateOutputFile(ByVal arrOutputFile As Array, _
                            ByVal Delimiter As String, _
                            ByVal sFormatCode2OutputFile As String, _
                            ByVal HeaderRow As Boolean)

        Dim iColumn, iRow, iTotalRows, iTotalColumns As Integer
        Dim sString As String
        Dim fileData As System.IO.StreamWriter
        Dim sMessage As String
        Dim iDelimiter As Integer
        Dim iStartValue As Integer

        'Determine delimeter code for Output file
        Select Case Delimiter
            Case "Comma"
                iDelimiter = 44
            Case "Space"
                iDelimiter = 32
            Case "Tab"
                iDelimiter = 9
        End Select

        'Resolve if output file aready exists.
        Try
            If System.IO.File.Exists(sOutputFileName) Then
                ' fcnOverwiteOutputFile decides whether an existing file is replaced. When it
                ' returns False, the method returns without writing and without setting
                ' bTerminateRun.
                If fcnOverwiteOutputFile(arrOutputFile) Then
                    System.IO.File.Delete(sOutputFileName)
                Else

                    Exit Sub
                End If
            End If
        Catch expError As System.IO.IOException
            sMessage = "The output file is currently being used by another process."
            MessageBox.Show(sMessage, "Output File Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bTerminateRun = True
            Exit Sub
        Catch expError As Exception

            sMessage = expError.ToString
            MessageBox.Show(sMessage, "Error Writing Output", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bTerminateRun = True
            Exit Sub
        End Try

        Try

            ' The row and column counts come from the array's shape. For example, a 10 x 4 array
            ' has upper bound 9 and Length 40, giving 10 rows and 40 / 10 = 4 columns.
            iTotalRows = arrOutputFile.GetUpperBound(0) + 1
            iTotalColumns = CInt(arrOutputFile.Length / iTotalRows)
            fileData = System.IO.File.CreateText(sOutputFileName)

            'Go down each row
            sString = ""

            ' iStartValue is never assigned in this method and keeps its default of 0, so writing
            ' starts at the first row.
            For iRow = iStartValue To iTotalRows - 1

                'Create the Output File
                'Go left to right across each column
                For iColumn = 0 To iTotalColumns - 1
                    sString = sString & System.Convert.ToString(arrOutputFile.GetValue(iRow, iColumn))
                    ' No separator follows the last cell. The row {"1", "100.5", "200"} with Comma
                    ' becomes 1,100.5,200.
                    If iColumn <> iTotalColumns - 1 Then
                        If Delimiter <> "" Then sString = sString & Chr(iDelimiter)
                    End If
                Next

                'Write line to text file
                fileData.WriteLine(sString)
                sString = ""

            Next

            'Close file
            fileData.Close()

        Catch expError As Exception

            MsgBox(expError.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the format file and adds the first quoted section of each record to the format lists.
    ''' Markers found anywhere in the line decide which list gets it. SpecialFormat records go to
    ''' the input list only. Records containing DNRGarmin but flagged false for OutputDNRGarmin go
    ''' to input only. OutputDNRGarmin records go to output only. All other records go to both.
    ''' Items are appended, so a second call adds duplicates.
    ''' </summary>
    Public Sub subPopulateFormatComboBoxes()
        Dim filePELVILIAFormat As System.IO.StreamReader
        Dim sStringLine As String
        Dim iSpecialFormat, iDNRGarmin As Integer
        Dim sFormat As String
        Dim bSpecialDNRGarmin As Boolean

        'Get the PELVILIA File Format file
        filePELVILIAFormat = System.IO.File.OpenText(sFullPathFormatFileName)

        'Populate the combo boxs with file formats
        sStringLine = filePELVILIAFormat.ReadLine
        Do Until sStringLine Is Nothing

            'Skip all lines that start with comment symbols (;) or equal nothing
            If Strings.Left(sStringLine, 1) = ";" Or sStringLine = "" Then
                GoTo NextrecordOut
            End If

            'Extract the file format from the first section
            sFormat = fcnInString2(sStringLine, """", 1, """", False)
            iSpecialFormat = InStr(sStringLine, "SpecialFormat")
            iDNRGarmin = InStr(sStringLine, "DNRGarmin")
            bSpecialDNRGarmin = objTextHelpers.fcnInStringB(sStringLine, "OutputDNRGarmin")

            'Determine if the 1st section begins with the term SpecialFormat:
            If iSpecialFormat > 0 Then
                ' A SpecialFormat name is re-parsed at the colon and trimmed before it is added.
                ' This branch adds nothing to the output list.
                sFormat = fcnInString2(sFormat, ":", 1, "", False)
                sFormat = Trim(sFormat)

            Else
                'Determine if the 1st section begins with DNRGarmin: or "OutputDNRGarmin:"
                'If so, remove the prefix from the displayed text
                If iDNRGarmin <= 0 Then
                    cbFileFormatOutputFile.Items.Add(sFormat)
                Else
                    If bSpecialDNRGarmin Then
                        Dim iLen As Integer
                        iLen = Len(sFormat)
                        ' Drops the leftmost six characters, the length of "Output", so
                        ' "OutputDNRGarmin: Type, ..." is shown as "DNRGarmin: Type, ...". Because
                        ' bSpecialDNRGarmin is True, the input list is skipped for this record.
                        sFormat = Strings.Right(sFormat, iLen - 6)
                        cbFileFormatOutputFile.Items.Add(sFormat)
                    End If
                End If
            End If
            'Populate input combobox
            If bSpecialDNRGarmin = False Then cbFileFormatInputFile.Items.Add(sFormat)
NextrecordOut:
            'Read next record
            sStringLine = filePELVILIAFormat.ReadLine
        Loop
        filePELVILIAFormat.Close()

    End Sub

    ''' <summary>
    ''' Lines of the units file that begin with a double quote supply their quoted name to all four
    ''' unit lists, so input and output, XY and elevation, offer the same choices. Lines not
    ''' starting with a quote are ignored.
    ''' </summary>
    Public Sub subPopulateUnitsComboBoxes()
        Dim cUnits As String
        Dim iAsciiUnits, LenRecord, i As Integer
        Dim sUnits As String
        Dim fileUnits As System.IO.StreamReader
        Dim sStringLine As String
        Dim sMessage As String

        'Open file to read
        fileUnits = System.IO.File.OpenText(sFullPathUnitsFileName)

        'Read a line at a time and add the units to the combo boxes
        sStringLine = fileUnits.ReadLine()

        Do Until sStringLine Is Nothing
            cUnits = Mid(sStringLine, 1, 1)
            iAsciiUnits = 0
            ' Asc throws on an empty string, so an empty line keeps code 0 and is skipped.
            If cUnits <> "" Then iAsciiUnits = Asc(cUnits)
            If iAsciiUnits = 34 Then
                LenRecord = Len(sStringLine)
                For i = 2 To LenRecord
                    cUnits = Mid(sStringLine, i, 1)
                    iAsciiUnits = Asc(cUnits)
                    If iAsciiUnits = 34 Then
                        ' A quote straight after the opening one means an empty name. The warning
                        ' is shown, and an empty item is still added.
                        If i = 2 Then
                            sMessage = "There was no description found for this file format." & Chr(13)
                            sMessage = sMessage & "Insert a description in the '" & sFullPathFormatFileName & "'."
                            MessageBox.Show(sMessage, "No Format Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                        ' Worked example: for the line "Meters" in quotes, i runs from 2 to 8 and
                        ' finds the closing quote at 8, so Mid(line, 2, 8 - 2) returns Meters.
                        sUnits = Mid(sStringLine, 2, i - 2)
                        cbElevUnitsInputFile.Items.Add(sUnits)
                        cbElevUnitsOutputFile.Items.Add(sUnits)
                        cbXYUnitsInputFile.Items.Add(sUnits)
                        cbXYUnitsOutputFile.Items.Add(sUnits)
                    End If
                Next
            End If
            sStringLine = fileUnits.ReadLine()
        Loop
        fileUnits.Close()
    End Sub

    ''' <summary>
    ''' Adding the items in the order Comma, Space, Tab gives them indexes 0, 1 and 2.
    ''' </summary>
    Public Sub subPopulateDelimeterType()
        'Populate the combo boxs the delimetered types
        cbDelimiter.Items.Add(" Comma")
        cbDelimiter.Items.Add(" Space")
        cbDelimiter.Items.Add(" Tab")

    End Sub

    ''' <summary>
    ''' Each list holds 11 patterns, and item k, counting from 0, has k zeros after the point. So "
    ''' 0.0000" is item 4 and matches the default in subGetRegistry.
    ''' </summary>
    Public Sub subPopulatePrecisionBoxes()
        'Populate the XY precision combo box
        cbXYPrecision.Items.Add(" 0")
        cbXYPrecision.Items.Add(" 0.0")
        cbXYPrecision.Items.Add(" 0.00")
        cbXYPrecision.Items.Add(" 0.000")
        cbXYPrecision.Items.Add(" 0.0000")
        cbXYPrecision.Items.Add(" 0.00000")
        cbXYPrecision.Items.Add(" 0.000000")
        cbXYPrecision.Items.Add(" 0.0000000")
        cbXYPrecision.Items.Add(" 0.00000000")
        cbXYPrecision.Items.Add(" 0.000000000")
        cbXYPrecision.Items.Add(" 0.0000000000")

        'Populate the elevation precision combo box
        cbElevPrecision.Items.Add(" 0")
        cbElevPrecision.Items.Add(" 0.0")
        cbElevPrecision.Items.Add(" 0.00")
        cbElevPrecision.Items.Add(" 0.000")
        cbElevPrecision.Items.Add(" 0.0000")
        cbElevPrecision.Items.Add(" 0.00000")
        cbElevPrecision.Items.Add(" 0.000000")
        cbElevPrecision.Items.Add(" 0.0000000")
        cbElevPrecision.Items.Add(" 0.00000000")
        cbElevPrecision.Items.Add(" 0.000000000")
        cbElevPrecision.Items.Add(" 0.0000000000")

    End Sub

    Public Sub subDetermineDelimiterTypeOutput()
        'Comma, Space or Tab, without the leading space of the list item
        sDelimiterTypeOutput = Trim(cbDelimiter.Text)
    End Sub

    ''' <summary>
    ''' The chosen folder is remembered for the next browse and for subSetRegistry, and the preview
    ''' tooltip is rebuilt from the new file. Cancel leaves everything unchanged.
    ''' </summary>
    Public Sub subBtnInputFile_Clicked()
        'Opens the file browser dialog in the last input folder
        ofdInputFile.InitialDirectory = sDefaultFolderInputFiles
        If ofdInputFile.ShowDialog() = DialogResult.OK Then
            sInputFileName = ofdInputFile.FileName
            tbInputFile.Text = sInputFileName
            sDefaultFolderInputFiles = System.IO.Path.GetDirectoryName(sInputFileName)
            subSetToolTip()
        End If
    End Sub

    Public Sub subBtnOutputFile_Clicked()
        'Opens the file browser dialog in the last output folder; the file may be new
        ofdOutputFile.InitialDirectory = sDefaultFolderOutputFiles
        ' Allows a file name that does not exist yet to be chosen; the file is written during
        ' conversion.
        ofdOutputFile.CheckFileExists = False
        If ofdOutputFile.ShowDialog() = DialogResult.OK Then
            sOutputFileName = ofdOutputFile.FileName
            tbOutputFile.Text = sOutputFileName
            sDefaultFolderOutputFiles = System.IO.Path.GetDirectoryName(sOutputFileName)
        End If
    End Sub

    ''' <summary>
    ''' Converts the input file to the output file with the choices on the form, then shows the
    ''' result. A step that sets bTerminateRun stops the run.
    ''' </summary>
    Public Sub subConvertFile()
        Dim sFormatInput, sFormatOutput, sLettersInput, sLettersOutput As String
        Dim sCodeInput, sDelimiterTypeInput, sOutputText, sMessage As String
        Dim arrLettersInput, arrLettersOutput, arrColWidths, arrOutputWidths As Array
        Dim arrAllColumns, arrInput, arrOutput, arrElevComment, arrValidLines As Array
        Dim iElevCol, iCommentCol, r, c As Integer

        Try
            'Get the choices from the form
            bTerminateRun = False
            sInputFileName = tbInputFile.Text
            sOutputFileName = tbOutputFile.Text
            bInputHeaderRow = cbHeaderRowInputFile.Checked
            bOutputHeaderRow = cbHeaderRowOutputFile.Checked
            sXYPrecision = Trim(cbXYPrecision.Text)
            sElevPrecision = Trim(cbElevPrecision.Text)
            ' Sets sDelimiterTypeOutput, which is later handed to the viewer as xlDelimiter.
            subDetermineDelimiterTypeOutput()
            sFormatInput = cbFileFormatInputFile.Text
            sFormatOutput = cbFileFormatOutputFile.Text

            'Read the input file, one column per format letter
            sLettersInput = fcnFormatLettersInput(sFormatInput)
            ' Special formats take their layouts from the separate special formats file, which is
            ' rebuilt from built-in records if it is missing. Other formats are read as either
            ' delimited or fixed width.
            If fcnSpecialFormatCode(sFormatInput, sFullPathFormatFileName) Then
                sFullPathSpecialFormatFileName = Application.StartupPath & "\" & sSpecialFormatFileName
                If System.IO.File.Exists(sFullPathSpecialFormatFileName) = False Then subCreateSpecialPELVILIAFormatFile()
                arrValidLines = fcnInStringFileExtract(sFullPathSpecialFormatFileName, sSpecialValidRowKey, fcnTrimString(sFormatInput))
                'the layout with the most letters names the columns
                arrLettersInput = New String() {}
                ' The array starts empty, so the first layout always replaces it. Because the test
                ' is >=, a later layout with an equal count also replaces it. For example, layouts
                ' of 7 and 6 entries keep the 7-entry array.
                For r = 0 To arrValidLines.Length - 1
                    arrColWidths = fcnConvertStringToArray(fcnInString2(arrValidLines.GetValue(r), Chr(34), 5, Chr(34)))
                    If arrColWidths.Length >= arrLettersInput.Length Then arrLettersInput = arrColWidths
                Next
                arrInput = fcnSpecialFormatCodeInputFile(sFormatCode1F, arrValidLines)
            Else
                arrLettersInput = fcnConvertStringToArray(sLettersInput)
                sCodeInput = fcnCheckDelimited_FW(sFormatInput, sFullPathFormatFileName)
                ' Any code other than delimited or fixed width ends the run silently.
                If sCodeInput = sFormatCode1D Then
                    sDelimiterTypeInput = fcnDetermineDelimiterTypeInput(sInputFileName)
                    ' Delimiter detection can set bTerminateRun, for example when the input file
                    ' cannot be read, and it is checked before any columns are built.
                    If bTerminateRun Then Exit Sub
                    arrAllColumns = fcnCreateInputFile(sCodeInput, fcnConvertStringToArrAll(sLettersInput), sLettersInput, sDelimiterTypeInput)
                ElseIf sCodeInput = sFormatCode1F Then
                    arrColWidths = fcnConvertFW_StringToArray(sLettersInput, fcnNumberOfFileColumns(sLettersInput, True))
                    arrAllColumns = fcnCreateInputFile(sCodeInput, arrColWidths, sLettersInput, "", fcnCalculateFW_ColWidths(arrColWidths))
                Else
                    Exit Sub
                End If
                If bTerminateRun Then Exit Sub
                'keep the lettered columns
                arrInput = fcnTrimArray(sLettersInput, fcnValidInputColLetters(sLettersInput), arrAllColumns)
            End If
            If bTerminateRun Then Exit Sub
            ' Trims the cell values so that later letter matching and unit conversion work on bare
            ' values.
            arrInput = fcnTrimArraySpaces(arrInput)

            'Put the columns in the order of the output format
            sLettersOutput = fcnFormatLettersInput(sFormatOutput)
            sDelimitedCodeOutput = fcnCheckDelimited_FW(sFormatOutput, sFullPathFormatFileName)
            ' An empty code means the output format has no usable layout, and the run ends without
            ' a message.
            If sDelimitedCodeOutput = "" Then Exit Sub
            arrLettersOutput = fcnConvertStringToArray(sLettersOutput)
            ' Each output letter must come from the input letters. Otherwise there is no source
            ' column for it, so the run stops with a message.
            If fcnCheckInputOutputFormats(arrLettersInput, arrLettersOutput) = False Then
                sMessage = "The output format has a format letter that is not part" & Chr(13)
                sMessage = sMessage & "of the input format.  Select another output format."
                MessageBox.Show(sMessage, "Format Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            arrOutput = fcnFormatCodeOutputFile(fcnCreateOutputFormatCodeArray(arrLettersInput, arrLettersOutput), arrInput)
            If bTerminateRun Then Exit Sub

            'DNRGarmin input: the elevation and comment are taken again from all the columns
            If objTextHelpers.fcnInStringB(sFormatInput, sDNRGarmin) Then
                arrElevComment = fcnExtractElev_Comment_Field_DNRGarmin(arrAllColumns, sLettersInput)
                ' Adjustments apply only when the menu item is checked and the input letters
                ' contain Z. VB's And evaluates both sides.
                If mnuApplyAdjustments.Checked And objTextHelpers.fcnInStringB(sLettersInput, "Z") Then
                    subApplyDNRGarminAdjustments(arrElevComment)
                    If bTerminateRun Then Exit Sub
                End If
                iElevCol = fcnDetermineElevLocation(arrOutput, fcnConvertArrayToString1(arrLettersOutput))
                iCommentCol = fcnDetermineCommentLocation(arrOutput, fcnConvertArrayToString1(arrLettersOutput))
                For r = 0 To arrOutput.GetUpperBound(0)
                    ' Only a column index below the output letter count is written, so an output
                    ' without an elevation or comment column keeps its cells. Row r of
                    ' arrElevComment feeds row r of arrOutput, so both must have the same row
                    ' count.
                    If iElevCol < arrLettersOutput.Length Then arrOutput.SetValue(Trim(arrElevComment.GetValue(r, 0)), r, iElevCol)
                    If iCommentCol < arrLettersOutput.Length Then arrOutput.SetValue(Trim(arrElevComment.GetValue(r, 1)), r, iCommentCol)
                Next
            End If

            'Units and precision
            arrOutput = arrConvert(arrOutput, fcnConversionByLetters(fcnConversionFormula(arrOutput, arrLettersOutput), arrLettersOutput), arrLettersOutput)
            If bTerminateRun Then Exit Sub
            arrOutput = fcnGenerateHeaderRow(arrOutput, arrLettersInput, arrLettersOutput)
            If objTextHelpers.fcnInStringB(sFormatOutput, sDNRGarminOutputFlag) Then
                ' Output formats whose text contains sDNRGarminOutputFlag get an extra WAYPOINT
                ' column.
                arrOutput = fcnAddColumnToArray(arrOutput, "WAYPOINT")
            End If

            'Fixed width: each cell fills its column
            If sDelimitedCodeOutput = sFormatCode1F Then
                arrOutputWidths = fcnCalculateFW_ColWidths(fcnConvertFW_StringToArray(sLettersOutput, arrLettersOutput.Length))
                For r = 0 To arrOutput.GetUpperBound(0)
                    For c = 0 To arrOutputWidths.Length - 1
                        arrOutput.SetValue(System.Convert.ToString(arrOutput.GetValue(r, c)).PadRight(arrOutputWidths.GetValue(c)), r, c)
                    Next
                Next
            End If

            'Write the output file
            sOutputText = fcnGenerateOutputFile(arrOutput, sDelimitedCodeOutput, arrLettersOutput, bOutputHeaderRow, sFormatOutput)
            ' Declining to overwrite ends the run before anything is written and before the viewer
            ' opens.
            If fcnOverwiteOutputFile(arrOutput) = False Then Exit Sub
            ' A StreamWriter on an existing path replaces its content.
            Dim fileData As New System.IO.StreamWriter(sOutputFileName)
            fileData.Write(sOutputText)
            fileData.Close()

            'Show the output file
            Dim frmView As New frmViewOutput
            frmView.FileName = sOutputFileName
            frmView.XLocation = System.Convert.ToInt32(sRegViewFormLocationX)
            frmView.YLocation = System.Convert.ToInt32(sRegViewFormLocationY)
            frmView.FormHeight = System.Convert.ToInt32(sRegViewFormHeight)
            frmView.FormWidth = System.Convert.ToInt32(sRegViewFormWidth)
            frmView.xlText = sOutputText
            ' The column count is total cells divided by rows. For example, 40 cells over 10 rows
            ' gives 4.
            frmView.NoOfColumns = CInt(arrOutput.Length / (arrOutput.GetUpperBound(0) + 1))
            frmView.xlColPosition = fcnxlColumnStartingPos(arrOutputWidths)
            frmView.xlDelimiter = sDelimiterTypeOutput
            frmView.arrOutput = arrOutput
            ' The viewer is modal. After it closes, its position and size are copied back so that
            ' subSetRegistry can save them.
            frmView.ShowDialog()
            sRegViewFormLocationX = frmView.XLocation.ToString
            sRegViewFormLocationY = frmView.YLocation.ToString
            sRegViewFormHeight = frmView.FormHeight.ToString
            sRegViewFormWidth = frmView.FormWidth.ToString

        Catch expError As Exception
            ' Any exception in the run is reported here; a step that already set bTerminateRun
            ' returns earlier without this message.
            MessageBox.Show(expError.ToString, "Conversion Failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the input file's tooltip from its first ten lines. Nonblank lines among the first
    ''' nine end with a carriage return, the tenth is appended as is, and a trailing carriage return
    ''' is removed. For example, lines a, b, c become "a", CR, "b", CR, "c".
    ''' </summary>
    Public Sub subSetToolTip()
        Dim fileInput As System.IO.StreamReader
        Dim sInFile As String
        Dim sString As String
        Dim LenString As Integer
        Dim cString As String
        Dim iAsciiString As Integer
        Dim i As Integer

        Try
            'Get the input file
            fileInput = New System.IO.StreamReader(sInputFileName)

            'Populate the tooltip box
            sInFile = ""
            For i = 1 To 9
                ' Past end of file ReadLine returns Nothing, which VB compares equal to "", so
                ' missing lines are simply skipped.
                sString = fileInput.ReadLine()
                If sString <> "" Then
                    sInFile = sInFile & sString & Chr(13)
                End If
            Next
            sString = fileInput.ReadLine
            If sString <> "" Then sInFile = sInFile & sString
            fileInput.Close()

            'Locate the last carriage return and strip it off
            LenString = Len(sInFile)
            cString = Strings.Right(sInFile, 1)
            ' For an empty or unreadable file, Asc("") or the open throws, and the empty Catch
            ' leaves the previous tooltip in place.
            iAsciiString = Asc(cString)
            If iAsciiString = 13 Then
                sInFile = Strings.Left(sInFile, LenString - 1)
            End If

            ToolTip1.SetToolTip(tbInputFile, sInFile)
            ' Set up the delays for the ToolTip.
            ToolTip1.AutoPopDelay = 20000
            ' Force the ToolTip text to be displayed whether or not the form is active.
            ToolTip1.ShowAlways = True
        Catch expError As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each record has three quoted sections separated by commas: the display name, then the layout
    ''' (Delimited: or FixedWidth: followed by column letters, where _ marks a column with no
    ''' letter), then the defaults read by subSetDefaultFormatsInput and subSetDefaultFormatsOutput.
    ''' SpecialFormat records carry File= in place of a layout.
    ''' </summary>
    Public Sub subCreatePELVILIAFormatFile()
        'This program will create the PELVILIA File Formats.txt in the event 
        'it is accidently deleted.
        Dim sString As String
        Dim fileData As System.IO.StreamWriter
        Dim sMessage As String

        Try

            'Delete file if it exists
            If System.IO.File.Exists(sFullPathFormatFileName) Then System.IO.File.Delete(sFullPathFormatFileName)
            'If file sucessfully deleted, then create new file

            'PENZD fixed width
            ' This record starts with ";", so subPopulateFormatComboBoxes treats it as a comment
            ' and never lists it.
            sString = ";" & Chr(34) & "PENZD_FW: Point Name, Easting, Northing, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:P.4,E.6,N.6,Z.6,D.14"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'PENZD fixed width followed by spaces
            sString = sString & Chr(34) & "PENZD_FW: Point Name, Easting, Northing, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:P.4,E.10,N.10,Z.7,D.20"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'PENZD
            sString = sString & Chr(34) & "PENZD: Point Name, Easting, Northing, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,E,N,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'PNEZD
            sString = sString & Chr(34) & "PNEZD: Point Name, Northing, Easting, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'ENZD
            sString = sString & Chr(34) & "ENZD: Easting, Northing, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:E,N,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'NEZD
            sString = sString & Chr(34) & "NEZD: Northing, Easting, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'PNED
            sString = sString & Chr(34) & "PNED: Point Name,Northing, Easting, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,N,E,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'PEND
            sString = sString & Chr(34) & "PEND: Point Name, Easting, Northing, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,E,N,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'SOZ
            sString = sString & Chr(34) & "SOZ: Station, Offset, Distance"
            ' SOZ maps its three columns onto the E, N and Z letters.
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:E,N,Z"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'SET
            sString = sString & Chr(34) & "SET: Point Name, Northing, Easting, Elevation, Description"
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=False,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'DNRGarmin: All Columns
            sString = sString & Chr(34) & "DNRGarmin: All Columns"
            ' This layout has 15 columns, where the letters P, N, E, D and Z fall at positions 2,
            ' 5, 6, 7 and 14, and the others are _ except the last, which is >.
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:_,P,_,_,N,E,D,_,_,_,_,_,_,Z,>"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'DNRGarmin: Select Columns
            sString = sString & Chr(34) & "DNRGarmin: Type, Point, Lat., Long., Northing, Easting, Desc."
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:_,P,_,_,N,E,D"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'DNRGarmin: Select Columns
            sString = sString & Chr(34) & "DNRGarmin: Type, Point, Lat., Long., Northing, Easting, Desc., Elev."
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:_,P,_,_,N,E,D,Z"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'OutputDNRGarmin
            sString = sString & Chr(34) & "OutputDNRGarmin: Type, Point, Northing, Easting, Desc., Elev."
            sString = sString & Chr(34) & "," & Chr(34) & "Delimited:P,N,E,D,Z"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'SpecialPOS
            sString = sString & Chr(34) & "SpecialFormat: SDR2X POS Records Format"
            sString = sString & Chr(34) & "," & Chr(34) & "File=PELVILIA SDR File Formats.txt"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'SpecialPLS
            sString = sString & Chr(34) & "SpecialFormat: SDR33 POS Records Format"
            sString = sString & Chr(34) & "," & Chr(34) & "File=PELVILIA SDR File Formats.txt"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=Meters,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'Write string to file
            fileData = New System.IO.StreamWriter(sFullPathFormatFileName)
            ' WriteLine adds one more line break after the last record, so the file ends with a
            ' blank line, which the list loader skips.
            fileData.WriteLine(sString)
            fileData.Close()

        Catch expError As Exception
            'If error creating file, display message and quit program

            sMessage = "Unable to create the file PELVILIA File Formats.txt" & Chr(13)
            sMessage = sMessage & "Save the program at a different location."
            MessageBox.Show(sMessage, "File Missing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' After a failed rebuild the form is disposed and its message loop is ended. If that
            ' throws, the form is only hidden.
            bTerminateRun = True
            Try
                Me.Dispose()
                Application.ExitThread()
            Catch expError2 As Exception
                Me.Hide()
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the special formats file. Unlike subCreatePELVILIAFormatFile it does not delete first,
    ''' because a new StreamWriter on a path replaces any existing content.
    ''' </summary>
    Public Sub subCreateSpecialPELVILIAFormatFile()
        'This program will create the special formats file in the event 
        'it is accidently deleted.
        Dim sString As String
        Dim fileData As System.IO.StreamWriter
        Dim sMessage As String

        Try

            'Special POS Files
            sString = Chr(34) & "SDR33: CopyRow=01"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:1-24"
            sString = sString & Chr(34) & "," & Chr(34) & "Insert:DateTime=26"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:41-End"
            sString = sString & Chr(34) & vbCrLf

            sString = sString & Chr(34) & "SDR33: CopyRow=02"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:1-4"
            sString = sString & Chr(34) & "," & Chr(34) & "Insert:Filename=16"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:21-End"
            sString = sString & Chr(34) & vbCrLf

            'SDR33 Files
            sString = sString & Chr(34) & "SDR33: POS 02 Records"
            ' In a POS record, the letter list and the entry list that follows it have the same
            ' count. Here there are 7 entries: _, P, N, E, Z, _, D, matching _.4 through D.16.
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:_,P,N,E,Z,_,D"
            sString = sString & Chr(34) & "," & Chr(34) & "_.4,P.16,N.16,E.16,Z.16,_.16,D.16"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf
            sString = sString & Chr(34) & "SDR33: POS 08 Records"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:_,P,N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "_.4,P.16,N.16,E.16,Z.16,D.16"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'SDR2X Files
            sString = sString & Chr(34) & "SDR2X: CopyRow=01"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:1-24"
            sString = sString & Chr(34) & "," & Chr(34) & "Insert:DateTime=26"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:41-End"
            sString = sString & Chr(34) & vbCrLf

            sString = sString & Chr(34) & "SDR2X: CopyRow=02"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:1-4"
            sString = sString & Chr(34) & "," & Chr(34) & "Insert:Filename=16"
            sString = sString & Chr(34) & "," & Chr(34) & "Copy:21-End"
            sString = sString & Chr(34) & vbCrLf

            sString = sString & Chr(34) & "SDR2X: POS 02 Records"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:_,P,N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "_.8,P.10,N.10,E.10,Z.10,D.16"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf
            ' Two records share the name "SDR2X: POS 02 Records" with 6 and 7 entries. If both are
            ' returned as valid lines in subConvertFile, the 7-entry layout names the columns.
            sString = sString & Chr(34) & "SDR2X: POS 02 Records"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:_,P,N,E,Z,_,D"
            sString = sString & Chr(34) & "," & Chr(34) & "_.4,P.4,N.10,E.10,Z.10,_.10,D.16"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf
            sString = sString & Chr(34) & "SDR2X: POS 08 Records"
            sString = sString & Chr(34) & "," & Chr(34) & "FixedWidth:_,P,N,E,Z,D"
            sString = sString & Chr(34) & "," & Chr(34) & "_.4,P.4,N.10,E.10,Z.10,D.16"
            sString = sString & Chr(34) & "," & Chr(34) & "HeaderRow=True,XYUnits=International Feet,ElevUnits=International Feet"
            sString = sString & Chr(34) & vbCrLf

            'Write string to file
            fileData = New System.IO.StreamWriter(sFullPathSpecialFormatFileName)
            fileData.WriteLine(sString)
            fileData.Close()

        Catch expError As Exception
            'If error creating file, display message and quit program

            sMessage = "Unable to create the file PELVILIA File Formats.txt" & Chr(13)
            sMessage = sMessage & "Save the program at a different location."
            MessageBox.Show(sMessage, "File Missing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Sets the stop flag that subConvertFile checks after the special file is rebuilt.
            bTerminateRun = True
            Try
                Me.Dispose()
                Application.ExitThread()
            Catch expError2 As Exception
                Me.Hide()
            End Try

        End Try

    End Sub

End Class
