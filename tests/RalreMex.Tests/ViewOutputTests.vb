Imports System.Drawing
Imports System.IO

Public Class ViewOutputTests

    ''' <summary>
    ''' With equal input and output units and 0.00 precision, the expected cells can be read
    ''' straight off the input numbers. Leaving out the header row keeps the output to the two
    ''' records.
    ''' </summary>
    Private Function fcnSetUp(ByVal sOutputFormat As String) As Form1
        Dim frm As Form1 = fcnStartForm()
        subChoose(frm.cbFileFormatInputFile, "PNEZD:")
        subChoose(frm.cbFileFormatOutputFile, sOutputFormat)
        frm.cbHeaderRowOutputFile.Checked = False
        subChoose(frm.cbXYUnitsInputFile, "International Feet")
        subChoose(frm.cbXYUnitsOutputFile, "International Feet")
        subChoose(frm.cbXYPrecision, " 0.00")
        subChoose(frm.cbElevPrecision, " 0.00")
        ' The first description holds a comma, yet the expected output keeps "Iron pin, found"
        ' whole in one cell, so the description takes the rest of the line after the fourth field.
        frm.tbInputFile.Text = fcnDataFile("input.txt", "1,5000,1000,100,Iron pin, found" & vbLf & "2,5100,1050,101,Oak" & vbLf)
        frm.tbOutputFile.Text = Path.Combine(sDataFolder, "output.txt")
        Return frm
    End Function

    'Converts, and in the viewer does what Action does; returns what the Excel stand-in shows.
    Private Function fcnInViewer(ByVal frm As Form1, ByVal Action As Action(Of frmViewOutput)) As String
        Dim swSheet As New StringWriter
        Dim twConsole As TextWriter = Console.Out
        ' The answer is queued before the click because the viewer is answered by the helper's
        ' timer while the click waits on it. Console output is captured only while Action runs.
        subAnswer("frmViewOutput", Sub(f)
                                       Console.SetOut(swSheet)
                                       Action(CType(f, frmViewOutput))
                                       Console.SetOut(twConsole)
                                   End Sub)
        frm.btnConvertFile.PerformClick()
        Return swSheet.ToString()
    End Function

    <Fact>
    Public Sub CopyToExcel_ShowsTheColumnsCellByCell_DelimitedAndFixedWidth()
        Dim frm As Form1 = fcnSetUp("PNEZD:")
        Dim sSheet As String = fcnInViewer(frm, Sub(f)
                                                    f.btnXL.PerformClick()
                                                    f.btnClose.PerformClick()
                                                End Sub)
        ' Cells come out tab-separated, and carriage returns are dropped so only line feeds
        ' separate rows. For example, 5000 at 0.00 precision gives 5000.00.
        Assert.Equal("1	5000.00	1000.00	100.00	Iron pin, found" & vbLf & "2	5100.00	1050.00	101.00	Oak" & vbLf, sSheet.Replace(vbCr, ""))
        ' The copy also leaves a file named after the output file with _xls added.
        Assert.True(File.Exists(Path.Combine(sDataFolder, "output_xls.txt")))

        subChoose(frm.cbFileFormatOutputFile, "PENZD_FW:")
        subChoose(frm.cbXYUnitsOutputFile, "International Feet")
        subAnswerMessage("Yes")
        sSheet = fcnInViewer(frm, Sub(f)
                                      f.btnXL.Focus()
                                      ' ProcessDialogKey is called through reflection, which
                                      ' checks that Enter on the focused button reaches the same
                                      ' copy.
                                      fcnCallKey(f, Keys.Enter)
                                      f.btnClose.PerformClick()
                                  End Sub)
        ' Only the first row is compared. In the PENZD order the easting 1000.00 now comes before
        ' the northing 5000.00.
        Assert.Equal("1	1000.00	5000.00	100.00	Iron pin, found", sSheet.Replace(vbCr, "").Split(CChar(vbLf))(0))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub OpenEditor_HandsTheFileToXdgOpen_OrOffersNotepad()
        Dim frm As Form1 = fcnSetUp("PNEZD:")
        Dim sBin As String = Path.Combine(sDataFolder, "bin")
        Directory.CreateDirectory(sBin)
        ' The script found on PATH writes its first argument to a file named opened, which shows
        ' which path the viewer handed over.
        File.WriteAllText(Path.Combine(sBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & sBin & "/opened""" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(sBin, "xdg-open") & """").WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")

        subAnswerMessage("No")
        fcnInViewer(frm, Sub(f)
                             Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
                             f.btnWordPad.PerformClick()
                             'none found
                             Environment.SetEnvironmentVariable("PATH", sDataFolder)
                             f.btnWordPad.PerformClick()
                             Environment.SetEnvironmentVariable("PATH", sPath)
                             f.btnClose.PerformClick()
                         End Sub)
        ' The script runs in its own process, so the file is polled up to 50 times at 100 ms, five
        ' seconds in all.
        For i As Integer = 1 To 50
            If File.Exists(Path.Combine(sBin, "opened")) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(frm.tbOutputFile.Text, File.ReadAllText(Path.Combine(sBin, "opened")).Trim())
        ' Single requires exactly one recorded message. The click with the script found therefore
        ' raised none, and only the reduced PATH led to the NotePad question, which was answered
        ' No.
        Assert.Contains("Do you want to open NotePad?", Messages.Single())
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub Close_StoresWhereTheViewerWas_EscDoesNot()
        Dim frm As Form1 = fcnSetUp("PNEZD:")
        Dim ptOpened As New List(Of Point)
        fcnInViewer(frm, Sub(f)
                             ptOpened.Add(f.Location)
                             f.Location = New Point(150, 120)
                             f.Width = 640
                             f.btnClose.PerformClick()
                         End Sub)
        Assert.Equal({"150", "120", "640"}, {sRegViewFormLocationX, sRegViewFormLocationY, sRegViewFormWidth})

        subAnswerMessage("Yes")
        fcnInViewer(frm, Sub(f)
                             ptOpened.Add(f.Location)
                             f.Location = New Point(300, 300)
                             fcnCallKey(f, Keys.Escape)
                         End Sub)
        ' On first start the viewer opened at 100,100. The second opening uses the 150,120 stored
        ' by Close, and X stays 150 because Escape closed the viewer without storing 300,300.
        Assert.Equal({New Point(100, 100), New Point(150, 120)}, ptOpened)
        Assert.Equal("150", sRegViewFormLocationX)
        Assert.False(Application.OpenForms.OfType(Of frmViewOutput)().Any())
        frm.Dispose()
    End Sub

End Class
