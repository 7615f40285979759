' Provides the form's text-search helpers and its keyboard navigation. fcnInString2 searches one
' string, while the fcnInStringFile overloads and fcnInStringFileExtract read a file line by line
' with a StreamReader and close it before returning. For keys, ProcessCmdKey sends Up/Down to the
' combobox cycling subs and consumes them, and ProcessDialogKey sends Enter to subReturnPressed.
' subReturnPressed finds the focused control in fcnCollection and then tabs on, runs a button
' handler, or stores a combobox in cbComboBox and starts Timer1, whose tick drops that combobox
' down. Option Strict Off lets the untyped Collection items be assigned straight to ComboBox and
' Control loop variables.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Collections.ObjectModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns text around the Nth occurrence of a single character SearchChar. Each position is
    ''' compared one character at a time through Mid, so SearchChar is matched as one character.
    ''' With EndMarker set, the result needs an EndMarker after the Nth occurrence, or the function
    ''' returns "".
    ''' </summary>
    Function fcnInString2(ByVal LongString As String, ByVal SearchChar As String, ByVal NumberOfSearches As Integer, Optional ByVal EndMarker As String = "", Optional ByVal ReturnLeftCharacters As Boolean = False) As String
        Dim EndMarkerPos As Integer
        Dim i As Integer
        Dim FoundPos As Integer
        Dim StringTemp As String
        Dim NumFound As Integer
        Dim LenLongString As Integer
        Dim strAnswer As String
        Dim strAnswer2 As String

        ' FoundPos is where the first occurrence is, so the scan below starts there instead of at
        ' position 1.
        FoundPos = InStr(LongString, SearchChar)
        LenLongString = Len(LongString)
        ' Zero searches or no occurrence at all gives "" straight away. A negative
        ' NumberOfSearches never equals the count and also ends in "".
        If NumberOfSearches = 0 Or FoundPos = 0 Then
            fcnInString2 = ""
            Exit Function
        End If

        ' NumFound counts matches from FoundPos onward. Once it passes NumberOfSearches it can
        ' never equal it again, so later occurrences are ignored.
        For i = FoundPos To LenLongString
            StringTemp = Mid(LongString, i, 1)
            If StringTemp = SearchChar Then
                NumFound = NumFound + 1

                If NumberOfSearches = NumFound Then
                    If EndMarker <> "" Then
                        ' Example: "a,b,c;d" with SearchChar ",", N=2 and EndMarker ";" finds the
                        ' second comma at 4 and ";" at 6. That gives Mid(s,5,1)="c", or "a,b" when
                        ' ReturnLeftCharacters is True.
                        For EndMarkerPos = i + 1 To LenLongString
                            StringTemp = Mid(LongString, EndMarkerPos, 1)
                            If StringTemp = EndMarker Then
                                If ReturnLeftCharacters = False Then
                                    strAnswer = Mid(LongString, i + 1, EndMarkerPos - i - 1)
                                    fcnInString2 = strAnswer
                                Else
                                    strAnswer = Mid(LongString, 1, i - 1)
                                    fcnInString2 = strAnswer
                                End If
                                Exit Function
                            End If
                        Next EndMarkerPos
                    ElseIf ReturnLeftCharacters = False Then
                        ' A length of LenLongString goes past the end, and Mid clips it, so this
                        ' returns everything after the Nth character. For "a,b,c" with N=1 that is
                        ' "b,c".
                        strAnswer2 = Mid(LongString, i + 1, LenLongString)
                        fcnInString2 = strAnswer2
                        Exit Function
                    Else
                        strAnswer = Mid(LongString, 1, i - 1)
                        fcnInString2 = strAnswer
                        Exit Function
                    End If
                End If
            End If
        Next i
        ' Reached when there are fewer than N occurrences, or when no EndMarker follows the Nth
        ' one.
        fcnInString2 = ""
    End Function
    ''' <summary>
    ''' Finds the NumberOfSearches-th line containing SearchString and returns the text after it.
    ''' When EndCharacter is given, the text is cut just before the NoOfEndChar-th EndCharacter on
    ''' that same line. Only the line holding the Nth match is used. If it lacks enough end
    ''' characters, the count has already passed N and the result is "".
    ''' </summary>
    Function fcnInStringFile(ByVal FileName As String, ByVal SearchString As String, Optional ByVal NumberOfSearches As Integer = 1, Optional ByVal StartReadingNo As Integer = 1, Optional ByVal EndCharacter As String = "", Optional ByVal NoOfEndChar As Integer = 1) As String
        '---------------------------------------------------------------
        ' PURPOSE:  To scan text file and look for search strings
        '---------------------------------------------------------------
        Dim i As Integer, lnglineLen As Integer, NumFound As Integer, SearchLen As Integer, testchar As String
        Dim lngFoundPos As Integer, Line As String, strAnswer As String, LastSearch As Integer
        Dim NumEndFound As Integer

        Dim rdFile As StreamReader = New StreamReader(FileName)

        '---------get first search
        SearchLen = Len(SearchString)
