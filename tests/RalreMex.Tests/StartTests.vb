Imports System.IO

''' <summary>
''' Each test here runs against a first start, because fcnStartForm by default removes the saved
''' settings and the format, units and special format files before the window opens.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStart_WritesTheFormatAndUnitsFiles_AndFillsTheLists()
        Dim frm As Form1 = fcnStartForm()

        Assert.Equal("PELVILIA File Conversion", frm.Text)
        ' Both files were deleted beforehand, so finding them shows that the form wrote them while
        ' starting.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, sFormatFileName)))
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, sUnitsFileName)))
        ' The menu captions keep their ampersand access-key markers, so they are compared with the
        ' markers included.
        Assert.Equal({"&File", "&Tools", "&Help"}, frm.MainMenu1.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
        Assert.Contains("DNRGarmin: All Columns", frm.cbFileFormatInputFile.Items.Cast(Of String)())
        Assert.Contains("SDR2X POS Records Format", frm.cbFileFormatInputFile.Items.Cast(Of String)())
        Assert.Contains("DNRGarmin: Type, Point, Northing, Easting, Desc., Elev.", frm.cbFileFormatOutputFile.Items.Cast(Of String)())
        Assert.Equal({"International Feet", "U.S. Survey Feet", "Meters"}, frm.cbXYUnitsOutputFile.Items.Cast(Of String)())
        ' The leading space is part of the list item's text.
        Assert.Equal(" Comma", frm.cbDelimiter.Text)
        'no saved settings: both precision lists show their default
        Assert.Equal(" 0.0000", frm.cbXYPrecision.Text)
        Assert.Equal(" 0.0000", frm.cbElevPrecision.Text)
        frm.Dispose()
    End Sub

End Class
