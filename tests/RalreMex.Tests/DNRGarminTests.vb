Imports System.IO

''' <summary>
''' Runs a DNRGarmin export through the elevation adjustments and checks that the Tools settings
''' steering them are kept.
''' </summary>
Public Class DNRGarminTests

    ''' <summary>
    ''' Point 1 is the benchmark shot, its comment beginning with HI; the altitudes 5250, 3100 and
    ''' 6200 are the readings.
    ''' </summary>
    Private Const sExport As String = "type,ident,Latitude,Longitude,y_proj,x_proj,comment,display,symbol,unused1,dist,proxIndex,color,altitude" & vbLf &
        "WAYPOINT,1,45.1,-93.2,5000,1000,HI BM1,1,18,0,0,0,0,5250" & vbLf &
        "WAYPOINT,2,45.1,-93.2,5001,1001,shot,1,18,0,0,0,0,3100" & vbLf &
        "WAYPOINT,3,45.1,-93.2,5002,1002,shot,1,18,0,0,0,0,6200" & vbLf

    ''' <summary>
    ''' Answers the benchmark form with the given elevation, runs a fresh conversion and returns the
    ''' fourth (Z) column of each output line, or Nothing when the run is stopped.
    ''' </summary>
    Private Function fcnElevations(ByVal frm As Form1, ByVal sBenchmark As String) As String()
        subAnswer("BenchmarkForm", Sub(f)
                                       CType(f, BenchmarkForm).tbElev.Text = sBenchmark
                                       f.Close()
                                   End Sub)
        File.Delete(frm.tbOutputFile.Text)
        If fcnConvert(frm) Is Nothing Then Return Nothing
        Return File.ReadAllLines(frm.tbOutputFile.Text).Select(Function(s) s.Split(","c)(3)).ToArray()
    End Function

    <Fact>
    Public Sub Adjustments_TurnReadingsIntoElevationsFromTheBenchmark_OnlyWhenApplied()
        Dim frm As Form1 = fcnStartForm()
        subChoose(frm.cbFileFormatInputFile, "DNRGarmin: All")
        subChoose(frm.cbFileFormatOutputFile, "PNEZD:")
        frm.cbHeaderRowOutputFile.Checked = False
        subChoose(frm.cbXYPrecision, " 0.000")
        subChoose(frm.cbElevPrecision, " 0.000")
        frm.tbInputFile.Text = fcnDataFile("garmin.txt", sExport)
        frm.tbOutputFile.Text = Path.Combine(sDataFolder, "points.txt")

        ' This first click turns the adjustments on; the second click further down turns them off.
        frm.mnuApplyAdjustments.PerformClick()
        ' The expected values fit the benchmark plus the HI reading less each reading, divided by
        ' 1000: 100 + (5250 − 3100) / 1000 = 102.150 and 100 + (5250 − 6200) / 1000 = 99.050.
        Assert.Equal({"100.000", "102.150", "99.050"}, fcnElevations(frm, "100"))

        'an empty or out of range benchmark stops the run
        subAnswerMessage()
        Assert.Null(fcnElevations(frm, ""))
        subAnswerMessage()
        Assert.Null(fcnElevations(frm, "6000"))
        ' There is one message for each refused benchmark.
        Assert.Equal(2, Messages.Count)
        Assert.False(File.Exists(frm.tbOutputFile.Text))

        frm.mnuApplyAdjustments.PerformClick()
        ' With the adjustments off, the altitudes pass through unchanged.
        Assert.Equal({"5250.000", "3100.000", "6200.000"}, fcnElevations(frm, "100"))
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ToolsSettings_SurviveExitAndANewStart()
        Dim frm As Form1 = fcnStartForm()
        subAnswerMessage()
        subAnswer("frmDNRGarmin", Sub(f)
                                      Dim frmDNR As frmDNRGarmin = CType(f, frmDNRGarmin)
                                      'a divide factor that is not a whole number is refused first
                                      frmDNR.cbDivide.Text = "abc"
                                      ' Finally makes sure valid values are entered and OK is
                                      ' clicked even if the first click throws, so the dialog is
                                      ' always answered.
                                      Try
                                          frmDNR.btnOK.PerformClick()
                                      Finally
                                          frmDNR.tbHIFlag.Text = "HI,IH"
                                          frmDNR.cbDivide.Text = "100"
                                          frmDNR.btnOK.PerformClick()
                                      End Try
                                  End Sub)
        frm.mnuDNRGarmin.PerformClick()
        Assert.Equal({"Invalid Entry: The elevation field must be divided by a whole number."}, Messages)
        frm.mnuApplyAdjustments.PerformClick()
        frm.btnExit.PerformClick()
        ' DoEvents lets the pending exit run before the second start.
        Application.DoEvents()

        ' The second start must read back the check state and the saved HI flag and divide factor.
        frm = fcnStartForm(False)
        Assert.True(frm.mnuApplyAdjustments.Checked)
        Assert.Equal("HI,IH", sRegHIFlag)
        Assert.Equal("100", sRegDivideElevField)
        frm.Dispose()
    End Sub

End Class
