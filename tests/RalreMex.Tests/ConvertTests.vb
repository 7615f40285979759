Imports System.IO

Public Class ConvertTests

    ''' <summary>
    ''' Two comma-separated points in P,N,E,Z,D order, in feet, with no header line; later tests
    ''' reuse them as they are, with the commas replaced, or read into another column order.
    ''' </summary>
    Private Const sPoints As String = "1,5000,1000,100,Fence corner" & vbLf & "2,5100.5,1050.25,101.2,Oak" & vbLf

    'A window set for a conversion: formats, files, output units and precision.
    Private Function fcnSetUp(ByVal sInputFormat As String, ByVal sInputText As String, ByVal sOutputFormat As String,
                              Optional ByVal sUnits As String = "International Feet", Optional ByVal sPrecision As String = " 0.000") As Form1
        ' Input units are always set to International Feet, so an output in feet passes values
        ' through unchanged and one in Meters scales them by 0.3048; the input text is passed to
        ' fcnDataFile under the name input.txt, and every call points at the same output.txt.
        Dim frm As Form1 = fcnStartForm()
        ' The formats are chosen before the units because choosing an input format can set the
        ' input units itself (DNRGarmin sets Meters); setting the units afterwards keeps both in
        ' feet.
        subChoose(frm.cbFileFormatInputFile, sInputFormat)
        subChoose(frm.cbFileFormatOutputFile, sOutputFormat)
        frm.tbInputFile.Text = fcnDataFile("input.txt", sInputText)
        frm.tbOutputFile.Text = Path.Combine(sDataFolder, "output.txt")
        subChoose(frm.cbXYUnitsInputFile, "International Feet")
        subChoose(frm.cbElevUnitsInputFile, "International Feet")
        subChoose(frm.cbXYUnitsOutputFile, sUnits)
        subChoose(frm.cbElevUnitsOutputFile, sUnits)
        subChoose(frm.cbXYPrecision, sPrecision)
        subChoose(frm.cbElevPrecision, sPrecision)
        Return frm
    End Function

    ''' <summary>
    ''' Reads back the output file that fcnSetUp named.
    ''' </summary>
    Private Function fcnOutputLines() As String()
        Return File.ReadAllLines(Path.Combine(sDataFolder, "output.txt"))
    End Function

    <Fact>
    Public Sub CommaFile_ToMeters_InAnotherColumnOrder_IsWrittenAndShown()
        ' PENZD puts East before North: point 1 has E 1000 ft and N 5000 ft, which become 1000 ×
        ' 0.3048 = 304.800 m and 5000 × 0.3048 = 1524.000 m; point 2's 101.2 ft gives 30.84576,
        ' rounded to 30.846; descriptions are written inside double quotes.
        Dim frm As Form1 = fcnSetUp("PNEZD:", sPoints, "PENZD:", "Meters")
        frm.cbHeaderRowOutputFile.Checked = False

        Dim sShown As String = fcnConvert(frm)
        Assert.Equal({"1,304.800,1524.000,30.480,""Fence corner""", "2,320.116,1554.632,30.846,""Oak"""}, fcnOutputLines())
        ' The text returned by fcnConvert must equal the output file's lines, each ended by
        ' vbCrLf.
        Assert.Equal(String.Join(vbCrLf, fcnOutputLines()) & vbCrLf, sShown)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub CommaFile_ToFixedWidth_StartsEachFieldAtItsColumn_FromTheFileMenu()
        ' The expected first line has fields 4, 10, 10, 7 and 20 characters wide, so they start at
        ' columns 1, 5, 15, 25 and 32; each is padded with spaces and the description is not
        ' quoted.
        Dim frm As Form1 = fcnSetUp("PNEZD:", sPoints, "PENZD_FW:", "Meters")
        frm.cbHeaderRowOutputFile.Checked = False

        ' fcnConvert is given the menu click as the way to start the run.
        fcnConvert(frm, Sub() frm.mnuConvertFile.PerformClick())
        Assert.Equal("1   304.800   1524.000  30.480 Fence corner        ", fcnOutputLines()(0))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub FixedWidthTabAndSpaceInputs_AreRead()
        ' The fixed-width input uses the same column widths as the output checked above; its E and
        ' N columns come out swapped into PNEZD order.
        Dim frm As Form1 = fcnSetUp("PENZD_FW:", "1   1000      5000      100    Fence corner" & vbLf & "2   1050.25   5100.5    101.2  Oak" & vbLf, "PNEZD:")
        frm.cbHeaderRowInputFile.Checked = False
        frm.cbHeaderRowOutputFile.Checked = False
        fcnConvert(frm)
        Assert.Equal("1,5000.000,1000.000,100.000,""Fence corner""", fcnOutputLines()(0))

        ' Tab and space are tried with the input set back to the delimited PNEZD; only the second
        ' row is checked, and its description Oak holds no space to split on.
        For Each sSeparator As String In {vbTab, " "}
            subChoose(frm.cbFileFormatInputFile, "PNEZD:")
            frm.tbInputFile.Text = fcnDataFile("input.txt", sPoints.Replace(",", sSeparator))
            ' Deleting the previous output means the run does not ask whether to overwrite, the
            ' question answered in ExistingOutputFile_IsOverwrittenOnlyAfterYes.
            File.Delete(frm.tbOutputFile.Text)
            fcnConvert(frm)
            Assert.Equal("2,5100.500,1050.250,101.200,""Oak""", fcnOutputLines()(1))
        Next
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub HeaderRows_InputHeaderIsSkipped_OutputHeaderIsTheInputsOrTheFormatLetters()
        ' With the input header row ticked, the first input line is not read as a point but is
        ' written again as the output header.
        Dim frm As Form1 = fcnSetUp("PNEZD:", "Point,North,East,Elev,Desc" & vbLf & sPoints, "PNEZD:")
        frm.cbHeaderRowInputFile.Checked = True
        frm.cbHeaderRowOutputFile.Checked = True
        fcnConvert(frm)
        Assert.StartsWith("Point,North,East,Elev,Desc", fcnOutputLines()(0))
        Assert.Equal("1,5000.000,1000.000,100.000,""Fence corner""", fcnOutputLines()(1))

        frm.cbHeaderRowInputFile.Checked = False
        frm.tbInputFile.Text = fcnDataFile("input.txt", sPoints)
        ' The first run's output is still there, so the overwrite question is answered Yes; with
        ' no input header, the output header becomes the format letters joined by commas.
        subAnswerMessage("Yes")
        fcnConvert(frm)
        Assert.Equal({"P,N,E,Z,D", "1,5000.000,1000.000,100.000,""Fence corner""", "2,5100.500,1050.250,101.200,""Oak"""}, fcnOutputLines())
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub SdrFile_PosRecordsAreRead()
        ' An SDR 08 record: a 4-character code, a 4-character point, north, east and elevation 10
        ' characters each, and a 16-character description, 54 characters in all.
        Dim sRecord As String = "08KI" & "1".PadLeft(4) & "5000.000".PadLeft(10) & "1000.000".PadLeft(10) & "100.000".PadLeft(10) & "Fence corner".PadRight(16)
        Dim frm As Form1 = fcnSetUp("SDR2X POS", "00NMSDR20 V03-05.01" & vbLf & sRecord & vbLf, "PNEZD:")
        frm.cbHeaderRowOutputFile.Checked = False
        ' Choosing the SDR format ticks the input header row, so the first line is skipped.
        Assert.True(frm.cbHeaderRowInputFile.Checked)

        fcnConvert(frm)
        Assert.Equal({"1,5000.000,1000.000,100.000,""Fence corner"""}, fcnOutputLines())
        ' The run leaves a layout file in the application folder, which the next step rewrites.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, sSpecialFormatFileName)))

        'an edited layout file: the longest layout has a field of another letter, a shorter one a
        'letter that the longest lacks
        File.WriteAllText(Path.Combine(Application.StartupPath, sSpecialFormatFileName),
                          """SDR2X: POS 02 Records"",""FixedWidth:_,P,Z"",""_.4,P.4,Z.10""" & vbLf &
                          """SDR2X: POS 08 Records"",""FixedWidth:_,P,N,E,X,D"",""_.4,P.4,N.10,E.10,X.2,D.16""" & vbLf)
        ' Index 28 follows the 4 + 4 + 10 + 10 characters before the elevation, so the
        ' 10-character elevation is replaced by the 2-character X field of the edited 08 layout;
        ' the 02 record holds only a point and an elevation.
        frm.tbInputFile.Text = fcnDataFile("input.txt", "00NMSDR20 V03-05.01" & vbLf & "02KI" & "2".PadLeft(4) & "101.500".PadLeft(10) & vbLf &
                                           sRecord.Remove(28, 10).Insert(28, "XX") & vbLf)
        ' PNED leaves out Z, which the longest layout lacks.
        subChoose(frm.cbFileFormatOutputFile, "PNED:")
        File.Delete(frm.tbOutputFile.Text)
        fcnConvert(frm)
        ' The 02 layout has no N, E or D, so they come out as 0.000 and a quoted 0, while the 08
        ' record keeps its point, coordinates and description.
        Assert.Equal({"2,0.000,0.000,""0""", "1,5000.000,1000.000,""Fence corner"""}, fcnOutputLines())
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub DnrGarminExport_ToPointsAndToDnrGarmin()
        ' ident, y_proj, x_proj, altitude and comment feed P, N, E, Z and D; the other columns are
        ' not written.
        Dim sExport As String = "type,ident,Latitude,Longitude,y_proj,x_proj,comment,display,symbol,unused1,dist,proxIndex,color,altitude,depth" & vbLf &
                                "WAYPOINT,7,45.1,-93.2,5000000.5,400000.25,Fence corner,1,18,0,0,0,0,250.5,0" & vbLf
        Dim frm As Form1 = fcnSetUp("DNRGarmin: All", sExport, "PNEZD:")
        frm.cbHeaderRowOutputFile.Checked = False
        fcnConvert(frm)
        Assert.Equal({"7,5000000.500,400000.250,250.500,""Fence corner"""}, fcnOutputLines())

        ' The DNRGarmin output writes its own header, starting with Type, and puts the columns in
        ' the order shown; the existing output is replaced only after the Yes below.
        subChoose(frm.cbFileFormatOutputFile, "DNRGarmin: Type")
        subChoose(frm.cbXYUnitsOutputFile, "International Feet")
        subAnswerMessage("Yes")
        fcnConvert(frm)
        Assert.Equal({"Type,ident,y_proj,x_proj,Comment,altitude", "WAYPOINT,7,5000000.500,400000.250,""Fence corner"",250.500"}, fcnOutputLines())

        ' With the output header row unticked, only the record line is written.
        frm.cbHeaderRowOutputFile.Checked = False
        subAnswerMessage("Yes")
        fcnConvert(frm)
        Assert.Equal({"WAYPOINT,7,5000000.500,400000.250,""Fence corner"",250.500"}, fcnOutputLines())
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub OutputLetterMissingInTheInput_StopsWithAMessage()
        ' The output asks for Z, which the PNED input lacks, so the run returns Nothing, gives a
        ' message and writes no file.
        Dim frm As Form1 = fcnSetUp("PNED:", "1,5000,1000,Oak" & vbLf & "2,5100,1050,Elm" & vbLf, "PNEZD:")
        subAnswerMessage()
        Assert.Null(fcnConvert(frm))
        Assert.Contains("not part", Messages(0))
        Assert.False(File.Exists(frm.tbOutputFile.Text))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ExistingOutputFile_IsOverwrittenOnlyAfterYes()
        Dim frm As Form1 = fcnSetUp("PNEZD:", sPoints, "PNEZD:")
        frm.cbHeaderRowOutputFile.Checked = False
        File.WriteAllText(frm.tbOutputFile.Text, "old")
        ' The file exists beforehand, so the run asks first; No stops it and leaves the old
        ' content untouched, and Yes then writes both points.
        subAnswerMessage("No")
        Assert.Null(fcnConvert(frm))
        Assert.Equal("old", File.ReadAllText(frm.tbOutputFile.Text))

        subAnswerMessage("Yes")
        Assert.NotNull(fcnConvert(frm))
        Assert.Equal(2, fcnOutputLines().Length)
        frm.Dispose()
    End Sub

End Class
