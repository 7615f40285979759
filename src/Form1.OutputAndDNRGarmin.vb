Option Strict Off
Option Explicit On
Imports System
Imports System.IO
Imports system.Convert
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub subCreateUnitsFile()
        Try
            'if file already exists, then delete it
            If File.Exists(sFullPathUnitsFileName) = True Then
                File.Delete(sFullPathUnitsFileName)
            End If
            ' Each factor is the length of one international foot in that unit, e.g. 100
            ' international feet is 30.48 meters. fcnConversionFormula reads these lines back as a
            ' name and a factor.
            Dim sUnitsString As String = """International Feet"",1.0000000" & vbNewLine
            sUnitsString &= """U.S. Survey Feet"",0.99999800" & vbNewLine
            sUnitsString &= """Meters"",0.30480000"
            Dim writer As New StreamWriter(sFullPathUnitsFileName)
            ' WriteLine ends the last entry with a line break, and ReadLine does not return that
            ' as an extra empty line.
            writer.WriteLine(sUnitsString)
            writer.Close()
        Catch ex As Exception
            Dim msg As String = "Unable to create the file PELVILIA File Units.txt" & vbCr
            msg &= "Save the program at a different location."
            MessageBox.Show(msg, "File Missing", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Failing to write the units file ends the program. If disposing the form throws, the
            ' form is only hidden.
            bTerminateRun = True
            Try
                Me.Dispose()
                Application.ExitThread()
            Catch ex2 As Exception
                Me.Hide()
            End Try
        End Try
    End Sub

    Public Sub Help()
        ' A new provider replaces HelpProvider1 on each call, so help strings set on the previous
        ' provider are no longer shown. The strings appear when the user presses F1 on a control.
        HelpProvider1 = New System.Windows.Forms.HelpProvider
        Dim sHelp As String = "This is the file that will be converted."
        HelpProvider1.SetHelpString(tbInputFile, sHelp)
        HelpProvider1.SetShowHelp(tbInputFile, True)

        sHelp = "Opens the file browser dialog."
        HelpProvider1.SetHelpString(btnInputFile, sHelp)
        HelpProvider1.SetShowHelp(btnInputFile, True)

        sHelp = "Select the format that matches the input file." & vbCr
        sHelp &= "Conversion will not be successfull if the wrong format is used."
        HelpProvider1.SetHelpString(cbFileFormatInputFile, sHelp)
        HelpProvider1.SetShowHelp(cbFileFormatInputFile, True)

        sHelp = "Specify whether the input file contains a header row."
        HelpProvider1.SetHelpString(cbHeaderRowInputFile, sHelp)
        HelpProvider1.SetShowHelp(cbHeaderRowInputFile, True)

        sHelp = "Specify the X & Y units used in the input file."
        HelpProvider1.SetHelpString(cbXYUnitsInputFile, sHelp)
        HelpProvider1.SetShowHelp(cbXYUnitsInputFile, True)

        sHelp = "Specify the units used for the elevations in the input file."
        HelpProvider1.SetHelpString(cbElevUnitsInputFile, sHelp)
        HelpProvider1.SetShowHelp(cbElevUnitsInputFile, True)

        sHelp = "Specify the location of the converted file."
        HelpProvider1.SetHelpString(tbOutputFile, sHelp)
        HelpProvider1.SetShowHelp(tbOutputFile, True)

        sHelp = "Opens the file browser dialog."
        HelpProvider1.SetHelpString(btnOutputFile, sHelp)
        HelpProvider1.SetShowHelp(btnOutputFile, True)

        sHelp = "Select the format desired for the output file.  "
        sHelp &= "Note:  The format selected for the output file cannot include "
        sHelp &= "a format letter not present in the input file (i.e., if the input "
        sHelp &= "format code is PNED, the output format code cannot be "
        sHelp &= "PNEZD. The 'Z' specified for the output format is not part "
        sHelp &= "of the input file.  An error will result if a conversion "
        sHelp &= "is attempted."
        HelpProvider1.SetHelpString(cbFileFormatOutputFile, sHelp)
        HelpProvider1.SetShowHelp(cbFileFormatOutputFile, True)

        sHelp = "Specify whether the output file will contains a header row."
        HelpProvider1.SetHelpString(cbHeaderRowOutputFile, sHelp)
        HelpProvider1.SetShowHelp(cbHeaderRowOutputFile, True)

        sHelp = "Specify the delimiter type desired in the output file."
        HelpProvider1.SetHelpString(cbDelimiter, sHelp)
        HelpProvider1.SetShowHelp(cbDelimiter, True)

        sHelp = "Specify the units desired for the X & Y coordinates in the output file."
        HelpProvider1.SetHelpString(cbXYUnitsOutputFile, sHelp)
        HelpProvider1.SetShowHelp(cbXYUnitsOutputFile, True)

        sHelp = "Specify the units desired for the elevations in the output file."
        HelpProvider1.SetHelpString(cbElevUnitsOutputFile, sHelp)
        HelpProvider1.SetShowHelp(cbElevUnitsOutputFile, True)

        sHelp = "Specify the precision desired for the X & Y coordinates in the output file."
        HelpProvider1.SetHelpString(cbXYPrecision, sHelp)
        HelpProvider1.SetShowHelp(cbXYPrecision, True)

        sHelp = "Specify the precision desired for the elevations in the output file."
        HelpProvider1.SetHelpString(cbElevPrecision, sHelp)
        HelpProvider1.SetShowHelp(cbElevPrecision, True)

        sHelp = "This command will convert the input file according "
        sHelp &= "to the paramaters specified."
        HelpProvider1.SetHelpString(btnConvertFile, sHelp)
        HelpProvider1.SetShowHelp(btnConvertFile, True)

        sHelp = "Exit the program."
        HelpProvider1.SetHelpString(btnExit, sHelp)
        HelpProvider1.SetShowHelp(btnExit, True)
    End Sub

    ''' <summary>
    ''' Returns a rows x 2 string array holding each row's Z value in column 0 and D value in column
    ''' 1. They are found by the position of the first Z and first D in the comma-stripped codes,
    ''' e.g. "P,N,E,Z,D" takes columns 3 and 4.
    ''' </summary>
    Public Function fcnExtractElev_Comment_Field_DNRGarmin(ByVal InputArrayAllColumns As Array, ByVal ColCodes As String) As Array
        'This function extracts the Z and D fields from the entire array when the file header = DNRGarmin 
        Dim c As Integer
        Dim CleanColCodesString As String
        Dim ColCodesArray As Array
        Dim iLastColIdxColCodes As Integer
        Dim NoOfRowsOfArray As Integer
        Dim ElevIdxColCodes As Integer
        Dim CommentIdxColCodes As Integer
        Dim ElevCommentArray(,) As String
        Dim sColCodes As String
        Dim sElevValue As String
        Dim sCommentValue As String
        Dim NoOfColsOfArray As Integer

        'Clean up ColCodes string if required
        CleanColCodesString = fcnCleanString(ColCodes, ",")
        'Convert string to array
        ColCodesArray = fcnConvertStringToArrayAll(CleanColCodesString)
        'Determine the No of columns in the output array 
        NoOfColsOfArray = CInt(InputArrayAllColumns.Length / (InputArrayAllColumns.GetUpperBound(0) + 1))
        'Determine the No of columns in the array
        iLastColIdxColCodes = ColCodesArray.Length
        'Check to see if No of columns in the output array = No of elements in the array
        If NoOfColsOfArray <> iLastColIdxColCodes Then
            MsgBox("error 49b")
        End If
        'Find the colum no for the elev field on the formatletter array
        For c = 0 To iLastColIdxColCodes - 1
            sColCodes = System.Convert.ToString(ColCodesArray.GetValue(c))
            If sColCodes = "Z" Then 'Look for index no of Z field
                ElevIdxColCodes = c
                Exit For
            End If
        Next c
        'Find the colum no for the Comment field on the formatletter array
        For c = 0 To iLastColIdxColCodes - 1
            sColCodes = System.Convert.ToString(ColCodesArray.GetValue(c))
            If sColCodes = "D" Then  'look for the index no to Comment Field
                CommentIdxColCodes = c
                Exit For
            End If
        Next c
        'Extract the Z & D field from the array storing the Z field in first col of new array 
        'and comment in 2nd column.  This is a work around.  Not sure why output array when inputState 
        'is 'DNRGarmin' have gargage in the Z & D fields
        'Determine the no of rows in the array
        NoOfRowsOfArray = InputArrayAllColumns.GetUpperBound(0) + 1
        'Set proper size for new elev,comment column array
        ReDim ElevCommentArray(NoOfRowsOfArray - 1, 1)
        'Extract the Z & D field from the array
        For c = 0 To NoOfRowsOfArray - 1
            sElevValue = System.Convert.ToString(InputArrayAllColumns.GetValue(c, ElevIdxColCodes))
            ElevCommentArray.SetValue(sElevValue, c, 0)
            'Set the value array the elevcommentaray
            sCommentValue = System.Convert.ToString(InputArrayAllColumns.GetValue(c, CommentIdxColCodes))
            ElevCommentArray.SetValue(sCommentValue, c, 1)
        Next c
        fcnExtractElev_Comment_Field_DNRGarmin = ElevCommentArray
    End Function

    ''' <summary>
    ''' Turns the DNR Garmin elevation fields (column 0, comment in column 1) into elevations, in
    ''' file order. Each field divided by sRegDivideElevField is a reading. A row whose comment
    ''' holds a valid HI flag is set up on a benchmark: its elevation is asked for, and the
    ''' benchmark elevation + the reading is the instrument height elevation. Each later row is
    ''' that elevation less its reading. Rows before any HI row keep their reading.
    ''' </summary>
    Public Sub subApplyDNRGarminAdjustments(ByVal ElevCommentArray As Array)
        Dim r As Integer
        Dim dReading, dBMElevation As Double
        Dim sHIFlag, sComment As String
        Dim bHIRow, bHIFound As Boolean
        Dim arrHIFlag As Array
        Dim frmDNR As New frmDNRGarmin

        arrHIFlag = frmDNR.fcnConvertStringToArray(sRegHIFlag)
        For r = 0 To ElevCommentArray.GetUpperBound(0)
            dReading = System.Convert.ToDouble(ElevCommentArray.GetValue(r, 0)) / System.Convert.ToDouble(sRegDivideElevField)
            sComment = System.Convert.ToString(ElevCommentArray.GetValue(r, 1))
            bHIRow = False
            If Not arrHIFlag Is Nothing Then
                For Each sHIFlag In arrHIFlag
                    If InStr(sComment, sHIFlag) > 0 Then bHIRow = True
                Next
            End If
            If bHIRow Then
                'ask for the benchmark elevation
                Dim frmBM As New BenchmarkForm
                frmBM.ShowDialog()
                bValidInputBoxHIElevation = IsNumeric(frmBM.tbElev.Text)
                If bValidInputBoxHIElevation Then
                    dBMElevation = System.Convert.ToDouble(frmBM.tbElev.Text)
                    dInputBoxHIElevation = dBMElevation + dReading
                    bValidInputBoxHIElevation = dInputBoxHIElevation >= iMinHI And dInputBoxHIElevation <= iMaxHI
                End If
                If Not bValidInputBoxHIElevation Then
                    sComment = "The benchmark elevation for the HI row " & sComment & " is not valid." & vbCr
                    sComment &= "The instrument height elevation must be from " & iMinHI & " to " & iMaxHI & "."
                    MessageBox.Show(sComment, "Invalid HI Elevation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bTerminateRun = True
                    Exit Sub
                End If
                ElevCommentArray.SetValue(dBMElevation.ToString, r, 0)
                bHIFound = True
            ElseIf bHIFound Then
                ElevCommentArray.SetValue((dInputBoxHIElevation - dReading).ToString, r, 0)
            Else
                ElevCommentArray.SetValue(dReading.ToString, r, 0)
            End If
        Next
    End Sub

    Public Function fcnDetermineElevLocation(ByVal InputArrayAllColumns As Array, ByVal ColCodes As String) As Integer
        ' this function determines the column in the output array that will need to be converted if the conversion matrix is to be applied
        Dim c As Integer
        Dim CleanColCodesString As String
        Dim ColCodesArray As Array
        Dim iColIdxColCodes As Integer
        Dim NoOfColsOfArray As Integer
        Dim sColCodes As String

        'Clean up ColCodes string if required
        CleanColCodesString = fcnCleanString(ColCodes, ",")
        'Convert string to array
        ColCodesArray = fcnConvertStringToArrayAll(CleanColCodesString)
        'Determine the No of columns in the array
        NoOfColsOfArray = CInt(InputArrayAllColumns.Length / (InputArrayAllColumns.GetUpperBound(0) + 1))
        'Determine the No of columns in the array
        iColIdxColCodes = ColCodesArray.Length
        'Check to see if No of columns in the output array = No of elements in the array
        If NoOfColsOfArray <> iColIdxColCodes Then
            MsgBox("error 49b")
        End If
        'Find the colum no for the elev field on the formatletter array
        For c = 0 To iColIdxColCodes - 1
            sColCodes = System.Convert.ToString(ColCodesArray.GetValue(c))
            If sColCodes = "Z" Then 'Look for index no of Z field
                Exit For
            End If
        Next c
        ' With no Z code the loop runs to the end and c equals the code count, one past the last
        ' column. The result is a valid column only when a Z exists.
        fcnDetermineElevLocation = c
    End Function

    Public Function fcnDetermineCommentLocation(ByVal InputArrayAllColumns As Array, ByVal ColCodes As String) As Integer
        ' this function determines the column in the output array that will need to be converted the conment is to be written when file type = DNRGarmin
        Dim c As Integer
        Dim CleanColCodesString As String
        Dim ColCodesArray As Array
        Dim iColIdxColCodes As Integer
        Dim NoOfColsOfArray As Integer
        Dim sColCodes As String

        'Clean up ColCodes string if required
        CleanColCodesString = fcnCleanString(ColCodes, ",")
        'Convert string to array
        ColCodesArray = fcnConvertStringToArrayAll(CleanColCodesString)
        'Determine the No of columns in the array
        NoOfColsOfArray = CInt(InputArrayAllColumns.Length / (InputArrayAllColumns.GetUpperBound(0) + 1))
        'Determine the No of columns in the array
        iColIdxColCodes = ColCodesArray.Length
        'Check to see if No of columns in the output array = No of elements in the array
        If NoOfColsOfArray <> iColIdxColCodes Then
            MsgBox("error 49b")
        End If
        'Find the colum no for the D field in array
        For c = 0 To iColIdxColCodes - 1
            sColCodes = System.Convert.ToString(ColCodesArray.GetValue(c))
            If sColCodes = "D" Then 'Look for index no of D field
                Exit For
            End If
        Next c
        ' Same rule for D: without it the result is the code count, not a column index.
        fcnDetermineCommentLocation = c
    End Function

    Public Function fcnAddColumnToArray(ByVal OutputArray As Array, ByVal Type As String) As Array
        ' This function adds a column to the output array for input format = DNRGarmin & output format <> DNRGarmin


        Dim iColNo As Integer  '102805
        Dim iNoOfRowsOutputArray As Integer
        Dim iNoOfColsOutputArray As Integer
        Dim sTemp As String

        'Determine the no of columns and rows of the old array
        iNoOfRowsOutputArray = OutputArray.GetUpperBound(0) + 1 'Determines the no of rows in the array
        iNoOfColsOutputArray = CInt(OutputArray.Length / (OutputArray.GetUpperBound(0) + 1))
        'Create an array one column (index only )wider (i.e., the type column) than the original array
        Dim OutputArrayNew(iNoOfRowsOutputArray - 1, iNoOfColsOutputArray) As String
        For iColNo = 0 To iNoOfRowsOutputArray - 1
            ' The loop variable walks rows, not columns. With an output header, row 0 gets six
            ' fixed labels in columns 0 to 5, which needs a source of at least four columns or
            ' SetValue throws. Every other row gets Type in column 0.
            If iColNo = 0 And bOutputHeaderRow = True Then
                sTemp = "Type"
                OutputArrayNew.SetValue(sTemp, iColNo, 0) 'Add the new index column to the new array
                sTemp = "ident"
                OutputArrayNew.SetValue(sTemp, iColNo, 1) 'Add the ident value to 2nd column
                sTemp = "y_proj"
                OutputArrayNew.SetValue(sTemp, iColNo, 2) 'Add the y_proj value to 3rd column
                sTemp = "x_proj"
                OutputArrayNew.SetValue(sTemp, iColNo, 3) 'Add the x_proj value to 4th column
                sTemp = "Comment"
                OutputArrayNew.SetValue(sTemp, iColNo, 4) 'Add the comment value to column 5  
                sTemp = "altitude"
                OutputArrayNew.SetValue(sTemp, iColNo, 5) 'Add the altitude value to column 6
            Else
                OutputArrayNew.SetValue(Type, iColNo, 0) 'Add the new index column to the new array
            End If
        Next iColNo
        Dim iStartRowNo As Integer
        ' Source row 0 is not copied when a header row is wanted, so the labels above take its
        ' place instead of pushing it down.
        If bOutputHeaderRow = True Then
            iStartRowNo = 1
        Else
            iStartRowNo = 0
        End If
        For iColNo = iStartRowNo To iNoOfRowsOutputArray - 1 '101705
            For c As Integer = 1 To iNoOfColsOutputArray '101705
                OutputArrayNew.SetValue(OutputArray.GetValue(iColNo, c - 1), iColNo, c)
            Next c
        Next

        Return OutputArrayNew
    End Function

    Public Function fcnxlColumnStartingPos(ByVal ColWidths As Array) As Integer()
        ' Given the array contain the column widths, this function returns the starting character position for each column
        Dim c As Integer
        Dim iNumberOfColumns As Integer
        Dim iStartPos As Integer
        Dim iColumnWidth As Integer
        ' Delimited output has no column positions, so callers get Nothing.
        If sDelimitedCodeOutput = "Delimited" Then Return Nothing
        iNumberOfColumns = ColWidths.Length

        ' Holds one more entry than there are widths: the 1-based start of each column, then the
        ' position just past the last column. Widths 5, 10, 10 give 1, 6, 16, 26.
        Dim xlColumnStartingPos(iNumberOfColumns) As Integer
        iStartPos = 1
        xlColumnStartingPos.SetValue(iStartPos, 0)
        For c = 1 To iNumberOfColumns
            iColumnWidth = CInt(ColWidths.GetValue(c - 1))
            iStartPos = iStartPos + iColumnWidth
            xlColumnStartingPos.SetValue(iStartPos, c)
        Next c
        Return xlColumnStartingPos
    End Function

#Region "Generate Header Row"
    Public Function fcnGenerateHeaderRow(ByVal OutputArray As Array, ByVal InputFormat As Array, ByVal OutputFormat As Array) As Array
        Dim OutputArrayWithHeaderRow As Array
        ' Without an input header, the output header is built from the output format letters, one
        ' per column, e.g. P, N, E, Z, D.
        If bInputHeaderRow = False And bOutputHeaderRow = True Then
            Dim NoOfColumns As Integer
            NoOfColumns = OutputFormat.Length
            Dim FirstRow(0, NoOfColumns - 1) As String
            Dim c As Integer
            Dim HeaderLetter As String
            For c = 0 To NoOfColumns - 1
                HeaderLetter = System.Convert.ToString(OutputFormat.GetValue(c))
                FirstRow.SetValue(HeaderLetter, 0, c)
            Next c
            OutputArrayWithHeaderRow = fcnCombineArrays2D(FirstRow, OutputArray)
            Return OutputArrayWithHeaderRow
        ElseIf bInputHeaderRow = True And bOutputHeaderRow = True Then
            Dim NoOfColumns As Integer
            NoOfColumns = OutputFormat.Length
            Dim FirstRow(0, NoOfColumns - 1) As String
            Dim c As Integer
            For c = 0 To NoOfColumns - 1
                If c = 0 Then
                    FirstRow.SetValue(sInputHeaderRow, 0, 0) '110505
                Else
                    FirstRow.SetValue("", 0, c)
                End If
            Next c
            OutputArrayWithHeaderRow = fcnCombineArrays2D(FirstRow, OutputArray)
            Return OutputArrayWithHeaderRow
        Else
            ' When no output header is wanted, the array is returned as is.
            Return OutputArray
        End If
    ENd Function

    Public Function fcnCombineArrays2D(ByVal MyArray1 As Array, ByVal MyArray2 As Array) As Array
        Dim NoOfColumnsArray1 As Integer
        Dim NoOfRows1 As Integer
        Dim NoOfRows2 As Integer
        Dim NewArrayNoOfRows As Integer
        Dim c As Integer
        Dim r As Integer

        Dim TestArray1 As Integer
        ' A Nothing array throws on Length, and the other array is then returned unchanged. If
        ' both are Nothing the result is Nothing.
        Try
            TestArray1 = MyArray1.Length
        Catch ex As Exception
            fcnCombineArrays2D = MyArray2
            GoTo fcnCombineArrays_Skip
        End Try
        Dim TestArray2 As Integer
        Try
            TestArray2 = MyArray2.Length
        Catch ex As Exception
            fcnCombineArrays2D = MyArray1
            GoTo fcnCombineArrays_Skip
        End Try

        'Determine the no of columns in the first array
        NoOfColumnsArray1 = CInt(MyArray1.Length / (MyArray1.GetUpperBound(0) + 1))
        'Get the no of rows of the arrays
        NoOfRows1 = MyArray1.GetUpperBound(0) + 1
        NoOfRows2 = MyArray2.GetUpperBound(0) + 1
        'Create new array
        NewArrayNoOfRows = NoOfRows1 + NoOfRows2
        Dim NewArray(NewArrayNoOfRows - 1, NoOfColumnsArray1 - 1) As String
        'Add data from array 1
        For r = 0 To NoOfRows1 - 1
            For c = 0 To NoOfColumnsArray1 - 1
                NewArray.SetValue(MyArray1.GetValue(r, c), r, c)
            Next c
        Next r
        'Add data from array 2
        For r = r To NewArrayNoOfRows - 1
            For c = 0 To NoOfColumnsArray1 - 1
                NewArray.SetValue(MyArray2.GetValue(r - NoOfRows1, c), r, c)
            Next c
        Next r
        fcnCombineArrays2D = NewArray
fcnCombineArrays_Skip:
    End Function


#End Region

    Public Function fcnGenerateOutputFile(ByVal arrOutputFile As Array, ByVal sFormatCode2OutputFile As String, ByVal FormatLetters As Array, ByVal HeaderRow As Boolean, Optional ByVal OutputFormat As String = "") As String
        Dim c As Integer
        Dim sOutputString As String
        Dim iNoOfColumns As Integer
        Dim iNoOfRows As Integer
        Dim sLine As String
        Dim iASCII_CodeValue As Integer
        Dim bBooleanResult As Boolean
        Dim sCurrentFormatLetter As String
        Dim sColLetter As String
        Try
            iNoOfRows = arrOutputFile.GetUpperBound(0) + 1 'Determines the no of rows in the array
            ' An array with no rows gives 0 / 0 here. CInt of that throws, and the Catch below
            ' shows the error and returns an empty string.
            iNoOfColumns = CInt(arrOutputFile.Length / iNoOfRows)
            sLine = ""
            sOutputString = ""
            iASCII_CodeValue = 0 'This is just a dummy value used because iASCII_CodeValue returns "Uses unassigned local variable
            'Set codes if output file is delimited
            If sDelimiterTypeOutput = "Comma" Then
                iASCII_CodeValue = 44
            ElseIf sDelimiterTypeOutput = "Tab" Then
                iASCII_CodeValue = 9
            ElseIf sDelimiterTypeOutput = "Space" Then
                iASCII_CodeValue = 32
            End If
            'Loop through the array and build the string which will written as lines in the textfile (each column and row is looped through)
            For iRowCnt As Integer = c To iNoOfRows - 1
                For iColCnt As Integer = 0 To iNoOfColumns - 1   '10205 Changed for loop from 1 to 0 because the output array no longer has an index column
                    sColLetter = System.Convert.ToString(arrOutputFile.GetValue(iRowCnt, iColCnt))
                    ' When OutputFormat contains "DNRGarmin: Type", column 0 is the added type
                    ' column and the last column has no format letter. Data column n then takes
                    ' format letter n - 1. Otherwise column n takes letter n directly.
                    bBooleanResult = objTextHelpers.fcnInStringB(OutputFormat, "DNRGarmin: Type")
                    sCurrentFormatLetter = ""
                    If bBooleanResult = True Then
                        If iColCnt = iNoOfColumns - 1 Then
                            sCurrentFormatLetter = ""
                        ElseIf iColCnt = 0 Then
                            sCurrentFormatLetter = ""
                        Else
                            sCurrentFormatLetter = System.Convert.ToString(FormatLetters.GetValue(iColCnt - 1))
                        End If
                    Else
                        sCurrentFormatLetter = System.Convert.ToString(FormatLetters.GetValue(iColCnt))
                    End If

                    If sCurrentFormatLetter = "D" Then
                        If iRowCnt <> 0 Or HeaderRow = False Then 'The header row contains the "Type" instead of the comment from the D col from the 
                            'convert format. The "Type" is going to be part of the index col and will be added at the last iteration
                            'of the function

                            If sDelimitedCodeOutput = "Delimited" Then
                                ' Delimited comment fields are wrapped in double quotes, so commas
                                ' or spaces inside a description stay within one field. The
                                ' separator follows the closing quote unless it is the last column.
                                sColLetter = """" & sColLetter & """"
                                If iColCnt <> iNoOfColumns - 1 Then sColLetter &= Chr(iASCII_CodeValue)
                                sLine &= sColLetter
                            ElseIf sDelimitedCodeOutput = "FixedWidth" Then
                                sLine &= sColLetter
                            End If
                        ElseIf iColCnt = iNoOfColumns - 1 And HeaderRow = True And iRowCnt = 0 Then 'this else if statement prevents the Type column from being missing the "Type Column letter in generating the output file.
                            If bInputHeaderRow = False Then 'If the Type row label is not from the input file then generate a type label
                                sLine &= sCurrentFormatLetter '110705
                            End If
                        ElseIf iColCnt = iNoOfColumns - 1 And HeaderRow = False And iRowCnt = 0 Then
                            If sDelimitedCodeOutput = "Delimited" Then
                                sLine &= """" & sColLetter & """"
                            ElseIf sDelimitedCodeOutput = "FixedWidth" Then
                                sLine &= sColLetter
                            End If
                        ElseIf HeaderRow = True And iRowCnt = 0 And bBooleanResult = True Then
                            sLine &= sColLetter & Chr(iASCII_CodeValue)
                        End If
                    End If

                    ' Non-D columns other than the last get the separator after them. Fixed-width
                    ' values are appended as they are, with no padding added here.
                    If iColCnt <> iNoOfColumns - 1 And sCurrentFormatLetter <> "D" Then
                        If sDelimitedCodeOutput = "Delimited" Then
                            sLine &= sColLetter & Chr(iASCII_CodeValue)
                        ElseIf sDelimitedCodeOutput = "FixedWidth" Then
                            sLine &= sColLetter
                        End If
                    ElseIf bBooleanResult = True And iColCnt = iNoOfColumns - 1 Then
                        sLine &= sColLetter 'Note that iCntm is not incremented +1 since the last column contains extracted D&z fields
                    ElseIf iColCnt = iNoOfColumns - 1 And sCurrentFormatLetter <> "D" Then
                        sLine &= sColLetter
                    End If
                Next iColCnt
                sOutputString = sOutputString & sLine & vbNewLine
                sLine = ""
            Next iRowCnt
            fcnGenerateOutputFile = sOutputString
        Catch exErr As Exception
            MsgBox(exErr.ToString)
            GoTo fcnGenerateOutputFileFatal
        End Try
        Exit Function
fcnGenerateOutputFileFatal:
        fcnGenerateOutputFile = ""
    End Function

    ''' <summary>
    ''' Splits a comma list of widths into one string per format code, e.g. "5,10,12" with three
    ''' codes gives "5", "10", "12". Characters other than digits and commas are skipped.
    ''' </summary>
    Public Function fcnExcelColWidthArray(ByVal Format As String, ByVal FormatCode As Array) As Array
        Dim iStringLength As Integer
        Dim iNoOfColumns As Integer
        Dim iColIdx As Integer
        Dim c As Integer
        Dim SingleChar As String
        Dim TempVariable As String
        iNoOfColumns = FormatCode.Length
        Dim ColWidth(iNoOfColumns - 1) As String
        iStringLength = Len(Format)
        TempVariable = ""
        For c = 1 To iStringLength
            SingleChar = Mid(Format, c, 1)
            If SingleChar = "," Then
                ColWidth.SetValue(TempVariable, iColIdx)
                TempVariable = ""
                iColIdx = iColIdx + 1
            ElseIf IsNumeric(SingleChar) Then
                TempVariable = TempVariable & SingleChar
                ' The last width is stored only when the string ends in a digit, so a trailing
                ' comma or space leaves the last slot Nothing. More widths than format codes make
                ' SetValue throw.
                If c = iStringLength Then
                    ColWidth.SetValue(TempVariable, iColIdx)
                End If
            End If
        Next c
        Return ColWidth
    End Function

    Public Function fcnExcelColWidthArray2D(ByVal Format As String, ByVal FormatCode As Array) As Array
        'This functions is ca clone of fcnExcelColWidthArray. The difference is a second "column"
        'is added to the Col No of the array to add columns to the array with the purpose
        'of having the index number for each column width. The second column is used in the 
        'fcnExtractField routine to determine the column no (and column width based on the
        'format (Format) which contains the column widths. 
        Dim iStringLength As Integer
        Dim iNoOfColumns As Integer
        Dim iColIdx As Integer
        Dim c As Integer
        Dim SingleChar As String
        Dim TempVariable As String
        iNoOfColumns = FormatCode.Length
        Dim ColWidth(iNoOfColumns - 1, 1) As String
        iStringLength = Len(Format)
        TempVariable = ""

        For c = 1 To iStringLength
            SingleChar = Mid(Format, c, 1)
            If SingleChar = "," Then
                ' Column 0 keeps the column index as text and column 1 the width, so "5,10" gives
                ' ("0","5") and ("1","10").
                ColWidth.SetValue(iColIdx.ToString, iColIdx, 0)
                ColWidth.SetValue(TempVariable, iColIdx, 1)
                TempVariable = ""
                iColIdx = iColIdx + 1
            ElseIf IsNumeric(SingleChar) Then
                TempVariable = TempVariable & SingleChar
                If c = iStringLength Then
                    ColWidth.SetValue(iColIdx.ToString, iColIdx, 0)
                    ColWidth.SetValue(TempVariable, iColIdx, 1)
                End If
            End If
        Next c
        Return ColWidth
    End Function

    Public Function fcnCheckDelimited_FW(ByVal Format As String, ByVal FileName As String) As String
        Dim Type As String = objTextHelpers.fcnInStringFile(FileName, Format)
        Type = objTextHelpers.fcnInStringChar(Type, Chr(34), 3, ":", 1)
        Type = objTextHelpers.fcnCleanString(Type, Chr(34))

        ' Only the exact words Delimited and FixedWidth are accepted. Anything else shows "Error
        ' 43b" and returns an empty string.
        If Type = "Delimited" Then
            Return "Delimited"
        ElseIf Type = "FixedWidth" Then
            Return "FixedWidth"
        Else
            MsgBox("Error 43b")
            Return ""
        End If
    End Function

    Public Function fcnConvertStringToArray(ByVal FormatLetters As String) As Array
        'Purpose:   This function loops through the format codes of the PELVILIA File and selects on the TNEZD characters from the format code.
        '           It then builds an array which is passed back to the calling protocol
        Dim iStringLength As Integer
        Dim c As Integer
        Dim iPosition As Integer
        Dim sSingleChar As String
        Dim sTempVariable As String
        Dim sSingleChar2 As String
        Dim iStringLength2 As Integer

        iStringLength = Len(FormatLetters)
        sTempVariable = ""
        For c = 1 To iStringLength
            sSingleChar = Mid(FormatLetters, c, 1)
            ' Only the letters T, P, N, E, Z and D are kept, so "P,N,E,Z,D" gives five elements.
            ' Input with none of them gives an empty array.
            iPosition = InStr("TPNEZD", sSingleChar)
            If iPosition > 0 Then
                sTempVariable = sTempVariable & sSingleChar 'Once done, sTempVariable is a string containing just the format codes
            End If
        Next c

        iStringLength2 = Len(sTempVariable)
        Dim sSingleCharArray(iStringLength2 - 1) As String
        For c = 0 To iStringLength2 - 1
            sSingleChar2 = Mid(sTempVariable, c + 1, 1)
            sSingleCharArray.SetValue(sSingleChar2, c) 'Copy each letter of the format code to a seperate array element
        Next c
        Return sSingleCharArray 'Return the array
    End Function

    Public Function fcnConvertStringToArrayAll(ByVal Text As String) As Array
        Dim c As Integer
        Dim SingleChar As String
        Dim iStringLength As Integer
        iStringLength = Len(Text)
        ' Every character becomes an element, commas included. Empty text gives an empty array.
        Dim sSingleCharArray(iStringLength - 1) As String
        For c = 0 To iStringLength - 1
            SingleChar = Mid(Text, c + 1, 1)
            sSingleCharArray.SetValue(SingleChar, c)
        Next c
        Return sSingleCharArray
    End Function

    Public Function fcnConvertStringToArrAll(ByVal FormatLetters As String) As Array
        'Purpose:   This function loops through the format codes of the PELVILIA File and selects on the TNEZD characters from the format code.
        '           It then builds an array which is passed back to the calling protocol
        Dim iStringLength As Integer
        Dim c As Integer
        Dim sSingleChar As String
        iStringLength = Len(FormatLetters)
        Dim iArrayElementCnt As Integer
        ' Starts with one slot, so empty input or input made only of commas returns a single
        ' Nothing element, not an empty array. "P,N,E" gives P, N, E.
        Dim sSingleCharArray(0) As String
        For c = 1 To iStringLength
            sSingleChar = Mid(FormatLetters, c, 1)
            If sSingleChar <> "," Then ' Look for a comma, when found, ignore. Similar to Cleanstring()
                ReDim Preserve sSingleCharArray(iArrayElementCnt)
                sSingleCharArray.SetValue(sSingleChar, iArrayElementCnt) 'Add letter to the array 
                iArrayElementCnt += 1
            End If
        Next c
        Return sSingleCharArray
    End Function

    Public Function fcnConvertFW_StringToArray(ByVal FormatLetters As String, ByVal NoOfColumns As Integer) As Array
        'Purpose:   This function loops through the format codes of the PELVILIA File and selects on the TNEZD characters from the format code.
        '           It then builds an array which is passed back to the calling protocol
        Dim iStringLength As Integer
        Dim c As Integer
        Dim iColIdx As Integer
        Dim singleChar As String
        Dim TempVariable As String = ""
        iStringLength = Len(FormatLetters)
        ' Unlike the width parser, every non-comma character is kept, spaces included. More fields
        ' than NoOfColumns make SetValue throw, and a trailing comma leaves the last slot Nothing.
        Dim sMaxCharString(NoOfColumns - 1) As String
        For c = 1 To iStringLength

            singleChar = Mid(FormatLetters, c, 1)
            If singleChar = "," Then
                sMaxCharString.SetValue(TempVariable, iColIdx)
                iColIdx = iColIdx + 1
                TempVariable = ""
            Else
                TempVariable &= singleChar
                If c = iStringLength Then
                    sMaxCharString.SetValue(TempVariable, iColIdx)
                End If
            End If
        Next c
        Return sMaxCharString
    End Function

    Public Function fcnDetermineDelimiterTypeInput(ByVal FileName As String) As String
        Dim sLine As String
        Dim iComma As Integer
        Dim iTab As Integer
        Dim iSpace As Integer
        Dim iTally As Integer
        Dim PreviousChar As String
        Dim CurrentChar As String
        Dim MaxChar As String
        Dim c As Integer
        Try
            Dim reader As StreamReader
            reader = New StreamReader(FileName)
            sLine = reader.ReadLine
            ' The first line is read and dropped, so only the second line is sampled. A file with
            ' fewer than two lines gives no counts and falls through to Space.
            sLine = reader.ReadLine
            iTally = Len(sLine)
            PreviousChar = Mid(sLine, 1, 1)
            For c = 2 To iTally
                CurrentChar = Mid(sLine, c, 1)
                If CurrentChar = "," Then
                    ' Repeated characters count once per run, so space-padded columns like "1
                    ' 100" count one space, not four.
                    If CurrentChar <> PreviousChar Then
                        iComma += 1
                    End If
                ElseIf CurrentChar = " " Then
                    If CurrentChar <> PreviousChar Then
                        ' A space right after a comma or tab is treated as padding and not
                        ' counted, so "1, 100, 200" counts two commas and no spaces.
                        If PreviousChar = "," Or PreviousChar = Chr(9) Then
                            GoTo ContinueReading
                        Else
                            iSpace += 1
                        End If
                    End If
                ElseIf CurrentChar = Chr(9) Then
                    'tab
                    If CurrentChar <> PreviousChar Then
                        iTab += 1
                    End If
                End If
ContinueReading:
                PreviousChar = Mid(sLine, c, 1)
            Next
            reader.Close()
            ' Comma or Tab must strictly beat both others. Ties, and a line with no separators,
            ' give Space.
            If iComma > iSpace And iComma > iTab Then
                MaxChar = "Comma"
                Return MaxChar
            End If
            If iTab > iComma And iTab > iSpace Then
                MaxChar = "Tab"
                Return MaxChar
            End If
            MaxChar = "Space"
            Return MaxChar
        Catch exErr As Exception
            'Inform the processor that this point in the file is not correct
            bTerminateRun = True
            Dim msgerror As String = "The file " & sInputFileName & vbCr
            msgerror &= "does not match the selected format."
            MessageBox.Show(msgerror, "Format Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End Try
    End Function

    Public Function fcnConversionFormula(ByVal OutputFile As Array, ByVal LetterCodes As Array) As Array
        'Purpose:   This function will read the conversion factor file (PELVILIA File Units.txt) and build an array which will contain the units names and conversions factors.
        '           The input file format and output file format are passed to this function as an array containing the format codes (e.g., PTNEZD). The format 
        '           letter have been extracted.
        'Return Value: returns an array containing which contains in the first column the length units and conversion factor in the second column.

        Dim c As Integer
        Dim iColCnt As Integer
        Dim iRowCnt As Integer
        Dim sFileName As String
        Dim iNoOfLinesInConvFile As Integer
        Dim sTempLine As String
        Dim iNoOfFormatCodes As Integer
        Dim sUnitName As String

        sFileName = sFullPathUnitsFileName
        iNoOfLinesInConvFile = fcnNoOfLinesInFile(sFileName)
        ' One row per line of the units file, with column 0 the unit name and column 1 the factor.
        Dim arrFileConvFactor(iNoOfLinesInConvFile - 1, 1) As String
        Dim reader As StreamReader
        Try
            reader = New StreamReader(sFileName)
            Do
                ' Rows advance only after the factor column is stored. If the file holds more
                ' lines than counted, the outer loop runs again and SetValue throws past the last
                ' row. The error is shown and the table is returned as filled so far.
                For c = 0 To iNoOfLinesInConvFile - 1
                    sTempLine = reader.ReadLine
                    For iColCnt = 0 To 1
                        iNoOfFormatCodes = LetterCodes.Length
                        sUnitName = fcnExtractField(sTempLine, iColCnt, 44, iNoOfFormatCodes)
                        arrFileConvFactor.SetValue(sUnitName, iRowCnt, iColCnt)
                        If iColCnt = 1 Then iRowCnt += 1
                    Next iColCnt
                Next c
                sTempLine = reader.ReadLine 'Must read the line after the last data line in the file other wise the loop does not exit
            Loop While Not sTempLine Is Nothing
            reader.Close()
        Catch exErr As Exception
            MsgBox(exErr.ToString, MsgBoxStyle.Information, "Error01")
            If Not reader Is Nothing Then reader.Close()
        End Try
        Return arrFileConvFactor
    End Function
End Class
