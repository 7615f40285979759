Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Other Functions:"

    'This code is used to either extract special format codes embedded in the file being converted from
    ' the format file or from the control file parameter area
    Public Function fcnSpecialFormatCodeInputFile(ByVal DelimitedCode As String, ByVal ValidLines As Array) As Array
        Dim sMessage As String
        Dim j, k, m As Integer
        Dim i As Integer
        Dim sExtract As String
        Dim ColumnNo As Integer
        Dim FieldsArrayList, StartPosArrayList As ArrayList
        Dim LayoutArray As Array
        Dim LayoutFields(,) As String
        Dim RecordLines() As String
        Dim objStreamReader As StreamReader
        Dim sReadLine As String
        Dim sFirstCharacter As String
        Dim sFilterCriteria As String
        Dim iCount As Integer = 0
        Dim iPosition As Integer = 0

        If DelimitedCode = "Delimited" Then
            'Codes for Tab, Comma, Semicolon, and others
            'See MSDN Home, Developing with Visual Studio.NET, Visual Basic and Visual C#, Visual Basic
            'Tutorials, Working with Data Essentials, under Working with Text Files in Visual Basic
            sMessage = "Delimited special format files are not" & Chr(13)
            sMessage = sMessage & "supported in this version."
            MessageBox.Show(sMessage, "Unsupported Format", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            bTerminateRun = True
            Return Nothing
        End If

        ' Any DelimitedCode other than "Delimited" and "FixedWidth" returns Nothing without
        ' setting bTerminateRun.
        If DelimitedCode = "FixedWidth" Then
            Dim sLayout, sLetter, sColWidth As String


            FieldsArrayList = New ArrayList()
            For i = 0 To ValidLines.Length - 1
                ' Commas are added at both ends so that every entry, the first and last included,
                ' is enclosed by commas when it is split into letter and width below.
                sLayout = "," & fcnInString2(Convert.ToString(ValidLines.GetValue(i)), Chr(34), 5, Chr(34), False) & ","

                ColumnNo = fcnNumberOfFileColumns(sLayout, True)
                ' Each row of LayoutFields is one field: column 0 holds its letter code and column 1
                ' its width.
                ReDim LayoutFields(ColumnNo - 1, 1)
                For j = 0 To ColumnNo - 1
                    sLetter = fcnInString2(sLayout, ",", j + 1, ".", False)
                    sColWidth = fcnInString2(sLayout, ".", j + 1, ",", False)
                    LayoutFields.SetValue(sLetter, j, 0)
                    LayoutFields.SetValue(sColWidth, j, 1)
                Next
                FieldsArrayList.Add(LayoutFields)
            Next

            Dim RowLength As Integer
            Dim sColumnStringContents As String
            Dim sRecordCodes(), sRecordCode As String

            RowLength = ValidLines.Length
            ReDim sRecordCodes(RowLength - 1)
            For i = 0 To RowLength - 1
                sColumnStringContents = Convert.ToString(ValidLines.GetValue(i))
                ' fcnInString returns the text after "POS" up to the second space, which keeps the
                ' space just after "POS". Trim removes it. Example: "POS AB 1" gives " AB", stored
                ' as "AB".
                sRecordCode = fcnInString(sColumnStringContents, "POS", 2, " ")
                sRecordCode = Trim(sRecordCode)
                sRecordCodes.SetValue(sRecordCode, i)
            Next

            ReDim RecordLines(0)
            Try
                objStreamReader = New StreamReader(sInputFileName)
                sReadLine = objStreamReader.ReadLine

                If bInputHeaderRow Then
                    sFirstCharacter = Microsoft.VisualBasic.Left(sReadLine, 1)
                    ' Lines starting with ";" before the header row are skipped. The first other
                    ' line is kept as sInputHeaderRow and is not converted.
                    Do While sFirstCharacter = ";"
                        sReadLine = objStreamReader.ReadLine
                        sFirstCharacter = Microsoft.VisualBasic.Left(sReadLine, 1)
                    Loop
                    sInputHeaderRow = sReadLine
                    sReadLine = objStreamReader.ReadLine
                End If
                Do
                    'BOF is beginning of file; beginning of file is just after the header row
                    sFilterCriteria = Microsoft.VisualBasic.Left(sReadLine, 5)
                    For i = 0 To ValidLines.Length - 1
                        sExtract = Convert.ToString(sRecordCodes.GetValue(i))
                        ' Only the first five characters are searched, so an identifier must lie
                        ' there to count. RecordLines collects the matching data lines, and a line
                        ' holding several identifiers is stored once per match.
                        ColumnNo = InStr(sFilterCriteria, sExtract)
                        If ColumnNo > 0 Then
                            ReDim Preserve RecordLines(iCount)
                            RecordLines.SetValue(sReadLine, iCount)
                            iCount = iCount + 1
                        End If
                    Next
                    sReadLine = objStreamReader.ReadLine
                Loop Until sReadLine Is Nothing
                objStreamReader.Close()

            Catch exc As Exception
                MsgBox(exc.ToString, MsgBoxStyle.Information, "Error01")
                bTerminateRun = True
                Return Nothing
            End Try

            StartPosArrayList = New ArrayList()
            Try
                Dim StartPos() As Integer
                Dim CurrentFieldsQty As Integer
                Dim StartMark As Integer = 1
                Dim iQty As Integer

                For i = 0 To FieldsArrayList.Count - 1
                    LayoutArray = FieldsArrayList.Item(i)

                    ' LayoutArray holds one row of letter and width per field, so Length / 2 is the
                    ' field count.
                    CurrentFieldsQty = Convert.ToInt32(LayoutArray.Length / 2)
                    ReDim StartPos(CurrentFieldsQty - 1)
                    ' Start positions are 1-based for Mid, and each one adds the previous field's
                    ' width. Example: widths 3, 5, 2 give starts 1, 4, 9. The last width is never
                    ' needed here.
                    StartPos.SetValue(1, 0)
                    For j = 0 To CurrentFieldsQty - 2
                        iQty = Convert.ToInt32(LayoutArray.GetValue(j, 1))
                        StartMark = StartMark + iQty
                        StartPos.SetValue(StartMark, j + 1)
                    Next
                    ' Reset so that every layout counts again from position 1.
                    StartMark = 1
                    StartPosArrayList.Add(StartPos)
                Next

            Catch exc As Exception
                sMessage = "Incorrect format."
                MessageBox.Show(sMessage, "Format Error", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                bTerminateRun = True
                Return Nothing
            End Try

            Dim LettersArr As Array
            Dim ColumnString As String
            Dim NoOfLetters As Integer
            Dim HeaderRowArray As Array

            'Line up the header columns of the data being converted with which column has the maximum number
            'of elements. The element with the greatest number of columns supplies the headers to all other
            'column when converting to another format, such as a spreadsheet.
            For i = 0 To FieldsArrayList.Count - 1
                LettersArr = FieldsArrayList.Item(i)
                ColumnString = fcnConvertArrayToString1(fcnReturnValidLetters(LettersArr, 0))
                NoOfLetters = fcnNumberOfFileColumns(ColumnString, False)
                ' Because of >=, a tie lets the later layout supply the headers. k starts at 0, so
                ' the first layout is always taken at least.
                If NoOfLetters >= k Then
                    k = NoOfLetters
                    m = i 'm stores the Array number that contains the header information
                End If
            Next

            'I am creating ArrayLists to store the start position and the headers for future reference
            Dim LongestLayoutCols() As Integer, HeaderColsArray() As String 'I am using array instead of arraylists
            Dim iColWidth As Integer
            ReDim LongestLayoutCols(k - 1)
            ReDim HeaderColsArray(k - 1)
            For i = 0 To FieldsArrayList.Count - 1
                ' The longest layout maps each of its columns to itself, 0 to k-1.
                If i = m Then  'This code is for the longest line
                    For j = 0 To k - 1 'j represents the number of entries with the most entries
                        LongestLayoutCols.SetValue(j, j)
                        LettersArr = FieldsArrayList.Item(i)
                        HeaderRowArray = fcnReturnValidLetters(LettersArr, 0)
                        HeaderColsArray.SetValue(HeaderRowArray.GetValue(j), j)
                    Next
                End If
            Next

            Dim HeaderColsArrList, LayoutColsArrList As ArrayList
            HeaderColsArrList = New ArrayList
            LayoutColsArrList = New ArrayList
            For i = 0 To FieldsArrayList.Count - 1
                If i = m Then  'This code is for the longest line
                    LayoutColsArrList.Add(LongestLayoutCols)
                    HeaderColsArrList.Add(HeaderColsArray)
                Else 'Here is the rest of the code
                    LettersArr = FieldsArrayList.Item(i)
                    HeaderRowArray = fcnReturnValidLetters(LettersArr, 0)
                    HeaderColsArrList.Add(HeaderRowArray)
                    Dim sLeftHand As String
                    sLeftHand = fcnConvertArrayToString1(HeaderColsArray)
                    'Here we will find what letters are in our returned set
                    Dim iLetterLocation As Integer
                    Dim LayoutCols(HeaderRowArray.Length - 1) As Integer
                    Dim sFindLetter As String
                    For j = 0 To HeaderRowArray.Length - 1
                        sFindLetter = Convert.ToString(HeaderRowArray.GetValue(j))
                        iLetterLocation = InStr(sLeftHand, sFindLetter)
                        ' InStr gives the 1-based place of this letter among the longest layout's
                        ' letters, so subtracting 1 gives its 0-based column in Contents. Example:
                        ' longest letters "PNEZD" and this layout's "ND" give columns 1 and 4. A
                        ' letter missing from the longest layout gives -1 and is not copied, and a
                        ' repeated letter always maps to its first place.
                        LayoutCols.SetValue(iLetterLocation - 1, j)
                    Next
                    LayoutColsArrList.Add(LayoutCols)
                End If
            Next

            ' There is one row per data line collected above and one column per P, N, E, Z or D
            ' field of the longest layout. Cells that no field fills stay Nothing until they are
            ' replaced with "0" below.
            Dim Contents(RecordLines.Length - 1, k - 1), sTarget, sColumnString As String
            Dim LineLayoutFields, LineLayoutCols As Array
            Dim iLayoutNo, iContentsCol As Integer
            For i = 0 To RecordLines.Length - 1
                sColumnString = Convert.ToString(RecordLines.GetValue(i))
                For j = 0 To sRecordCodes.Length - 1
                    sTarget = Convert.ToString(sRecordCodes.GetValue(j))
                    ColumnNo = InStr(sColumnString, sTarget)
                    ' Only an identifier at the very start of the line selects the layout. The
                    ' first match in ValidLines order wins.
                    If ColumnNo = 1 Then
                        iLayoutNo = j
                        Exit For
                    End If
                    ' This test comes after the match test, so a match on the last identifier
                    ' exits before the message. Reaching here means no identifier starts the line,
                    ' and the whole conversion stops with Nothing.
                    If j = sRecordCodes.Length - 1 Then
                        sMessage = "The selected format: " & cbFileFormatInputFile.Text & Chr(13)
                        sMessage = sMessage & "was unable to read the file: " & sInputFileName
                        MessageBox.Show(sMessage, "Conversion Failed", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bTerminateRun = True
                        Return Nothing
                    End If
                Next

                ' FieldsArrayList, StartPosArrayList, LayoutColsArrList and sRecordCodes are
                ' all filled in ValidLines order, so the one index iLayoutNo picks the
                ' matching layout in each.
                LayoutArray = StartPosArrayList.Item(iLayoutNo)
                LineLayoutFields = FieldsArrayList.Item(iLayoutNo)

                For j = 0 To Convert.ToInt32(LineLayoutFields.Length / 2) - 1
                    sTarget = Convert.ToString(LineLayoutFields.GetValue(j, 0))
                    If fcnCheckForValidLetter(sTarget) Then
                        ColumnNo = Convert.ToInt32(LayoutArray.GetValue(j)) 'ColumnNo represents the starting position
                        iColWidth = Convert.ToInt32(LineLayoutFields.GetValue(j, 1)) 'stores the width of the column
                        ' Fields with other letters are not copied, but their widths still count
                        ' in the start positions, so later fields keep their true place in the
                        ' line.
                        sExtract = Mid(sColumnString, ColumnNo, iColWidth)
                        LineLayoutCols = LayoutColsArrList.Item(iLayoutNo)
                        ' iPosition counts only the valid-letter fields seen so far on this line.
                        ' That is the same order fcnReturnValidLetters used to build
                        ' LineLayoutCols, so the two stay in step only while both skip the same
                        ' letters.
                        iContentsCol = Convert.ToInt32(LineLayoutCols.GetValue(iPosition)) 'Store value and location
                        If iContentsCol >= 0 Then Contents.SetValue(sExtract, i, iContentsCol)
                        iPosition = iPosition + 1
                    End If
                Next
                iPosition = 0
            Next

            Dim ReturnArray As Array
            ReturnArray = fcnReplaceNothingValues(Contents, "0")
            Return ReturnArray

        End If
    End Function

    Public Function fcnReplaceNothingValues(ByVal MyArray As System.Array, ByVal ReplaceString As String) As Array
        'replaces null values
        Dim i, j, k, m As Integer
        Dim NewArray(,) As String
        Dim sInput As String


        Try
            k = MyArray.GetUpperBound(0) + 1
            ' Rows come from the first dimension and columns from Length divided by rows, so
            ' MyArray must be two-dimensional. An array with zero rows gives 0/0, which CInt
            ' rejects, and ends in the Catch.
            j = CInt(MyArray.Length / k)
            ReDim NewArray(k - 1, j - 1)
            For i = 0 To k - 1
                For m = 0 To j - 1
                    sInput = Convert.ToString(MyArray.GetValue(i, m))
                    ' Convert.ToString gives "" for Nothing, so both empty and Nothing cells
                    ' receive ReplaceString.
                    If sInput = "" Then
                        sInput = ReplaceString
                    End If
                    NewArray.SetValue(sInput, i, m)
                Next
            Next
            Return NewArray

        Catch exc As Exception
            bTerminateRun = True
            Dim sMessage As String
            sMessage = "Error occures in the file format."
            MessageBox.Show(sMessage, "Unknown File Format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End Try

    End Function


    Public Function fcnReturnValidLetters(ByVal MyArray As System.Array, _
        ByVal LetterPosition As Integer) As Array
        'this function finds alphabets and moves them to the beginning of the array set
        Dim RowLetter As String
        Dim i, Count As Integer
        Dim NoOfRows As Integer
        Dim NewArray(0) As String

        ' Length divided by Rank gives the row count only for the n-by-2 arrays built from the
        ' format file: 2n cells over rank 2 give n rows.
        NoOfRows = Convert.ToInt32(MyArray.Length / MyArray.Rank)
        For i = 0 To NoOfRows - 1
            RowLetter = Convert.ToString(MyArray.GetValue(i, LetterPosition))
            If fcnCheckForValidLetter(RowLetter) Then
                ReDim Preserve NewArray(Count)
                NewArray.SetValue(RowLetter, Count)
                Count = Count + 1
            End If
        Next
        ' With no valid letter the result still has one element, and that element is Nothing.
        Return NewArray

    End Function


    Public Function fcnCheckForValidLetter(ByVal Letter As String) As Boolean
        'validates whether an alphabet is contained in the set of permissible letters

        If Letter = "P" Or Letter = "N" Or Letter = "E" Or _
            Letter = "Z" Or Letter = "D" Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Function fcnConvertArrayToString(ByVal MyArray As System.Array) As String
        'Takes an array of letters and puts them in a string with commas separating each in the string
        Dim i, j, RankNum As Integer
        RankNum = MyArray.Rank
        Dim Num As Integer
        ' This relies on the same n-by-2 shape as fcnReturnValidLetters. Example: rows (P,3) and
        ' (N,5) give "P,3,N,5," with a trailing comma.
        Num = CInt(MyArray.Length / RankNum)
        Dim MyString As String = ""
        For i = 0 To Num - 1
            For j = 0 To RankNum - 1
                MyString = MyString & Convert.ToString(MyArray.GetValue(i, j)) & ","
            Next
        Next
        Return MyString
    End Function


    Public Function fcnConvertArrayToString1(ByVal MyArray As System.Array) As String
        'Takes an array of letters and puts them together in a string
        Dim i As Integer
        Dim MyString As String = ""
        For i = 0 To MyArray.Length - 1
            ' Elements are joined with no separator, so P, N, D give "PND". Nothing adds no
            ' characters, so InStr positions on the result match array indexes only while every
            ' element is one character.
            MyString = MyString & Convert.ToString(MyArray.GetValue(i))
        Next
        Return MyString
    End Function

    Public Function fcnTrimArray(ByVal CheckArray As System.Array, ByVal MyArray As System.Array) As Array
        'this is a special sub for files such as the Fidessa 5-day files
        Dim NewArray(,) As String
        Dim CheckString As String
        Dim i, j, CheckLength As Integer
        CheckLength = CheckArray.Length
        CheckString = Convert.ToString(CheckArray.GetValue(CheckLength - 1))
        ' The last column is dropped only when the last check entry is ">", keeping CheckLength -
        ' 1 columns. Any other value returns Nothing.
        If CheckString = ">" Then
            ReDim NewArray(MyArray.GetUpperBound(0), CheckLength - 2)
            For i = 0 To MyArray.GetUpperBound(0)
                For j = 0 To (CheckArray.GetUpperBound(0) - 1)
                    NewArray.SetValue(Convert.ToString(MyArray.GetValue(i, j)), i, j)
                Next
            Next
            Return NewArray
        End If

    End Function

    Public Function fcnTrimArray(ByVal MyArray As System.Array) As Array
        'this sub eliminates blank rows in a CSV file, passed MyArray
        'in this form: MyArray(0...999, 0...63) as string
        '2-dimensional array
        Dim NoOfCols, NoOfRows As Integer
        Dim NewArray(,) As String
        Dim RowNum, ColumnNum As Integer
        Dim sInputString As String
        Dim EntryInRow As Integer = 0 'a counter
        NoOfRows = MyArray.GetUpperBound(0) + 1 'returns number of rows
        NoOfCols = CInt(MyArray.Length / NoOfRows)
        Dim RowList(NoOfRows - 1) As Integer
        Dim Row As Integer
        For RowNum = 0 To NoOfRows - 1
            For ColumnNum = 0 To NoOfCols - 1
                sInputString = Convert.ToString(MyArray.GetValue(RowNum, ColumnNum))
                If sInputString <> "" Then
                    'a spreadsheet with no data is assumed to not have any contents
                    'the data has to be somewhere in the spreadsheet.
                    'so if the current cell tested is not empty, then mark that row as to be kept
                    RowList.SetValue(1, RowNum)
                    Exit For
                End If
            Next
        Next

        'count the rows to keep
        For RowNum = 0 To NoOfRows - 1
            If CInt(RowList.GetValue(RowNum)) = 1 Then
                EntryInRow = EntryInRow + 1
            End If
        Next

        ' If every row is blank, EntryInRow is 0 and the result has zero rows. Kept rows stay in
        ' their original order.
        ReDim NewArray(EntryInRow - 1, NoOfCols - 1)

        Dim bKeepRow As Boolean 'store those rows we want to keep

        For RowNum = 0 To NoOfRows - 1
            If CInt(RowList.GetValue(RowNum)) = 1 Then
                bKeepRow = True
            Else
                bKeepRow = False
            End If
            For ColumnNum = 0 To NoOfCols - 1
                sInputString = Convert.ToString(MyArray.GetValue(RowNum, ColumnNum))
                If bKeepRow Then
                    NewArray.SetValue(sInputString, Row, ColumnNum)
                End If
            Next
            If bKeepRow Then
                Row = Row + 1
            End If
        Next
        Return NewArray
    End Function


    Public Function fcnTrimArray(ByVal LetterCodes As String, ByVal ColKeys As System.Array, _
        ByVal Contents As System.Array) As Array
        'Removes columns designated for removal from the input data
        'Passes in ToValidLetters parameter area
        'LetterCode is the format string for the input format picked in by user
        'ColKeys are parameters controlling which column to keep or eliminate

        Dim i, j, NoOfKeys, NoOfRows, ColCount As Integer
        Dim HolderString, IsOrIsnt As String
        Dim NewArray(,) As String
        NoOfRows = Contents.GetUpperBound(0) + 1 'number of rows--Note this is the input data
        ' The output width comes from LetterCodes, not from how many keys are "1". Kept columns
        ' are packed to the left, and any unfilled trailing cells stay Nothing.
        ColCount = fcnNumberOfFileColumns(LetterCodes, False)
        NoOfKeys = ColKeys.GetUpperBound(0) + 1 'Note this is from ToValidLetters parameter area
        'Note each letter represents a column of input data.  ColKeys are parameter codes telling which column
        'to keep or delete
        Dim CKCounter As Integer
        ReDim NewArray(NoOfRows - 1, ColCount - 1)
        For j = 0 To NoOfRows - 1
            CKCounter = 0 'used for column keys that have no data to eliminate
            For i = 0 To NoOfKeys - 1
                'ColKeys are parameter codes telling which column to keep or delete
                '1=keep
                '(space)=eliminate
                IsOrIsnt = Convert.ToString(ColKeys.GetValue(i))
                If IsOrIsnt = "1" Then
                    'store the column value that is to be kept
                    HolderString = Convert.ToString(Contents.GetValue(j, i))
                    NewArray.SetValue(HolderString, j, CKCounter)
                    CKCounter = CKCounter + 1
                End If 'column value that is to be kept
            Next 'next column parameter key
        Next
        Return NewArray 'converted data to specified format
    End Function

    Public Function fcnTrimArraySpaces(ByVal MyArray As System.Array) As Array
        'this sub eliminates leading and trailing blanks from data
        'in the contents array
        Dim NoOfCols, NoOfRows As Integer
        Dim NewArray(,) As String
        Dim RowNum, ColumnNum As Integer
        Dim sInputString As String
        Try
            NoOfRows = MyArray.GetUpperBound(0) + 1 'returns number of rows
            NoOfCols = CInt(MyArray.Length / NoOfRows)
            ReDim NewArray(NoOfRows - 1, NoOfCols - 1)
            For RowNum = 0 To NoOfRows - 1
                For ColumnNum = 0 To NoOfCols - 1
                    'loops through array and removes all leading and trailing blanks
                    'from elements
                    sInputString = Convert.ToString(MyArray.GetValue(RowNum, ColumnNum))
                    sInputString = Trim(sInputString)
                    NewArray.SetValue(sInputString, RowNum, ColumnNum)
                Next
            Next

            Return NewArray

        Catch exc As Exception
            bTerminateRun = True
            ' On failure the input comes back untrimmed and bTerminateRun is set.
            Return MyArray
        End Try
    End Function

    Public Function fcnExtractFieldFixedWidth(ByVal Line As String, ByVal ColCode As System.Array, _
        ByVal ColumnNo As Integer) As String
        'This function extracts columns based on column code array explicitly entered.
        'Each element of column code array specifies the width of the data element contained
        'the Line string.

        Dim i, j, GrandTotColCodes, ColWidth As Integer
        ColWidth = Convert.ToInt32(ColCode.GetValue(ColumnNo))
        GrandTotColCodes = ColCode.Length 'returns number of letter codes returned
        If ColumnNo = 0 Then
            i = 0
        Else
            For j = 0 To GrandTotColCodes - 1
                If j = ColumnNo Then
                    Exit For
                End If
                ' The start is the sum of all widths before ColumnNo, and Mid is 1-based, hence i
                ' + 1. Example: widths 3, 5, 2 and ColumnNo 2 give Mid(Line, 9, 2). Past the end
                ' of Line, Mid returns a shorter or empty string.
                i = i + Convert.ToInt32(ColCode.GetValue(j))
            Next
        End If

        Dim ExtractLine As String

        ExtractLine = VB.Mid(Line, i + 1, ColWidth)
        Return ExtractLine
    End Function

    Public Function fcnNoOfLinesInFile(ByVal FileName As String) As Integer
        'count the lines in the import file that are used to determine
        'the size of the tempfile
        Dim iLineCount As Integer
        Dim sLine As String

        Dim myStreamReader As New StreamReader(FileName)
        Do
            sLine = myStreamReader.ReadLine()
            ' Blank lines are not counted. At end of file sLine is Nothing, which VB compares
            ' equal to "", so that read is not counted either.
            If sLine <> "" Then
                iLineCount = iLineCount + 1
            End If
        Loop Until sLine Is Nothing  'note this is an end of file loop

        myStreamReader.Close()

        Return iLineCount

    End Function
    ''' <summary>
    ''' FieldNo is 0-based, and DelimiterNo is a character code passed to Chr. Example: "a,b,c" with
    ''' FieldNo 1 and 44 gives "b".
    ''' </summary>
    Public Function fcnExtractField(ByVal Line As String, _
        ByVal FieldNo As Integer, _
        ByVal DelimiterNo As Integer, _
        ByVal TotalNoOfFields As Integer) As String
        'Gets the content in the delimited column of interest

        Dim Length As Integer 'length of the entire line of data
        Dim StartPosition As Integer
        Dim i As Integer
        Dim MyChar As String
        Dim Field As String
        Dim ShortField As String
        Dim CurrPosDelim As Integer

        Length = Len(Line)

        For i = 1 To Length
            MyChar = Mid(Line, i, 1)
            If MyChar = Chr(DelimiterNo) Then
                If FieldNo = CurrPosDelim Then
                    ' When the requested field is the last of TotalNoOfFields, the rest of the
                    ' line is returned, later delimiters included. Example: "a,b,c" with a total
                    ' of 2 and FieldNo 1 gives "b,c".
                    If CurrPosDelim = TotalNoOfFields - 1 Then
                        Field = Mid(Line, StartPosition + 1, Length - StartPosition)
                        Return Field
                    End If
                    ShortField = Mid(Line, StartPosition + 1, i - StartPosition - 1)
                    Return ShortField
                Else
                    CurrPosDelim = CurrPosDelim + 1
                    StartPosition = i
                End If
            Else
                ' The last field has no closing delimiter, so it is returned when the scan reaches
                ' the end of the line. A line ending in a delimiter gives "" for the field after
                ' it.
                If i = Length Then
                    Dim LastField As String
                    LastField = Mid(Line, StartPosition + 1, i - StartPosition)
                    Return LastField
                End If
            End If
        Next
        Return ""

    End Function


    Public Function fcnExtractField(ByVal Line As String, _
        ByVal FieldNo As Integer, _
        ByVal DelimiterNo As Integer) As String
        'Gets the content in the delimited column of interest
        Dim Length As Integer 'length of the entire line of data
        Dim StartPosition As Integer
        Dim i As Integer
        Dim MyChar As String
        Dim Field As String
        Dim ShortField As String
        Dim CurrPosDelim As Integer
        Dim TotalNoOfFields As Integer

        Length = Len(Line)
        ' With no delimiter, TotalNoOfFields is 0, so the remainder branch never applies, and
        ' FieldNo 0 returns the whole line from the end-of-line branch.
        TotalNoOfFields = fcnTotalNoOfFields(Line, DelimiterNo)
        For i = 1 To Length
            MyChar = Mid(Line, i, 1)
            If MyChar = Chr(DelimiterNo) Then
                If FieldNo = CurrPosDelim Then
                    If CurrPosDelim = TotalNoOfFields - 1 Then
                        Field = Mid(Line, StartPosition + 1, Length - StartPosition)
                        Return Field
                    End If
                    ShortField = Mid(Line, StartPosition + 1, i - StartPosition - 1)
                    Return ShortField
                Else
                    CurrPosDelim = CurrPosDelim + 1
                    StartPosition = i
                End If
            Else
                If i = Length Then
                    Dim LastField As String
                    LastField = Mid(Line, StartPosition + 1, i - StartPosition)
                    Return LastField
                End If
            End If
        Next
        Return ""

    End Function


    Public Function fcnTotalNoOfFields(ByVal Line As String, ByVal DelimiterNo As Integer) As Integer
        'Counts total number of fields in a line of data
        Dim Length As Integer 'length of the entire line of data
        Dim i As Integer
        Dim MyChar As String
        Dim TotalNoOfFieldsZero As Integer
        Length = Len(Line)

        For i = 1 To Length
            MyChar = Mid(Line, i, 1)
            If MyChar = Chr(DelimiterNo) Then
                TotalNoOfFieldsZero = TotalNoOfFieldsZero + 1
            End If
        Next
        ' A line without the delimiter counts as 0 fields, not 1. Example: "a,b,c" gives 3 and
        ' "abc" gives 0.
        If TotalNoOfFieldsZero <> 0 Then
            TotalNoOfFieldsZero = TotalNoOfFieldsZero + 1
            Return TotalNoOfFieldsZero
        Else
            Return 0

        End If
    End Function


    Public Function fcnFormatLettersInput(ByVal Format As String) As String
        'this is a function that returns the correct column order for the input sets

        'used for putting the input and output format settings into the correct order

        Dim LetterValues As String
        Dim LetterValues2 As String

        LetterValues = fcnInStringFile(sFullPathFormatFileName, Format, True, 1)
        LetterValues2 = objTextHelpers.fcnInStringChar(LetterValues, ":", 2, Chr(34), 1)
        LetterValues2 = objTextHelpers.fcnCleanString(LetterValues2, ":")

        Return LetterValues2
    End Function

    Public Function fcnCheckInputOutputFormats(ByVal InputArray As Array, ByVal OutputArray As System.Array) As Boolean
        'this function returns true if input and output formats chosen by use
        'correspond with the actual input file and the allowed output file formats

        Dim bFound As Boolean
        Dim iLenInputArray, iLenOutputArray As Integer
        Dim l, m As Integer
        Dim sCheckOutput, sCheckInput As String
        Try

            iLenInputArray = InputArray.Length
            iLenOutputArray = OutputArray.Length
            ' Every output entry must appear in InputArray under exact comparison. An empty
            ' OutputArray returns True, and an empty InputArray fails any non-empty one.
            For l = 0 To iLenOutputArray - 1
                sCheckOutput = Convert.ToString(OutputArray.GetValue(l))
                For m = 0 To iLenInputArray - 1
                    sCheckInput = Convert.ToString(InputArray.GetValue(m))
                    If sCheckInput = sCheckOutput Then
                        bFound = True
                        Exit For
                    Else
                        bFound = False
                    End If
                Next
                If Not (bFound) Then
                    Return False
                End If
            Next
            Return True

        Catch exc As Exception
            bTerminateRun = True
            Return False
        End Try

    End Function
    Public Function fcnBaseDirPath(ByVal FileName As String) As String
        'this function takes a filename delimited with \ with its path
        'and returns its path, ending with \

        Dim ThisChar As String
        Dim i, FullLen, ParseLen, AscCode As Integer
        Dim dir As String
        FullLen = FileName.Length
        For i = 1 To FullLen
            ThisChar = Mid(FileName, i, 1)
            AscCode = Asc(ThisChar)
            ' 92 is the character code of "\", so ParseLen ends at the last backslash. Example:
            ' "C:\data\in.txt" gives "C:\data\". A name with no backslash gives "".
            If AscCode = 92 Then
                ParseLen = i
            End If
        Next
        ' The length works out to ParseLen, so the path keeps its trailing backslash.
        dir = Microsoft.VisualBasic.Left(FileName, (FullLen - (FullLen - ParseLen)))
        Return dir
    End Function

    Public Function fcnCalculateFW_ColWidths(ByVal ColumnArray As System.Array) As System.Array
        'calculates the starting position of columns for fixed width formats
        'this function takes first element an array of columns width
        'and produces an array of integers corresponding with the length of each array element
        Dim ColumnCode As Integer
        Dim slen, i, ith As Integer
        Dim Columns As String
        Dim Returnstring As String
        Dim achar As String
        Dim IntegerArray() As Integer

        ColumnCode = ColumnArray.Length
        ReDim IntegerArray(ColumnCode - 1)
        For i = 0 To ColumnCode - 1
            Columns = Convert.ToString(ColumnArray.GetValue(i))
            slen = Len(Columns)
            Returnstring = ""
            For ith = 1 To slen
                achar = Mid(Columns, ith, 1)
                ' Only characters IsNumeric accepts are kept, so "P12" becomes 12. An empty
                ' element leaves its slot at 0, and an element with no digit hands "" to
                ' Convert.ToInt32, which throws.
                If IsNumeric(achar) Then
                    Returnstring = Returnstring & achar
                End If
                If ith = slen Then
                    IntegerArray.SetValue(Convert.ToInt32(Returnstring), i)
                End If
            Next
        Next
        Return IntegerArray
    End Function

    Public Function fcnInString(ByVal LongString As String, _
        ByVal SearchString As String, _
        ByVal NumberOfEndMarkerSearches As Integer, _
        Optional ByVal EndMarker As String = "") As String
        'this function chops out the piece of the target string positioned at
        'the end of the search string

        Dim AnEndMarker As String

        Dim FromStringStart As Integer
        Dim EndOfStringLen As Integer
        Dim SearchLen As Integer
        Dim i As Integer
        Dim EndMarkerCount As Integer

        FromStringStart = InStr(LongString, SearchString)

        EndOfStringLen = Len(LongString)
        SearchLen = Len(SearchString)

        ' Zero searches, or a SearchString that does not occur, returns "". An empty EndMarker
        ' returns everything after SearchString. Otherwise the text runs up to the Nth EndMarker,
        ' and "" comes back when fewer than N are found.
        If NumberOfEndMarkerSearches = 0 Or FromStringStart = 0 Then
            Return ""
        ElseIf EndMarker = "" Then
            AnEndMarker = Mid(LongString, FromStringStart + SearchLen, EndOfStringLen)
            Return AnEndMarker
        Else
            For i = FromStringStart + SearchLen To EndOfStringLen
                AnEndMarker = Mid(LongString, i, 1)
                If AnEndMarker = EndMarker Then
                    EndMarkerCount = EndMarkerCount + 1
                    If NumberOfEndMarkerSearches = EndMarkerCount Then
                        Dim ReturnedString As String
                        ' The result starts right after SearchString and excludes the EndMarker
                        ' itself.
                        ReturnedString = Mid(LongString, FromStringStart + SearchLen, i - FromStringStart - SearchLen)
                        Return ReturnedString
                    End If
                End If
            Next
            Return ""
        End If

    End Function

#End Region
End Class
