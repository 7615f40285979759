Option Strict On
Imports System.IO
''' <summary>
''' Positions follow the VB runtime: InStr and Mid count from 1, and InStr gives 0 for no match. Mid
''' throws when its start is below 1 or its length is negative, and it stops at the end of the
''' string when the length runs past it.
''' </summary>
Public Class TextHelpers

#Region " String Functions"

    ' PURPOSE: Determine if one string is a substring within another B.
    ' ----------------
    ' PASSED:  LongString  = string tested
    '          SearchString= string searched for
    ' ----------------
    ' RETURNS: True=Substring found.
    '          False=Substring not found.
    Public Function fcnInStringB(ByVal LongString As String, ByVal SearchString As String) As Boolean
        Dim SearchPos As Integer

        ' An empty SearchString counts as found whenever LongString is not empty, since InStr then
        ' returns 1.
        SearchPos = InStr(LongString, SearchString)
        If SearchPos >= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    '*************************************************************
    '*                       fcnInString
    '*
    ' PURPOSE: Determine if one string is a substring within another.
    ' ----------------
    ' PASSED:  LongString           = string tested
    '          SearchString         = string searched for
    '          IncludeSearchString  - True   - Include the search string
    '                               - False  - Return the string after the search string
    ' ----------------
    ' RETURNS: SubString found   - Substring
    '          Never Found       - ""
    Public Function fcnInString(ByVal LongString As String, ByVal SearchString As String, Optional ByVal IncludeSearchString As Boolean = True) As String
        Dim SearchPos As Integer
        Dim LenLongString As Integer
        Dim LenSearchString As Integer
        Dim NewString As String

        ' Example: "Depth: 12.5" with "Depth:" gives the whole string when IncludeSearchString is
        ' True and " 12.5" when False. LenLongString as the length just runs to the end.
        SearchPos = InStr(LongString, SearchString)
        LenLongString = Len(LongString)
        LenSearchString = Len(SearchString)
        ' A missing SearchString and one that ends LongString (with IncludeSearchString False)
        ' both give "", so callers cannot tell them apart.
        If SearchPos = 0 Then Return ""

        ' Return string including starting at the search string.
        If IncludeSearchString Then
            NewString = Mid(LongString, SearchPos, LenLongString)
        Else
            ' Return string after after the search string
            NewString = Mid(LongString, SearchPos + LenSearchString, LenLongString)
        End If
        Return NewString
    End Function
    '*************************************************************
    '*                       fcnInString
    '*
    ' PURPOSE: Return a substring from a string based on a starting search string
    ' NOTE:    A length of the string must be provided
    ' ----------------
    ' PASSED:  LongString    = string tested
    '          SearchString  = string searched for
    '          StartPos      = First character in the SEARCH STRING
    '          Length        = Length of string to return
    ' ----------------
    ' RETURNS: Substring
    Public Function fcnInString(ByVal LongString As String, ByVal SearchString As String, ByVal StartPos As Integer,
                                Optional ByVal Length As Integer = 99) As String
        Dim SearchPos As Integer
        Dim NewString As String

        ' The cut starts StartPos characters after the first character of SearchString and takes
        ' up to Length characters. Example: "ID=AB1234" with "=" and StartPos 1 finds "=" at 3 and
        ' returns "AB1234".
        SearchPos = InStr(LongString, SearchString)

        ' If SearchString is absent, SearchPos is 0, so StartPos is counted from the start of
        ' LongString and must then be 1 or more or Mid throws.
        NewString = Mid(LongString, SearchPos + StartPos, Length)
        Return NewString
    End Function
    '*************************************************************
    '*                       fcnInString
    '*
    ' PURPOSE: Return a substring from selected characters within a string
    '          based on a starting search string and ending character
    ' ----------------
    ' PASSED:  LongString    = string tested
    '          SearchString  = string searched for
    '          StartPos      = First character in the SEARCH STRING
    '          EndChar       = Character to look for to end the string
    '          NoOfEndChars  = Number of the END CHARACTER to find before the end of the
    '                          string ends
    '                          (Use blank to find no of characters)
    ' ----------------
    ' RETURNS: Substring
    Public Function fcnInString(ByVal LongString As String, ByVal SearchString As String, ByVal StartPos As Integer,
                            ByVal EndChar As String, Optional ByVal NoOfEndChars As Integer = 1) As String

        Dim SearchPos As Integer
        Dim LenLongString As Integer
        Dim LenSearchString As Integer
        Dim NewString As String

        ' StartPos is counted from different places in the two branches below: from the end of
        ' SearchString when EndChar is empty, but from its first character when cutting up to
        ' EndChar.
        SearchPos = InStr(LongString, SearchString)
        LenLongString = Len(LongString)
        LenSearchString = Len(SearchString)

        ' Get number of characters from start to end position
        If NoOfEndChars = 0 Then Return ""


        ' Get selected characters between start and end positions
        If EndChar = "" Then
            NewString = Mid(LongString, SearchPos + LenSearchString + StartPos, LenLongString)
            Return NewString
        End If

        ' Return string after starting point up to number of instances on a character
        Dim Ctr As Integer
        Dim Char1 As String
        Dim EndCharNum As Integer
        ' EndChar is counted only after SearchString, and the cut stops before the NoOfEndChars-th
        ' one. Example: "X:12,34,56" with "X:", StartPos 2, "," and 2 finds commas at 5 and 8 and
        ' returns "12,34". Fewer commas than asked for gives "".
        For Ctr = (SearchPos + LenSearchString) To LenLongString
            Char1 = Mid(LongString, Ctr, 1)
            If Char1 = EndChar Then
                EndCharNum += 1
                If NoOfEndChars = EndCharNum Then
                    ' Return Substring
                    Dim NewString1 As String = Mid(LongString, SearchPos + StartPos, Ctr - SearchPos - StartPos)
                    Return NewString1
                End If
            End If
        Next
        Return ""

    End Function
    '*************************************************************
    '*                    fcnInStringCharLt
    '*
    ' PURPOSE: Determine if one string is a substring within another.
    ' ----------------
    ' PASSED:  LongString  = string tested
    '          EndChar     = Stop when this character is found
    '          IncludeEndChar - True - Include the search character
    '                         False - Do not include the search character
    '                         When found return all characters up to and including
    '                         the search string less 1 character.
    ' ----------------
    ' RETURNS: True     = Substring found.  Return string from starting point
    '                     to just before the EndChar
    '          False    = EndChar not found.  Return ""
    Public Function fcnInStringCharLt(ByVal LongString As String, ByVal EndChar As String, Optional ByVal IncludeEndChar As Boolean = False) As String
        ' Returns the text before the first EndChar, or through it when IncludeEndChar is True:
        ' "12.5 ft" with " " gives "12.5" or "12.5 ". EndChar must be exactly one character.
        Dim SearchPos As Integer
        Dim LenLongString As Integer

        ' Test length of search string (must be 1)
        If Len(EndChar) <> 1 Then Return ""

        ' No match
        SearchPos = InStr(LongString, EndChar)
        If SearchPos = 0 Then Return ""

        ' Loop through looking for end character
        Dim Ctr As Integer
        Dim [Char] As String
        Dim NewString As String
        LenLongString = Len(LongString)
        ' Ctr starts on the first EndChar, so the loop always returns on its first pass.
        For Ctr = SearchPos To LenLongString
            [Char] = Mid(LongString, Ctr, 1)
            If [Char] = EndChar Then
                If IncludeEndChar Then
                    NewString = Mid(LongString, 1, Ctr)
                    Return NewString
                Else
                    NewString = Mid(LongString, 1, Ctr - 1)
                    Return NewString
                End If

            End If
        Next
    End Function
    '*************************************************************
    '*                        fcnInStringChar
    '*
    ' PURPOSE: Return string between the first occurrence of a
    '          selected character.
    ' ----------------
    ' PASSED:  LongString  = string tested
    '          SearchChar  = single character searched for
    '          EndChar     = character to find to end the string
    ' ----------------
    ' RETURNS: Substring
    Public Function fcnInStringChar(ByVal LongString As String, ByVal SearchChar As String, ByVal EndChar As String) As String

        ' Both characters must be exactly one long or "" comes back. Only the first SearchChar
        ' matters, since the outer loop starts on it and returns there, and the result begins with
        ' SearchChar itself.
        Dim SearchPos As Integer
        Dim LenLongString As Integer

        ' Test length of search string (must be 1)
        If Len(SearchChar) <> 1 Then Return ""
        If Len(EndChar) <> 1 Then Return ""

        ' No match
        SearchPos = InStr(LongString, SearchChar)
        If SearchPos = 0 Then Return ""

        ' Loop through looking for end character
        Dim Ctr1, Ctr2 As Integer
        Dim [Char] As String
        Dim NewString As String
        LenLongString = Len(LongString)
        ' Find the search character
        For Ctr1 = SearchPos To LenLongString
            [Char] = Mid(LongString, Ctr1, 1)
            ' When the character is found look for the end character
            If [Char] = SearchChar Then
                ' Look for the end character
                For Ctr2 = (Ctr1 + 1) To LenLongString
                    [Char] = Mid(LongString, Ctr2, 1)
                    If [Char] = EndChar Then
                        NewString = Mid(LongString, Ctr1, Ctr2 - Ctr1)
                        Return NewString
                    End If
                Next
                ' End character not found
                NewString = Mid(LongString, Ctr1, LenLongString)
                Return NewString
            End If
        Next
    End Function
    '*************************************************************
    '*                        fcnInStringChar
    '*
    ' PURPOSE: Return substring between starting position and number of search characters
    '          based on a searching number of search characters and a length
    ' ----------------
    ' PASSED:  LongString       = string tested
    '          SearchChar       = character searched for
    '          NoOfSearchChars  = End string when this number of instances of the
    '                             search characters is found
    '          ReturnLength     = Length of string to be returned
    ' ----------------
    ' RETURNS: (substring) from start of string to the end character (not included)
    Public Function fcnInStringChar(ByVal LongString As String, ByVal SearchChar As String,
                                ByVal NoOfSearchChars As Integer, ByVal ReturnLength As Integer) As String
        ' Returns ReturnLength characters starting at the NoOfSearchChars-th SearchChar, which is
        ' included. Example: "A,B,C,D" with ",", 2 and 3 returns ",C,". A SearchChar longer than
        ' one character never equals a single character, so "" comes back; so do a zero count and
        ' a count above the number present.
        Dim SearchPos As Integer
        Dim LenLongString As Integer
        Dim Ctr As Integer
        Dim SearchStringNum As Integer
        Dim [Char] As String
        Dim NewString As String

        SearchPos = InStr(LongString, SearchChar)
        LenLongString = Len(LongString)

        ' Get number of characters from start to end position
        If NoOfSearchChars = 0 Then Return ""
        If SearchPos = 0 Then Return ""

        For Ctr = SearchPos To LenLongString
            [Char] = Mid(LongString, Ctr, 1)
            ' When the character is found look for the end character
            If [Char] = SearchChar Then
                SearchStringNum += 1
                If NoOfSearchChars = SearchStringNum Then
                    NewString = Mid(LongString, Ctr, ReturnLength)
                    Return NewString
                End If
            End If
        Next
        ' End character not found
        Return ""
    End Function
    '*************************************************************
    '*                        fcnInStringChar
    '*
    ' PURPOSE: Return string between a selected search character
    '          base on the number to search for to end the string
    ' ----------------
    ' PASSED:  LongString       = string tested
    '          SearchChar       = character searched for
    '          NoOfSearchChars  = End string when this number of instances of the
    '                             search characters is found
    '          EndChar          = character to be found to end the line
    '          NoOfEndChars     = Number of the END CHARACTER to find before the end of the
    '                             string ends
    '                             (Use blank to find no of characters)
    ' ----------------
    ' RETURNS: (substring) from start of string to the end character (not included)
    Public Function fcnInStringChar(ByVal LongString As String, ByVal SearchChar As String,
                                ByVal NoOfSearchChars As Integer, ByVal EndChar As String, Optional ByVal NoOfEndChars As Integer = 1) As String

        ' Cuts from the NoOfSearchChars-th SearchChar (included) to the NoOfEndChars-th EndChar
        ' after it (excluded). Example: "a|b|c;d;e" with "|", 2, ";" and 2 starts at 4, ends at 8
        ' and returns "|c;d". An empty EndChar, a zero count or too few matches give "".
        Dim SearchPos As Integer
        Dim LenLongString As Integer
        Dim NoOfEndCharsFound As Integer
        Dim Ctr1 As Integer
        Dim StartStringNum As Integer
        Dim [Char] As String
        Dim NewString As String

        SearchPos = InStr(LongString, SearchChar)
        LenLongString = Len(LongString)

        ' Get number of characters from start to end position
        If NoOfSearchChars = 0 Then Return ""
        If SearchPos = 0 Then Return ""

        For Ctr1 = SearchPos To LenLongString
            [Char] = Mid(LongString, Ctr1, 1)
            ' Find the starting point
            If [Char] = SearchChar Then
                StartStringNum += 1
                If NoOfSearchChars = StartStringNum Then
                    If EndChar <> "" Then
                        ' When the character is found look for the end character 
                        For Ctr2 As Integer = (Ctr1 + 1) To LenLongString
                            [Char] = Mid(LongString, Ctr2, 1)
                            ' When the character is found look for the end character
                            If [Char] = EndChar Then
                                NoOfEndCharsFound += 1
                                If NoOfEndChars = NoOfEndCharsFound Then
                                    NewString = Mid(LongString, Ctr1, Ctr2 - Ctr1)
                                    Return NewString
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' End character not found
        Return ""
    End Function
    '*************************************************************
    '*                        fcnInStringChar
    '*
    ' PURPOSE: Return string between a selected search character
    '          base on the number to search for to start and end the string
    ' ----------------
    ' PASSED:  LongString       = string tested
    '          SearchChar       = character searched for
    '          NoOfSearchChars  = End string when this number of instances of the
    '                             search characters is found
    '          StartPos         = First character of the SEARCH STRING
    '          EndChar          = character to be found to end the line
    '          NoOfEndChars     = Number of the END CHARACTER to find before the end of the
    '                             string ends
    '                             (Use blank to find no of characters)
    ' ----------------
    ' RETURNS: (substring) from start of string to the end character (not included)
    Public Function fcnInStringChar(ByVal LongString As String, ByVal SearchChar As String,
                                ByVal NoOfSearchChars As Integer, ByVal StartPos As Integer, ByVal EndChar As String,
                                Optional ByVal NoOfEndChars As Integer = 1) As String

        ' Same search as the overload above, but the cut starts StartPos characters after the
        ' matched SearchChar: the "a|b|c;d;e" example with StartPos 1 returns "c;d", and StartPos
        ' 0 gives the same as the overload above.
        Dim SearchPos As Integer
        Dim LenLongString As Integer
        Dim NoOfEndCharsFound As Integer
        Dim Ctr1 As Integer
        Dim StartStringNum As Integer
        Dim [Char] As String
        Dim NewString As String

        SearchPos = InStr(LongString, SearchChar)
        LenLongString = Len(LongString)

        ' Get number of characters from start to end position
        If NoOfSearchChars = 0 Then Return ""
        If SearchPos = 0 Then Return ""

        For Ctr1 = SearchPos To LenLongString
            [Char] = Mid(LongString, Ctr1, 1)
            ' Find the starting point
            If [Char] = SearchChar Then
                StartStringNum += 1
                If NoOfSearchChars = StartStringNum Then
                    If EndChar <> "" Then
                        ' When the character is found look for the end character 
                        For Ctr2 As Integer = (Ctr1 + 1) To LenLongString
                            [Char] = Mid(LongString, Ctr2, 1)
                            ' When the character is found look for the end character
                            If [Char] = EndChar Then
                                NoOfEndCharsFound += 1
                                If NoOfEndChars = NoOfEndCharsFound Then
                                    ' StartPos must not exceed the distance from SearchChar to the
                                    ' matched EndChar, or the length goes negative and Mid throws.
                                    NewString = Mid(LongString, Ctr1 + StartPos, Ctr2 - Ctr1 - StartPos)
                                    Return NewString
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' End character not found
        Return ""

    End Function
    '*************************************************************
    '*                        fcnInStringFile
    '*
    ' PURPOSE: Check if a string is within a file.  Return the line containing the
    '          string occurs.
    ' ----------------
    ' PASSED:  FileName     - File searched
    '          SearchString - string searched for
    ' ----------------
    ' RETURNS: Text of line where search string was found
    '          ""   -  String not found
    Public Function fcnInStringFile(ByVal FileName As String, ByVal SearchString As String) As String
        Dim SearchPos As Integer
        Dim Line As String

        Using fileReader As System.IO.StreamReader = New StreamReader(FileName)
            Do
                Line = fileReader.ReadLine()
                ' At end of file ReadLine gives Nothing, which InStr treats as an empty string, so
                ' the last pass finds nothing and the Until test ends the loop. Blank lines never
                ' match, even for an empty SearchString.
                SearchPos = InStr(Line, SearchString)
                If SearchPos > 0 Then
                    Return Line
                End If
            Loop Until Line Is Nothing
            fileReader.Close()
        End Using
        Return ""
    End Function
    '*************************************************************
    '*                        fcnInStringFile
    '*
    ' PURPOSE: Check if a string is within a file.  Return the line containing the
    '          string and the No. of lines you want to go down below the seach string.
    ' ----------------
    ' PASSED:  FileName     - File searched
    '          SearchString - string searched for
    '          LineNoMatch  - Matching line to return.
    ' ----------------
    ' RETURNS: Text of line where search string was found
    '          ""   -  String not found
    Public Function fcnInStringFile(ByVal FileName As String, ByVal SearchString As String, ByVal LineMatchNo As Integer) As String
        Dim SearchPos As Integer
        Dim Line As String

        Using fileReader As System.IO.StreamReader = New StreamReader(FileName)
            Do
                Line = fileReader.ReadLine()
                SearchPos = InStr(Line, SearchString)
                If SearchPos > 0 Then
                    ' With no initializer, MatchNo is not reset on each pass and counts matches
                    ' across the whole file; adding "= 0" would leave only LineMatchNo 1 reachable.
                    ' A LineMatchNo of 0 or beyond the match count returns "".
                    Dim MatchNo As Integer
                    MatchNo += 1
                    If LineMatchNo = MatchNo Then
                        Return Line
                    End If
                End If
            Loop Until Line Is Nothing
            fileReader.Close()
        End Using
        Return ""
    End Function
    '*************************************************************
    '*                     fcnCleanString
    '*
    ' PURPOSE: Remove selected characters in a string.  Generally used to convert text to
    '          a entity that can be converted to a number
    '          
    ' ----------------
    ' PASSED:  Text       = Text field to be removed
    '          RemoveChar = Reference to a single character name
    '                       Use,    for a comma removal ($50,000 -> 50000)
    '                       Use    "\" for a " after the phrase " (ex. 8.4" -> 8.4)
    ' ----------------
    ' RETURNS: Text field with the selected character removed
    Public Function fcnCleanString(ByVal Text As String, ByVal RemoveChar As String) As String
        Dim LenText As Integer, Ctr As Integer
        Dim TempString As String, NewString As String
        ' Text is trimmed before removal, so outer spaces always go: " 50,000 " with "," gives
        ' "50000". A RemoveChar longer than one character never equals a single character and
        ' removes nothing.
        TempString = Trim(Text)
        LenText = Len(TempString)

        NewString = ""
        For Ctr = 1 To LenText
            Dim Char1 As String = Mid(TempString, Ctr, 1)
            If Char1 <> RemoveChar Then NewString += Mid(TempString, Ctr, 1)
        Next
        Return NewString
    End Function
#End Region

#Region " Array Functions"
    '*************************************************************
    '*                      fcnCombineArrays2D
    '*
    ' PURPOSE: Combine two arrays with equal columns but possibly different rows
    ' ----------------
    ' PASSED:  MyArray1  - 2D (X,Y) Array of values 
    '          MyArray2  - 2D (X,Y) Array of values 
    '                      (where X are the rows, and Y are the columns)
    ' ----------------
    ' RETURNS: 2-Dimensional Array with the first row and second row
    Public Function fcnCombineArrays2D(ByVal MyArray1 As System.Array,
                                    ByVal MyArray2 As System.Array) As System.Array

        ' Are the arrays 2 Dimensional
        Dim TotalItems1 As Integer
        Dim TotalItems2 As Integer
        ' Reading Length of Nothing throws, so a Nothing argument returns the other array as it
        ' is.
        Try
            TotalItems1 = MyArray1.Length
            'Check that parameter is an array.

        Catch ex As Exception
            Return MyArray2
        End Try

        Try
            TotalItems2 = MyArray2.Length
        Catch ex As Exception
            Return MyArray1
        End Try

        ' Columns are total items over rows of dimension 0: a 3 by 4 table has 12 items, and 12 /
        ' 3 = 4. An empty first array divides 0 by 0 and the conversion throws, so it needs at
        ' least one row.
        Dim Cols As Integer = CType((MyArray1.Length / (MyArray1.GetUpperBound(0) + 1)), Integer)
        Dim Rows1 As Integer = (MyArray1.GetUpperBound(0) + 1)
        Dim Rows2 As Integer = (MyArray2.GetUpperBound(0) + 1)
        ' Example: 3 rows plus 2 rows give a 5 by 4 result, with the second table in rows 3 and 4.
        ' MyArray2 needs at least Cols columns, and values must be strings or Nothing because
        ' SetValue on a String array does not convert.
        Dim TotalRows As Integer = (Rows1 + Rows2)

        ' Dimension the new array
        Dim NewArray(TotalRows - 1, Cols - 1) As String

        ' Fill the first array
        Dim ctr, ctrX, ctrY, ctrX2 As Integer
        For ctrX = 0 To Rows1 - 1
            For ctrY = 0 To Cols - 1
                NewArray.SetValue(MyArray1.GetValue(ctrX, ctrY), ctrX, ctrY)
            Next
        Next
        ' Load the remaining rows of the second array
        For ctrX2 = ctrX To TotalRows - 1
            For ctr = 0 To Cols - 1
                NewArray.SetValue(MyArray2.GetValue(ctrX2 - Rows1, ctr), ctrX2, ctr)
            Next
        Next

        Return NewArray
    End Function
    '*************************************************************
    '*                      fcnCombineArraysOneTo2D
    '*
    ' PURPOSE: Combine a one dimensional array with a column of a
    '          two dimensional array.
    ' ----------------
    ' PASSED:  MyArray1D - One Dimensional Array with text to be added to a column
    '          MyArray2D - 2D (X,Y) Array of values 
    '          StartRow  - First row to add (default 0)
    '          EndRow    - Last row to add (Default to last row)
    '                      (where X are the rows, and Y are the columns)
    ' ----------------
    ' RETURNS: 2-Dimensional Array with the first row and second row
    Public Function fcnCombineArraysOneTo2D(ByVal MyArray1D As System.Array,
                                    ByVal MyArray2D As System.Array,
                                    Optional ByVal StartRow As Integer = 0,
                                    Optional ByVal EndRow As Integer = Integer.MaxValue) As System.Array


        ' The result has one more column than MyArray2D, with MyArray1D in column 0. Rows come
        ' from MyArray1D, so MyArray2D needs at least as many rows. Example: 5 items beside a 5 by
        ' 3 table give a 5 by 4 result. Only rows StartRow to EndRow are filled.
        Dim Cols As Integer = CType((MyArray2D.Length / (MyArray2D.GetUpperBound(0) + 1)), Integer) + 1
        Dim Rows As Integer = (MyArray1D.GetUpperBound(0) + 1)

        ' Dimension the new array
        Dim NewArray(Rows - 1, Cols - 1) As String

        ' Fill the first array
        Dim ctr As Integer
        For ctr = StartRow To Math.Min(EndRow, Rows - 1) ' RowItr =StartRow, up to EndRow, Increase by 1 row
            ' Place record in first column
            NewArray.SetValue(MyArray1D.GetValue(ctr), ctr, 0)
            ' Place each row data in new columns
            For ctr2 As Integer = 1 To Cols - 1
                NewArray.SetValue(MyArray2D.GetValue(ctr, ctr2 - 1), ctr, ctr2)
            Next
        Next

        Return NewArray
    End Function
    '*************************************************************
    '*                      fcnReplaceArrays2D
    '*
    ' PURPOSE: Combine two arrays with equal columns but possibly different rows
    ' ----------------
    ' PASSED:  MyArray1  - 2D (X,Y) Array of values 
    '          MyArray2  - 2D (X,Y) Array of values 
    '                      (where X are the reach rows, and Y are the sounding rows)
    '          RowNo     - Row no to replace the data with
    ' ----------------
    ' RETURNS: MyArray1 with the data from MyArray2 inserted
    Public Function fcnReplaceArrays2D(ByVal MyArray1 As System.Array,
                                    ByVal MyArray2 As System.Array,
                                    ByVal RowNo As Integer) As System.Array

        ' Are the arrays 2 Dimensional
        Dim TotalItems1, TotalItems2 As Integer
        Try
            TotalItems1 = MyArray1.Length
            'Check that parameter is an array.
        Catch ex As Exception
            Return MyArray2
        End Try

        Try
            TotalItems2 = MyArray2.Length
        Catch ex As Exception
            Return MyArray1
        End Try


        ' MyArray2(i) is written to MyArray1(i, RowNo), so dimension 0 must match MyArray2's
        ' length and RowNo must lie within dimension 1. MyArray2 must be one-dimensional, since it
        ' is read with a single index.
        Dim Rows1 As Integer = CType((MyArray1.Length / (MyArray1.GetUpperBound(0) + 1)), Integer)
        Dim Cols As Integer = (MyArray1.GetUpperBound(0) + 1)
        Dim Cols1 As Integer = (MyArray2.GetUpperBound(0) + 1)

        ' The two arrays must have the same number of columns
        If Cols <> Cols1 Then
            Dim Msg As String = "The no. of rows of the two arrays do not match."
            MessageBox.Show(Msg, "Invalid Arrays", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' On a mismatch the message is shown and Nothing is returned.
            Exit Function
        End If

        ' Fill the first array
        Dim ctr As Integer
        Dim Item As String
        For ctr = 0 To Cols - 1
            ' Get the current row value
            Item = Convert.ToString(MyArray2.GetValue(ctr))
            ' ByVal passes the array reference, so MyArray1 is changed in place and the same
            ' object is returned. Values go in as strings, so MyArray1 must hold String or Object
            ' elements.
            MyArray1.SetValue(Item, ctr, RowNo)
        Next

        Return MyArray1
    End Function
#End Region

End Class
