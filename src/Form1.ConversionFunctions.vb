' Reads a delimited or fixed-width text file into a string grid, reorders and unit-converts its
' columns, and formats the numbers. Columns are tagged by letter codes; N and E take the
' horizontal factor, Z the elevation factor, and other letters pass through unchanged.
' fcnConversionByLetters returns one multiplier per letter-code position, and arrConvert reads its
' ConversionFormula argument by those same positions. The integer index array built by
' fcnCreateOutputFormatCodeArray is the shape fcnFormatCodeOutputFile reads through InputRowCodes.
' Several methods share form state (unit combo boxes, precision strings, file names,
' bInputHeaderRow), and on failure they set bTerminateRun and usually return Nothing.
Imports System.IO

Imports F = System.Windows.Forms

Partial Public Class Form1
  Inherits System.Windows.Forms.Form

#Region "Conversion Functions"

  ''' <summary>
  ''' Builds one multiplier per entry of LetterCodes from a table whose column 0 holds a unit name
  ''' and column 1 a factor. The four unit combo boxes pick the input and output factors for the XY
  ''' and elevation units, and the returned value is output factor divided by input factor.
  ''' </summary>
  Public Function fcnConversionByLetters(ByVal ConversionArray As Array, _
                                         ByVal LetterCodes As Array) As Array

    Dim i, No_of_rows, m As Integer
    Dim sXYUnitsInputFile, sElevUnitsInputFile As String
    Dim sXYUnitsOutputFile, sElevUnitsOutputFile As String
    Dim dXYFileConversion, dZFileConversion As Double
    Dim decInputXYFactor, decInputZFactor As Decimal
    Dim decOutputXYFactor, decOutputZFactor As Decimal
    '
    ' Put the Conversion factors for each unit line with the corresponding
    ' letter line into an array if it is an XY OUTPUT type or elev output = Z
    '
    Dim LetterConversionArray(LetterCodes.Length - 1) As Decimal
    sXYUnitsInputFile = cbXYUnitsInputFile.Text
    sElevUnitsInputFile = cbElevUnitsInputFile.Text
    sXYUnitsOutputFile = cbXYUnitsOutputFile.Text
    sElevUnitsOutputFile = cbElevUnitsOutputFile.Text

    ' Length divided by Rank equals the row count only when the table has exactly two columns.
    No_of_rows = CInt(ConversionArray.Length / ConversionArray.Rank)

    For m = 0 To No_of_rows - 1

      Dim strDataFromCodeArray As String
      strDataFromCodeArray = Convert.ToString(ConversionArray.GetValue(m, 0))
      ' Both sides go through fcnCleanString, so surrounding spaces and double quotes are ignored
      ' when comparing. The match is case-sensitive, and if several rows match, the last one wins.
      If fcnCleanString(strDataFromCodeArray) = fcnCleanString(sXYUnitsInputFile) Then
        decInputXYFactor = Convert.ToDecimal(ConversionArray.GetValue(m, 1))
      End If

      strDataFromCodeArray = Convert.ToString(ConversionArray.GetValue(m, 0))
      If fcnCleanString(strDataFromCodeArray) = fcnCleanString(sElevUnitsInputFile) Then
        decInputZFactor = Convert.ToDecimal(ConversionArray.GetValue(m, 1))
      End If

      strDataFromCodeArray = Convert.ToString(ConversionArray.GetValue(m, 0))
      If fcnCleanString(strDataFromCodeArray) = fcnCleanString(sXYUnitsOutputFile) Then
        decOutputXYFactor = Convert.ToDecimal(ConversionArray.GetValue(m, 1))
      End If

      strDataFromCodeArray = Convert.ToString(ConversionArray.GetValue(m, 0))
      If fcnCleanString(strDataFromCodeArray) = fcnCleanString(sElevUnitsOutputFile) Then
        decOutputZFactor = Convert.ToDecimal(ConversionArray.GetValue(m, 1))
      End If
    Next
    ' With an input factor of 2 and an output factor of 5, each value is multiplied by 2.5. If no
    ' row matched an input unit, that factor stays zero and Decimal.Divide throws
    ' DivideByZeroException.
    dXYFileConversion = Decimal.Divide(decOutputXYFactor, decInputXYFactor)
    dZFileConversion = Decimal.Divide(decOutputZFactor, decInputZFactor)
    '
    ' Finally define conversion factor for each column code letter in the output file.
    '
    For i = 0 To LetterCodes.Length - 1
      Dim sCurrRowLetterCode As String
      ' Only exact uppercase "N", "E" and "Z" get a unit factor; every other code gets 1, so
      ' arrConvert leaves those columns numerically unchanged.
      sCurrRowLetterCode = Convert.ToString(LetterCodes.GetValue(i))
      'Convert to output file factor
      If sCurrRowLetterCode = "N" Or sCurrRowLetterCode = "E" Then
        LetterConversionArray.SetValue(Convert.ToDecimal(dXYFileConversion), i)
      ElseIf sCurrRowLetterCode = "Z" Then
        LetterConversionArray.SetValue(Convert.ToDecimal(dZFileConversion), i)
      Else
        LetterConversionArray.SetValue(Convert.ToDecimal(1), i)
      End If
    Next

    fcnConversionByLetters = LetterConversionArray
  End Function

  ''' <summary>
  ''' Trims leading and trailing spaces, then drops every double-quote character, so an input of '
  ''' "ab"c ' gives abc. Empty or Nothing input yields an empty string.
  ''' </summary>
  Public Function fcnCleanString(ByVal Text As String) _
     As String

    Dim i, n As Integer
    Dim sChar, sTemp As String

    sTemp = Trim(Text)
    n = Len(sTemp)
    fcnCleanString = ""

    For i = 1 To n
      sChar = Mid(sTemp, i, 1)
      If sChar <> """" Then
        fcnCleanString = fcnCleanString & Mid(sTemp, i, 1)
      End If
    Next i
  End Function

  ''' <summary>
  ''' Removes every occurrence of a single character without trimming first. Each character is
  ''' compared on its own, so if Character is longer than one character, nothing is ever removed.
  ''' </summary>
  Public Function fcnCleanString(ByVal Text As String, _
                                 ByVal Character As String) As String

    Dim i, n As Integer
    Dim sChar As String

    n = Len(Text)
    fcnCleanString = ""

    For i = 1 To n
      sChar = Mid(Text, i, 1)
      If sChar <> Character Then
        fcnCleanString = fcnCleanString & Mid(Text, i, 1)
      End If
    Next i
  End Function

  ''' <summary>
  ''' Returns the trimmed text up to its first inner space, for example "12.5 m" gives "12.5". When
  ''' there is no space, the whole trimmed text is returned.
  ''' </summary>
  Public Function fcnTrimString(ByVal Text As String) As String

    Dim i, n As Integer
    Dim sChar, sTemp As String

    sTemp = Trim(Text)
    n = Len(sTemp)

    For i = 1 To n
      sChar = Mid(sTemp, i, 1)
      If sChar = " " Then
        fcnTrimString = Mid(sTemp, 1, i - 1)
        Exit Function
      End If
    Next i
    fcnTrimString = sTemp
  End Function

  ''' <summary>
  ''' Multiplies every cell in N, E and Z columns by the matching ConversionFormula entry and rounds
  ''' it to sElevPrecision for Z or sXYPrecision otherwise. Only as many columns as LetterCodes has
  ''' entries are read from OutputFile.
  ''' </summary>
  Public Function arrConvert _
       (ByVal OutputFile As Array, _
        ByVal ConversionFormula As Array, _
        ByVal LetterCodes As Array) As Array

    Dim i, k, No_of_column_codes, No_of_rows As Integer
    Dim sColCode, sDataCell As String
    Dim decConversionFormula As Decimal, decDataCell As Decimal
    Dim decConvertedDataCell As Decimal
    Dim arrConverted(,) As String

    No_of_rows = OutputFile.GetUpperBound(0)
    No_of_column_codes = LetterCodes.Length

    ReDim arrConverted(No_of_rows, No_of_column_codes - 1)

    For i = 0 To No_of_rows
      For k = 0 To No_of_column_codes - 1
        ' An empty or missing cell becomes "" here, and in an N, E or Z column it makes
        ' Convert.ToDecimal raise FormatException.
        sDataCell = Convert.ToString(OutputFile.GetValue(i, k))
        sColCode = CStr(LetterCodes.GetValue(k))
        ' Convert to output file factor
        If sColCode = "N" Or sColCode = "E" Or sColCode = "Z" Then
          Try
            ' Convert.ToDecimal parses with the current culture's number format.
            decDataCell = Convert.ToDecimal(sDataCell)
            decConversionFormula = Convert.ToDecimal(ConversionFormula.GetValue(k))
            decConvertedDataCell = decDataCell * decConversionFormula
            'Need to check its added decimal places.
            sDataCell = Convert.ToString(decConvertedDataCell)

            If sColCode = "Z" Then
              ' If formatting fails, fcnConvertStringToNumber returns the text "Error 05", and
              ' that text is stored in the cell instead of raising an error.
              sDataCell = fcnConvertStringToNumber(sDataCell, sElevPrecision)
            Else
              sDataCell = fcnConvertStringToNumber(sDataCell, sXYPrecision)
            End If

            arrConverted.SetValue(sDataCell, i, k)
          Catch ex As FormatException
            Dim sError As String
            sError = "Input file does not match the selected format." & vbCr
            sError = sError & "Select/Create the correct format."
            F.MessageBox.Show(sError, _
                              "Invalid Format", _
                              MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bTerminateRun = True
            Return Nothing
          Catch ex As Exception
            MsgBox(ex.ToString, 64, "Error03")
            bTerminateRun = True
            Return Nothing
          End Try

        Else
          ' Columns other than N, E and Z keep their original text.
          arrConverted.SetValue(sDataCell, i, k)
        End If
      Next k
    Next i
    Return arrConverted
  End Function

  ''' <summary>
  ''' Rounds a numeric string to the number of decimal places implied by the format string, then
  ''' pads trailing zeros. For example, "12.3456" with "0.00" gives 2 places, rounds to 12.35, and
  ''' formats as "12.35".
  ''' </summary>
  Public Function fcnConvertStringToNumber(ByVal Number As String, _
                                           ByVal Format As String) As String

    Try
      Dim decDataCell As Decimal
      Dim iNoOfDecPlaces As Integer

      decDataCell = Convert.ToDecimal(Number)
      iNoOfDecPlaces = fcnDetermineNoOfDecimalPlaces(Format)
      ' Math.Round on a Decimal rounds midpoints to even, so 2.345 at two places becomes 2.34. A
      ' negative place count makes it throw, which ends in "Error 05".
      decDataCell = Math.Round(decDataCell, iNoOfDecPlaces)

      Dim sTemp As String
      sTemp = Strings.Format(decDataCell, Format)
      fcnConvertStringToNumber = fcnCheckDecimalPlaces(sTemp, iNoOfDecPlaces)

    Catch ex As Exception
      ' Every failure, including unparsable input, is reported as this text rather than rethrown.
      fcnConvertStringToNumber = "Error 05"
    End Try

  End Function

  '
  ' THIS FUNCTION WILL CHECK THE NUMBER STRING TO ENSURE THAT IT HAS AT LEAST
  ' THE REQUESTED NUMBER OF DECIMAL PLACES.  IT WILL ADD 0'S TO THE END
  ' OF THE STRING IF IT HAS FEWER DECIMAL PLACES.
  '
  Public Function fcnCheckDecimalPlaces(ByVal Number As String, _
                                        ByVal NoOfDecPlaces As Integer) _
                                        As String

    Dim i, iStrLength, iNoOfDigits As Integer
    Dim sTemp, sCell As String
    Dim iNumberOfExtraDecPlaces As Integer
    Dim j As Integer

    ' Only the first "." counts, and the point is fixed as "." regardless of culture. For example,
    ' "3.1" with 3 places becomes "3.100", and a string with no point is returned unchanged.
    iStrLength = Len(Number)
    '
    ' Find position of decimal point in string.
    ' If the Decimal length is less than NoOfDecPlaces add
    ' extra 0's to the end of the string.
    '
    For i = 1 To iStrLength
      sCell = Mid(Number, i, 1)
      If sCell = "." Then
        sTemp = Mid(Number, i + 1, iStrLength - i)
        iNoOfDigits = Len(sTemp)
        If NoOfDecPlaces > iNoOfDigits Then
          iNumberOfExtraDecPlaces = NoOfDecPlaces - iNoOfDigits
          For j = 1 To iNumberOfExtraDecPlaces
            Number = Number & "0"
          Next j
        End If
        fcnCheckDecimalPlaces = Number
        Exit Function
      End If
    Next i
    fcnCheckDecimalPlaces = Number
  End Function

  ''' <summary>
  ''' Counts every "0" in the format and subtracts one. For example, "0.000" gives 3 and "#,##0.00"
  ''' gives 2.
  ''' </summary>
  Public Function fcnDetermineNoOfDecimalPlaces _
        (ByVal Format As String) As Integer

    Dim i, iStrLength, iNoOfDecPlaces As Integer
    Dim sCell As String

    iStrLength = Len(Format)

    For i = 1 To iStrLength
      sCell = Mid(Format, i, 1)
      If sCell = "0" Then
        iNoOfDecPlaces = iNoOfDecPlaces + 1
      End If
    Next i
    '
    ' Subtract one for the "0" in front of the "." in the format.
    '
    iNoOfDecPlaces = iNoOfDecPlaces - 1
    ' A format with no "0" yields -1, which makes Math.Round fail in fcnConvertStringToNumber.
    fcnDetermineNoOfDecimalPlaces = iNoOfDecPlaces
  End Function

  ''' <summary>
  ''' Returns True when sOutputFileName does not exist or the user agrees to overwrite it. Declining
  ''' sets bTerminateRun and returns False.
  ''' </summary>
  Public Function fcnOverwiteOutputFile(ByVal arrOutputFile As Array) As Boolean

    If File.Exists(sOutputFileName) = True Then
      Dim sText As String
      sText = "The file " & sOutputFileName & vbCr
      sText = sText & "already exists.  Overwrite this file?"

      If F.MessageBox.Show(sText, _
                           "Overwrite File?", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question) = _
                           Windows.Forms.DialogResult.Yes _
         Then
        Return True
      Else
        bTerminateRun = True
        Return False
      End If
    Else
      Return True
    End If
  End Function

  Public Function fcnFormatCodeOutputFile _
     (ByVal InputRowCodes As Array, _
      ByVal InputFile As Array) As Array
    '
    ' This function will send back a rearranged file where the rows of the
    ' input file will match the new ordering in the output file
    ' Example: If the output file was format "D;Y;X" and the input file was "X;Y;D"
    '          then the new input file must have the rows rearranged as
    '          "D;Y;X" so that the formulas will not have to be changed.
    '
    Dim i, k, outputRowsno, rowsInput As Integer
    Dim arrFormattedOutput(,) As String
    Dim icolToRead As Integer

    Try
      'Intialize arrayInput file to get the array dimensions
      rowsInput = InputFile.GetUpperBound(0)
      outputRowsno = InputRowCodes.GetUpperBound(0)

      ReDim arrFormattedOutput(rowsInput, outputRowsno)

      For i = 0 To rowsInput
        For k = 0 To outputRowsno
          ' Output column k is input column InputRowCodes(k) for every row. With codes {2,1,0}, an
          ' input row "X;Y;D" becomes "D;Y;X", and columns not listed are dropped.
          icolToRead = Convert.ToInt32(InputRowCodes.GetValue(k))
          arrFormattedOutput.SetValue(InputFile.GetValue(i, icolToRead), i, k)
        Next k
      Next i
      'only the reformatted file will be returned
      Return arrFormattedOutput
    Catch ex As Exception
      Dim strError As String
      strError = "The selected format: " & cbFileFormatInputFile.Text & vbCr
      strError = strError & "was unable to read the file: " & Globals.sInputFileName
      F.MessageBox.Show(strError, _
                        "Conversion Failed", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)
      ' An index outside the input's columns, or a non-integer code, lands here and stops the run.
      bTerminateRun = True
      Return Nothing
    End Try

  End Function

  Public Function fcnCreateOutputFormatCodeArray _
    (ByVal InputCodeArray As Array, _
     ByVal OutputCodeArray As Array) As Array
    '
    'Purpose: Function to create an output format code array.
    '
    Dim i, k, NoOfInputColCodes, NoOfOutputColCodes, n As Integer
    Dim sInput, sOutput As String

    NoOfInputColCodes = InputCodeArray.Length
    NoOfOutputColCodes = OutputCodeArray.Length
    Dim OutputAdjFormatCodeArray(NoOfOutputColCodes - 1) As Integer
    ' For each output code, this stores the position of the first equal input code. For example,
    ' input {"X","Y","D"} and output {"D","Y","X"} give {2,1,0}.
    For i = 0 To NoOfOutputColCodes - 1
      sOutput = Convert.ToString(OutputCodeArray.GetValue(i))
      For k = 0 To NoOfInputColCodes - 1
        sInput = Convert.ToString(InputCodeArray.GetValue(k))
        If sOutput = sInput Then
          ' n advances only on a match, so an output code missing from the input shifts later
          ' indexes left and leaves the trailing slots at 0. For example, {"D","Q","X"} against
          ' the same input gives {2,0,0}.
          OutputAdjFormatCodeArray.SetValue(k, n)
          n = n + 1
          Exit For
        End If
      Next k
    Next i
    Return OutputAdjFormatCodeArray
  End Function

  ''' <summary>
  ''' Builds a string mask with one entry per recognised character of FormatCode, in order.
  ''' Characters that objTextHelpers.fcnInStringB accepts against "TPNEZD" give "1", and underscores
  ''' give "0".
  ''' </summary>
  Public Function fcnValidInputColLetters(ByVal FormatCode As String) As Array

    Dim i, iArrayLength, iCount As Integer
    Dim sChar As String
    ' Starts with one Nothing slot, so a format with no recognised characters returns a
    ' one-element array holding Nothing.
    Dim sLetterArray() As String = New String(0) {}

    iArrayLength = Len(FormatCode)

    For i = 1 To iArrayLength

      sChar = Mid(FormatCode, i, 1)

      If objTextHelpers.fcnInStringB("TPNEZD", sChar) = True And sChar <> "," Then

        ReDim Preserve sLetterArray(iCount)
        sLetterArray.SetValue("1", iCount)
        iCount = iCount + 1

      ElseIf sChar = "_" Then

        ReDim Preserve sLetterArray(iCount)
        sLetterArray.SetValue("0", iCount)
        iCount = iCount + 1

      ElseIf IsNumeric(sChar) = True Then

        ' Among characters that pass IsNumeric, only "." adds a "0" entry; digits add nothing.
        If sChar = "." Then
          If sChar <> "," Then
            ReDim Preserve sLetterArray(iCount)
            sLetterArray.SetValue("0", iCount)
            iCount = iCount + 1
          End If
        End If

      End If
    Next
    Return sLetterArray
  End Function

  Public Function fcnNumberOfFileColumns( _
         ByVal FormatCode As String, _
         Optional ByVal IncludeUnderBar As Boolean = False) As Integer

    Dim i, iItems, m As Integer
    Dim sChar As String

    ' Counts uppercase ASCII letters (codes 65 to 90), plus underscores (code 95) when
    ' IncludeUnderBar is set. For example, "N,E,Z,_" gives 3, or 4 with underscores; lowercase
    ' letters are never counted.
    iItems = Len(FormatCode)
    fcnNumberOfFileColumns = 0

    For i = 1 To iItems
      sChar = Mid(FormatCode, i, 1)
      m = Asc(sChar)
      If m >= 65 And m <= 90 Then
        fcnNumberOfFileColumns = fcnNumberOfFileColumns + 1
      ElseIf m = 95 And IncludeUnderBar Then
        fcnNumberOfFileColumns = fcnNumberOfFileColumns + 1
      End If
    Next i

  End Function

  ''' <summary>
  ''' Reads sInputFileName line by line into a rows-by-FormatLetters grid, skipping blank lines and
  ''' lines that begin with ";". Each data line is split either by a delimiter or by the fixed
  ''' widths in FW_ColWidth.
  ''' </summary>
  Public Function fcnCreateInputFile( _
       ByVal FormatCodeType As String, _
       ByVal FormatLetters As Array, _
       ByVal FormatLine As String, _
       ByVal DelimiterType As String, _
       Optional ByVal FW_ColWidth As Array = Nothing _
       ) As Array

  Dim iFileColumnHeadingPos As Integer
  Dim i, iRow As Integer
  Dim RowSep As Integer
  Dim sFilePath As String
  Dim sLine As String, sLeftChr As String, sTest As String
    Dim bTest As Boolean
    Dim iColWidth As Integer

    Dim arrFields, arrReducedInputFile As Array
    Dim arrOutputFile(,) As String
  Dim iNoColumns, iNoRows As Integer
  Dim sReturnField As String
  Dim srReader As System.IO.StreamReader
  Dim iCountLines As Integer

    'Now Select the delimiter
  Select Case DelimiterType
    Case "Comma"
      ' These are the character codes for comma, space and tab. Any other DelimiterType leaves
      ' RowSep at 0.
      RowSep = 44
    Case "Space"
      RowSep = 32
    Case "Tab"
      RowSep = 9
  End Select
  '
  ' To Detemine the number rows of the input file
  '
  sFilePath = sInputFileName

  ' The grid is sized from this count before reading, so comment and blank lines also take up rows
  ' that may remain empty.
  iNoRows = fcnNoOfLinesInFile(sFilePath)
  iNoColumns = FormatLetters.Length

  '-----------------------------------------------------------------
  ' if header row exists then dont count it as a record
  '-----------------------------------------------------------------
  If bInputHeaderRow = True Then
    iNoRows = iNoRows - 1
  End If

  ReDim arrOutputFile(iNoRows - 1, iNoColumns - 1)

  '-----------------------------------------------------------------
  ' Read the file and store the data
  '-----------------------------------------------------------------
  '
  Try

    srReader = New System.IO.StreamReader(sFilePath)
    sLine = srReader.ReadLine()

    '-----------------------------------------------------------------
    ' Store the header line
    '-----------------------------------------------------------------
    If bInputHeaderRow = True And iFileColumnHeadingPos = 0 Then
      ' iFileColumnHeadingPos is never assigned here, so this branch depends only on
      ' bInputHeaderRow. Leading ";" lines are skipped, and the first other line is saved as
      ' sInputHeaderRow.
      sTest = Microsoft.VisualBasic.Left(sLine, 1)
      Do Until sTest <> ";"
        sLine = srReader.ReadLine()
        sTest = Microsoft.VisualBasic.Left(sLine, 1)
      Loop
      sInputHeaderRow = sLine
      sLine = srReader.ReadLine()
    End If

    iCountLines = 0
    Do
      ' This counts every line processed, including blank and ";" lines. Reading more than ten
      ' lines beyond the expected count is treated as a format mismatch and aborts the read.
      iCountLines = iCountLines + 1
      '---------------------------------------------------------------------
      ' Terminate file read operation if there are 10 lines in excess
      ' of the lines found using the fcnNoOfLinesInFile function.
      '---------------------------------------------------------------------
      If iCountLines > (iNoRows + 10) Then

        Dim strError As String
        strError = "The selected format: " & cbFileFormatInputFile.Text & vbCr
        strError = strError & "was unable to read the file: " & Globals.sInputFileName

        F.MessageBox.Show(strError, _
                          "Conversion Failed", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Information)
        bTerminateRun = True
        srReader.Close()
        Return Nothing
      End If

      '-------------------------------------------------------------------
      ' The following code parses the lines of the input file.
      '-------------------------------------------------------------------
      If sLine <> "" Then
        ' A line starting with ";" is treated as a comment and stores no data.
        sLeftChr = Microsoft.VisualBasic.Left(sLine, 1)
        If sLeftChr = ";" Then
          bTest = True
        Else
          bTest = False
        End If
        If bTest = False Then
          If FormatCodeType = "Delimited" Then
            '
            ' in the following for loop, each column of data from an input file will
            ' be read, whether or not the column will be used in the
            ' output file.  Each piece of data will be stored in the array,
            ' arrOutputFile.
            '
            For i = 0 To iNoColumns - 1
              ' In delimited mode the column count, not a width, is passed as the fourth argument
              ' of fcnExtractField.
              iColWidth = FormatLetters.Length
              sReturnField = fcnExtractField(sLine, i, RowSep, iColWidth)
              arrOutputFile.SetValue(sReturnField, iRow, i)
              If i = iNoColumns - 1 Then
                ' The row index advances only after the last column is stored, so each data line
                ' fills exactly one grid row.
                iRow = iRow + 1
              End If
            Next i
          ElseIf FormatCodeType = "FixedWidth" Then
            For i = 0 To FormatLetters.Length - 1
              iColWidth = Convert.ToInt32(FW_ColWidth.GetValue(i))
              ' In fixed-width mode the whole width array and the column index are passed, so the
              ' field position comes from FW_ColWidth rather than from iColWidth.
              sReturnField = fcnExtractFieldFixedWidth _
                             (sLine, FW_ColWidth, i)
              arrOutputFile.SetValue(sReturnField, iRow, i)
              If i = iNoColumns - 1 Then
                iRow = iRow + 1
              End If
            Next i
          End If
        End If
        sLine = srReader.ReadLine()
      Else
        sLine = srReader.ReadLine()
      End If
    Loop Until sLine Is Nothing
    srReader.Close()
  Catch ex As Exception
    ' After an error the method does not return early, so whatever rows were filled still go
    ' through fcnTrimArray below.
    MsgBox(ex.ToString, 64, "Error01")
    If Not srReader Is Nothing Then srReader.Close()
    bTerminateRun = True
  End Try

  arrReducedInputFile = fcnTrimArray(FormatLetters, arrOutputFile)
    ' The returned grid comes from the single-argument fcnTrimArray.
    arrFields = fcnTrimArray(arrOutputFile)

    Return arrFields

  End Function

  Public Function fcnSpecialFormatCode _
       (ByVal Format As String, _
        ByVal FileName As String) As Boolean

    Try
      Dim iResult As Integer
      ' Returns True only when the text that fcnInStringFile finds for Format contains
      ' "SpecialFormat". Otherwise, or after an exception is shown, the function returns its
      ' default of False.
      Dim sTmp As String = fcnInStringFile(FileName, Format, True, 1)
      iResult = InStr(sTmp, "SpecialFormat")
      If iResult > 0 Then
        Return True
      Else
        Exit Function
      End If
    Catch ex As Exception
      MsgBox(ex.ToString, 64, "Error01")
    End Try
  End Function

#End Region

End Class
