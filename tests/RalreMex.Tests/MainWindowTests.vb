Imports System.IO

''' <summary>
''' Drives the main window's file buttons, format and list choices, help and exit, checking what
''' each sets and what is saved for the next start.
''' </summary>
Public Class MainWindowTests

    Private Sub subPickFile(ByVal sFile As String)
        ' Answers the next file dialog by typing the name into its editable combo box and pressing
        ' Open.
        subAnswer("DialogForm", Sub(f)
                                    'the file name box
                                    f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                                    fcnButton(f, "Open").PerformClick()
                                End Sub)
    End Sub

    <Fact>
    Public Sub InputFileButton_SetsTheFileFolderAndPreview_CancelChangesNothing()
        Dim frm As Form1 = fcnStartForm()
        Dim sFile As String = fcnDataFile("pts.csv", "1,5000,1000,100,Fence corner" & vbLf & "2,5100,1050,101,Oak" & vbLf)

        subPickFile(sFile)
        frm.btnInputFile.PerformClick()
        Assert.Equal(sFile, frm.tbInputFile.Text)
        Assert.Equal(sFile, sInputFileName)
        Assert.Equal(sDataFolder, sDefaultFolderInputFiles)
        ' The tooltip previews the file's lines joined by vbCr.
        Assert.Equal("1,5000,1000,100,Fence corner" & vbCr & "2,5100,1050,101,Oak", frm.ToolTip1.GetToolTip(frm.tbInputFile))

        'Enter on the button opens it too; Cancel keeps the choice
        subAnswer("DialogForm", Sub(f) fcnButton(f, "Cancel").PerformClick())
        ' Enter on the focused button opens the dialog as a click would; Cancel leaves the chosen
        ' file in place.
        frm.btnInputFile.Focus()
        fcnCallKey(frm, Keys.Enter)
        Assert.Equal(sFile, frm.tbInputFile.Text)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub OutputFileButton_AcceptsANewFileName()
        Dim frm As Form1 = fcnStartForm()
        Dim sFile As String = Path.Combine(sDataFolder, "new.txt")

        subPickFile(sFile)
        frm.btnOutputFile.PerformClick()
        Assert.Equal(sFile, frm.tbOutputFile.Text)
        Assert.Equal(sFile, sOutputFileName)
        Assert.Equal(sDataFolder, sDefaultFolderOutputFiles)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub InputFormat_SetsUnitsAndHeaderRow_ButNotTheSavedHeaderRowAtStart()
        Dim frm As Form1 = fcnStartForm()
        subChoose(frm.cbFileFormatInputFile, "DNRGarmin: All")
        Assert.Equal("Meters", frm.cbXYUnitsInputFile.Text)
        Assert.Equal("International Feet", frm.cbElevUnitsInputFile.Text)
        ' Choosing DNRGarmin sets Meters for XY, feet for elevation, and ticks the header row.
        Assert.True(frm.cbHeaderRowInputFile.Checked)
        'picked in the open list: the defaults follow when it closes
        frm.cbFileFormatInputFile.DroppedDown = True
        subChoose(frm.cbFileFormatInputFile, "PNEZD:")
        frm.cbFileFormatInputFile.DroppedDown = False
        Assert.Equal("International Feet", frm.cbXYUnitsInputFile.Text)
        Assert.False(frm.cbHeaderRowInputFile.Checked)
        frm.Dispose()

        Dim objR As New clsRegistry
        ' A saved input format is restored at start without forcing its default header row, so the
        ' box stays unticked.
        objR.fcnSetValue(sRegistryPath, "FileFormatInput", "DNRGarmin: All Columns")
        frm = fcnStartForm(False)
        Assert.Equal("DNRGarmin: All Columns", frm.cbFileFormatInputFile.Text)
        Assert.False(frm.cbHeaderRowInputFile.Checked)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub UnitAndPrecisionLists_MoveTheFocusOn()
        Dim frm As Form1 = fcnStartForm()
        frm.Activate()
        ' Each list, once changed, should move focus to the next control in this chain; the output
        ' file box at index 1 is a text box, so it is skipped as a source.
        Dim arrChain As Control() = {frm.cbElevUnitsInputFile, frm.tbOutputFile, frm.cbXYUnitsOutputFile, frm.cbElevUnitsOutputFile,
                                     frm.cbXYPrecision, frm.cbElevPrecision, frm.btnConvertFile}
        For i As Integer = 0 To arrChain.Length - 2
            If i = 1 Then Continue For
            Dim cb As ComboBox = CType(arrChain(i), ComboBox)
            cb.Focus()
            ' Mod wraps past the last item to 0, so the selection always changes.
            cb.SelectedIndex = (cb.SelectedIndex + 1) Mod cb.Items.Count
            ' The list's name is the message shown if the check fails.
            Assert.True(arrChain(i + 1).Focused, cb.Name)
        Next
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub HelpMenu_ShowsTheFocusedControlsHelpAndTheAbout()
        Dim frm As Form1 = fcnStartForm()
        frm.Activate()
        ' F1 gives the help line of the focused control, here the delimiter list.
        frm.cbDelimiter.Focus()
        subAnswerMessage()
        frm.mnuF1.PerformClick()
        subAnswerMessage()
        frm.mnuAbout.PerformClick()
        Assert.Equal("F1 Help: Specify the delimiter type desired in the output file.", Messages(0))
        Assert.Contains("PELVILIA File Conversion", Messages(1))
        Assert.Contains("2/2006", Messages(1))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub Exit_SavesTheChoices_ForTheNextStart()
        Dim frm As Form1 = fcnStartForm()
        subChoose(frm.cbFileFormatOutputFile, "PENZD_FW:")
        subChoose(frm.cbXYPrecision, " 0.00")
        subChoose(frm.cbDelimiter, " Tab")
        ' Exit saves the output format, precision and delimiter; the second start must restore
        ' them.
        frm.mnuExit.PerformClick()
        Application.DoEvents()

        frm = fcnStartForm(False)
        Assert.StartsWith("PENZD_FW:", frm.cbFileFormatOutputFile.Text)
        ' A fixed-width output format disables the delimiter list, yet its saved text is still
        ' restored.
        Assert.False(frm.cbDelimiter.Enabled)
        Assert.Equal(" 0.00", frm.cbXYPrecision.Text)
        Assert.Equal(" Tab", frm.cbDelimiter.Text)
        frm.Dispose()
    End Sub

End Class