GetNextLine:
        Line = rdFile.ReadLine
        lnglineLen = Len(Line)
        ' At end of file ReadLine gives Nothing. Len and InStr treat that as empty and give 0, so
        ' the match test falls through to the Nothing check below.
        lngFoundPos = InStr(Line, SearchString)

        If lngFoundPos > 0 Then
            NumFound = NumFound + 1     'found against - check if it's the one we want
            '---number found --
            If NumFound = NumberOfSearches Then     'have found the required entry
                ' --- Return if reading to end of line
                If EndCharacter = "" Then
                    rdFile.Close()
                    ' Example: line "NAME=abc;def;" with SearchString "NAME=" gives lngFoundPos 1
                    ' and SearchLen 5. The length is 13-1-5+1=8, which returns "abc;def;".
                    strAnswer = Mid(Line, lngFoundPos + SearchLen, lnglineLen - lngFoundPos - SearchLen + 1)
                    Return strAnswer
                End If

                ' Scanning for end characters starts just after the search string, so end
                ' characters inside or before it are not counted.
                LastSearch = lngFoundPos + SearchLen
                For i = LastSearch To lnglineLen    '---- start searching
                    testchar = Mid(Line, i, 1)
                    ' ----- Search for the Last character
                    If testchar = EndCharacter Then
                        NumEndFound = NumEndFound + 1
                        If NoOfEndChar = NumEndFound Then    '---Count the number of End Markers
                            ' With the same line, EndCharacter ";" and NoOfEndChar 2, the second
                            ' ";" is at 13. Mid(line,6,13-6) returns "abc;def".
                            strAnswer = Mid(Line, lngFoundPos + SearchLen, i - (lngFoundPos + SearchLen))
                            rdFile.Close()
                            Return strAnswer  '---- return string
                        End If
                    End If
                Next
            End If
        End If
        ' This is the only exit for a file without the Nth match. Each line that is not Nothing
        ' jumps back to read the next one.
        If Line Is Nothing Then
            rdFile.Close()                    ' ---- close file
            Return ""                       '---- return blank
        Else
            GoTo GetNextLine
        End If

    End Function
    ''' <summary>
    ''' Works like the overload above, but lines starting with ";" are skipped and neither counted
    ''' nor returned. When ReadEntireLine is True, the whole matching line is returned instead of
    ''' the text after SearchString.
    ''' </summary>
    Function fcnInStringFile(ByVal FileName As String, ByVal SearchString As String, ByVal ReadEntireLine As Boolean, Optional ByVal NumberOfSearches As Integer = 1) As String
        Dim lnglineLen As Integer, NumFound As Integer, SearchLen As Integer, testchar As String
        Dim lngFoundPos As Integer, Line As String, strAnswer As String

        Dim rdFile As StreamReader = New StreamReader(FileName)

        '---------get first search
        SearchLen = Len(SearchString)
GetNextLine:
        Line = rdFile.ReadLine
        lnglineLen = Len(Line)
        lngFoundPos = InStr(Line, SearchString)
        testchar = Microsoft.VisualBasic.Left(Line, 1)
        ' A ";" in the first column excludes the line even when SearchString appears later on it,
        ' so those lines do not advance NumFound.
        If lngFoundPos > 0 And testchar <> ";" Then
            NumFound = NumFound + 1     'found against - check if it's the one we want
            '---number found --
            If NumFound = NumberOfSearches Then     'have found the required entry
                ' --- Return if reading to end of line
                If ReadEntireLine = True Then
                    rdFile.Close()
                    Return Line
                End If
                rdFile.Close()
                ' Same slicing as the other overload: everything from just after SearchString to
                ' the end of the line.
                strAnswer = Mid(Line, lngFoundPos + SearchLen, lnglineLen - lngFoundPos - SearchLen + 1)
                Return strAnswer
            End If
        End If
        If Line Is Nothing Then
            rdFile.Close()                    ' ---- close file
            Return ""                       '---- return blank
        Else
            GoTo GetNextLine
        End If
    End Function

    '
    '   This function will return a string array of
    '   all the lines in a given file that have a given
    '   search string.
    Function fcnInStringFileExtract(ByVal FileName As String, ByVal SearchString1 As String, Optional ByVal SearchString2 As String = "", Optional ByVal IgnoreComments As Boolean = False) As System.Array
        Dim testchar As String
        Dim SearchPos As Integer
        Dim Line As String
        ' Array1 is sized to one empty slot before reading. When no line matches, the caller still
        ' gets a one-element array whose element is Nothing.
        Dim Array1() As String
        Dim ArrayPos As Integer
        Dim Ignore As Boolean

        Dim rdFile As StreamReader = New StreamReader(FileName)

        '---------get first search
        ReDim Array1(0)
        Ignore = False
        Do
            Line = rdFile.ReadLine
            ' Ignore is recomputed only when IgnoreComments is True, so otherwise it stays False
            ' and comment lines are collected like any other.
            If IgnoreComments = True Then
                testchar = Microsoft.VisualBasic.Left(Line, 1)
                If testchar = ";" Then
                    Ignore = True
                Else
                    Ignore = False
                End If
            End If
            SearchPos = InStr(Line, SearchString1)
            If SearchPos > 0 Then
                ' With SearchString2 given, a line must contain both strings, in any order.
                If SearchString2 <> "" Then
                    Dim SearchPos2 As Integer
                    SearchPos2 = InStr(Line, SearchString2)
                    If SearchPos2 > 0 And Ignore = False Then
                        ' The array grows by one element for each match, and ArrayPos is always
                        ' the next free index.
                        ReDim Preserve Array1(ArrayPos)
                        Array1.SetValue(Line, ArrayPos)
                        ArrayPos = ArrayPos + 1
                    End If
                Else
                    If Ignore = False Then
                        ReDim Preserve Array1(ArrayPos)
                        Array1.SetValue(Line, ArrayPos)
                        ArrayPos = ArrayPos + 1
                    End If
                End If
            End If
        Loop Until Line Is Nothing
        rdFile.Close()
        fcnInStringFileExtract = Array1

    End Function

    ''' <summary>
    ''' Handles arrow keys before the focused control sees them. keyData is compared whole, so Up or
    ''' Down with a modifier does not match here and goes to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        ' --- Check if key is "Arrow Up" or "Arrow Down"
        Dim WM_KEYDOWN As Integer = &H100
        Dim WM_SYSKEYDOWN As Integer = &H104

        If ((msg.Msg = WM_KEYDOWN) Or (msg.Msg = WM_SYSKEYDOWN)) Then
            Select Case keyData
                Case Keys.Left  ' Catch left and right
                    ' Returning False without calling the base leaves Left and Right unhandled
                    ' here, so the focused control gets them as ordinary input.
                    Return False
                Case Keys.Right
                    Return False
                Case Keys.Up    ' Catch Up Arrow
                    subArrowUpPressed()
                    ' Returning True consumes the key, so the combobox does not also move its own
                    ' selection after subArrowUpPressed has set it.
                    Return True
                Case Keys.Down
                    subArrowDownPressed()
                    Return True
            End Select
        End If
        ' --- If not an arrow key look for return key
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' Enter without Shift first clicks the form's AcceptButton, if one is set, and then runs
    ''' subReturnPressed. The function value is never assigned on the Enter and Esc paths, so it
    ''' returns False there.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        '   Overrides the "Enter" and "Esc" buttons to emulate
        '   Return key tab

        If (keyData And Keys.KeyCode) = Keys.Enter Then
            If (keyData And Keys.Shift) = 0 Then
                If TypeOf TopLevelControl Is Form Then
                    If CType(TopLevelControl, Form).AcceptButton IsNot Nothing Then
                        CType(TopLevelControl, Form).AcceptButton.PerformClick()
                    End If
                End If
                subReturnPressed()
            Else
                Return False
            End If
        ElseIf (keyData And Keys.Escape) = Keys.Escape Then
            ' Keys.Escape is tested as a bit mask, and the exact comparison below limits the
            ' action to a plain Esc with no modifiers.
            If (keyData And Keys.Escape) = Keys.Escape Then
                If keyData = Keys.Escape Then
                    If TypeOf TopLevelControl Is Form Then
                        If CType(TopLevelControl, Form).CancelButton IsNot Nothing Then
                            CType(TopLevelControl, Form).CancelButton.PerformClick()
                        End If
                    End If
                    subEscPressed()
                End If
            End If
        Else
            ' Only keys other than Enter and Esc-like values get the base dialog-key handling,
            ' such as Tab navigation.
            ProcessDialogKey = MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    ''' <summary>
    ''' Cycles the focused combobox upward. The position comes from FindString on its current text,
    ''' not from SelectedIndex.
    ''' </summary>
    Sub subArrowUpPressed()
        ' ------------------------------------------------------------------------
        '   If combobox has focus and the "Arrow Up" is pressed, the combobox
        '   will move to the next value up.  If top of box, move to bottom of
        '   combobox list
        ' ------------------------------------------------------------------------
        Dim CB_Coll As Collection
        CB_Coll = fcnCB_Collection()
        Dim CB As ComboBox
        Dim intCBIndex As Integer, intCBItemCount As Integer

        ' fcnCB_Collection builds a new collection on every call, and every focused combobox in it
        ' is stepped. The header-row comboboxes are not listed, so Up and Down, which
        ' ProcessCmdKey always consumes, leave them unchanged.
        For Each CB In CB_Coll
            If CB.Focused = True Then
                intCBIndex = CB.FindString(CB.Text)
                intCBItemCount = CB.Items.Count
                ' An index of 0, or -1 when the text matches no item, wraps to the last item. For
                ' example, with 3 items, index 0 selects 2.
                If intCBIndex > 0 Then
                    CB.SelectedIndex = intCBIndex - 1
                Else
                    CB.SelectedIndex = intCBItemCount - 1
                End If
                CB.Focus()
            End If


        Next

    End Sub
    ''' <summary>
    ''' Cycles the focused combobox downward, again locating the current item through FindString on
    ''' its text.
    ''' </summary>
    Sub subArrowDownPressed()
        ' ------------------------------------------------------------------------
        '   If combobox has focus and the "Arrow Down" is pressed, the combobox
        '   will move to the next value down.  If bottom of box, move to top of
        '   combobox list
        ' ------------------------------------------------------------------------
        Dim CB_Coll As Collection
        CB_Coll = fcnCB_Collection()
        Dim CB As ComboBox
        Dim intCBIndex As Integer, intCBItemCount As Integer, intCBIndexNew As Integer
        For Each CB In CB_Coll
            If CB.Focused = True Then
                intCBIndex = CB.FindString(CB.Text)
                intCBItemCount = CB.Items.Count
                ' Example with 3 items: index 2 is not below 2, so selection wraps to 0. Index -1,
                ' where no item matches, also moves to 0.
                If intCBIndex < intCBItemCount - 1 Then
                    intCBIndexNew = intCBIndex + 1
                    CB.SelectedIndex = intCBIndexNew
                Else
                    CB.SelectedIndex = 0
                End If
                CB.Focus()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the first control in fcnCollection that has focus and acts on it by name. The Select
    ''' compares names, so each case relies on the control names matching those in fcnCollection.
    ''' </summary>
    Sub subReturnPressed()
        ' ------------------------------------------------------------------------
        '   First check to see if a command button or cancel button has
        '   the focus - if so "Click" that button
        '   If combobox has focus and return is pressed, the combobox will drop down
        ' ------------------------------------------------------------------------
        Dim ctl_Coll As Collection
        ctl_Coll = fcnCollection()
        Dim ctlFind As Control

        Dim ctlName As String
        Dim blnFocus As Boolean
        ctlName = ""
        blnFocus = False
        ' ctlName keeps the name of the control last examined, and the loop stops at the first
        ' focused one.
        For Each ctlFind In ctl_Coll

            ctlName = ctlFind.Name
            blnFocus = ctlFind.Focused
            If blnFocus = True Then Exit For
        Next
        Select Case ctlName

            Case tbInputFile.Name
                SendKeys.Send("{TAB}")

            Case btnInputFile.Name
                subBtnInputFile_Clicked()

            Case cbFileFormatInputFile.Name
                '----- The operation has to be done via a Timer function, otherwise undesired select events take place
                cbComboBox = cbFileFormatInputFile
                ' The Tick handler reads cbComboBox, so it must be set before Timer1 starts.
                Timer1.Start()

            Case cbHeaderRowInputFile.Name
                SendKeys.Send("{TAB}")

            Case cbXYUnitsInputFile.Name
                cbComboBox = cbXYUnitsInputFile
                Timer1.Start()

            Case cbElevUnitsInputFile.Name
                cbComboBox = cbElevUnitsInputFile
                Timer1.Start()

            Case tbOutputFile.Name
                SendKeys.Send("{TAB}")

            Case btnOutputFile.Name
                subBtnOutputFile_Clicked()

            Case cbFileFormatOutputFile.Name
                cbComboBox = cbFileFormatOutputFile
                Timer1.Start()

            Case cbHeaderRowOutputFile.Name
                SendKeys.Send("{TAB}")

            Case cbDelimiter.Name
                cbComboBox = cbDelimiter
                Timer1.Start()

            Case cbXYUnitsOutputFile.Name
                cbComboBox = cbXYUnitsOutputFile
                Timer1.Start()

            Case cbElevUnitsOutputFile.Name
                cbComboBox = cbElevUnitsOutputFile
                Timer1.Start()

            Case cbXYPrecision.Name
                cbComboBox = cbXYPrecision
                Timer1.Start()

            Case cbElevPrecision.Name
                cbComboBox = cbElevPrecision
                Timer1.Start()

            Case btnConvertFile.Name
                subConvertFile()

            Case btnExit.Name
                Application.Exit()

        End Select

    End Sub
    ''' <summary>
    ''' Sends Tab only if the previous call's recorded time has passed. Calls closer together than
    ''' about 5 ms are then dropped.
    ''' </summary>
    Sub subReturnTimed()
        ' --- This is an alternate method of dealing with the return key when a cmd
        '   button has the focus - the only problem with this is that it depends on
        '   the speed of your machine and needs to be recalibrated (you will need to
        '   do this) if you run the System on another machine or you find that one
        '   level drops into the previous level too fast

        Dim tmDblDiff As Double

        Dim tTime As Date
        Dim tTime2 As Date
        Dim tTimeDbl As Double
        tTime = Now
        ' Converts the clock time to seconds since midnight. For example, 10:00:00.200 becomes
        ' 36000.2.
        tTimeDbl = tTime.Hour * 3600 + tTime.Minute * 60 + tTime.Second + tTime.Millisecond / 1000


        ' dReturnKeyTime is a form field holding the earliest time at which another Tab may be
        ' sent.
        If dReturnKeyTime < tTimeDbl Then SendKeys.Send("{TAB}")

        tTime2 = Now
        tmDblDiff = 5.1
        ' tmDblDiff is added to the milliseconds before dividing by 1000, so the gap is 0.0051 s.
        ' At 36000.2 the next allowed time is 36000.2051.
        dReturnKeyTime = tTime2.Hour * 3600 + tTime2.Minute * 60 + tTime2.Second + (tTime2.Millisecond + tmDblDiff) / 1000

    End Sub

    ''' <summary>
    ''' On Enter, moves focus forward to the next control in tab order that can take focus and is a
    ''' tab stop. fwd is always True here.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' With no child controls, GetNextControl could never return a focusable control and the
        ' loop below would not end.
        If (Controls.Count = 0) Then
            Exit Sub
        End If
        If (e.KeyCode = Keys.Enter) Then
            Dim t As Control = ActiveControl
            Dim fwd As Boolean = (e.KeyCode = Keys.Enter)
            ' When GetNextControl returns Nothing at the end of the tab order, the next call with
            ' Nothing starts again from the first control, so the search wraps around.
            Do
                t = GetNextControl(t, fwd)
                If Not t Is Nothing AndAlso t.CanFocus AndAlso t.TabStop Then
                    t.Focus()
                    Exit Do
                End If
            Loop
        End If
    End Sub
    Sub subEscPressed()

    End Sub
    ''' <summary>
    ''' Lists every control that subReturnPressed can act on. The order sets which focused control
    ''' is found first.
    ''' </summary>
    Function fcnCollection() As Collection
        fcnCollection = New Collection
        fcnCollection.Add(tbInputFile)
        fcnCollection.Add(btnInputFile)
        fcnCollection.Add(cbFileFormatInputFile)
        fcnCollection.Add(cbHeaderRowInputFile)
        fcnCollection.Add(cbXYUnitsInputFile)
        fcnCollection.Add(cbElevUnitsInputFile)
        fcnCollection.Add(tbOutputFile)
        fcnCollection.Add(btnOutputFile)
        fcnCollection.Add(cbFileFormatOutputFile)
        fcnCollection.Add(cbHeaderRowOutputFile)
        fcnCollection.Add(cbDelimiter)
        fcnCollection.Add(cbXYUnitsOutputFile)
        fcnCollection.Add(cbElevUnitsOutputFile)
        fcnCollection.Add(cbXYPrecision)
        fcnCollection.Add(cbElevPrecision)
        fcnCollection.Add(btnConvertFile)
        fcnCollection.Add(btnExit)


    End Function
    ''' <summary>
    ''' Lists only the comboboxes the arrow-key subs step through. A combobox left out here ignores
    ''' Up and Down, because ProcessCmdKey still consumes those keys.
    ''' </summary>
    Function fcnCB_Collection() As Collection
        fcnCB_Collection = New Collection
        fcnCB_Collection.Add(cbFileFormatInputFile)
        fcnCB_Collection.Add(cbXYUnitsInputFile)
        fcnCB_Collection.Add(cbElevUnitsInputFile)
        fcnCB_Collection.Add(cbFileFormatOutputFile)
        fcnCB_Collection.Add(cbDelimiter)
        fcnCB_Collection.Add(cbXYUnitsOutputFile)
        fcnCB_Collection.Add(cbElevUnitsOutputFile)
        fcnCB_Collection.Add(cbXYPrecision)
        fcnCB_Collection.Add(cbElevPrecision)
    End Function
    ''' <summary>
    ''' Fires after subReturnPressed has stored a combobox in cbComboBox, so the drop-down opens
    ''' outside the key event that triggered it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        cbComboBox.DroppedDown = True
        ' Stopping here makes each Timer1.Start produce a single drop-down.
        Timer1.Stop()
    End Sub
End Class
