' Displays a text file in a window and lets the user hand its contents on to Excel or to the
' program the system associates with the output file. The caller sets FileName, the window
' position and size, and the Excel properties (xlText, xlColPosition, NoOfColumns, xlDelimiter)
' before the form loads. Load reads the file, copies its text to the clipboard and places the
' window. The Excel export writes xlText to a renamed copy of the output path and has Excel parse
' it as delimited or fixed-width text. The buttons respond to the mouse or to Enter on the focused
' button, and Close writes the window geometry back into the properties for the caller to read.
Imports Microsoft.Office.Interop


Public Class frmViewOutput

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private m_sFileName As String
    Private m_iLineLength As Integer
    Private iMaximumLineLength As Integer
    Private Const iReductionFactor As Integer = 23
    Private dblFactor As Double
    Private iMinimumTextBoxWidth As Integer

    Private m_iXLocation As Integer
    Private m_iYLocation As Integer
    Private m_iFormHeight As Integer
    Private m_iFormWidth As Integer

    ''' <summary>
    ''' This is the text written to the Excel working file, not the displayed file, so the two can
    ''' differ.
    ''' </summary>
    Private m_sxlText As String
    ''' <summary>
    ''' These are column start positions for fixed-width parsing. The array must hold at least
    ''' NoOfColumns + 1 entries, because the export reads indexes 0 through NoOfColumns.
    ''' </summary>
    Private m_xlColPosition() As Integer
    Private m_iNoOfColumns As Integer
    ''' <summary>
    ''' "Comma", "Tab" or "Space" selects Excel's separator; any other value selects none.
    ''' </summary>
    Private m_sDelimiter As String

    Private Const iMinFormWidth As Integer = 350
    Private m_arrOutput As System.Array
    Private iNoOfTabClicks As Integer
    Private m_bFormCancelled As Boolean
    Private sControlFocus As String
    Private bReturnPressed As Boolean


    ''' <summary>
    ''' This must be set before the form loads, because Load opens this path with a StreamReader and
    ''' throws if the file cannot be opened.
    ''' </summary>
    Public Property FileName() As String
        Get
            FileName = m_sFileName
        End Get
        Set(ByVal Value As String)
            m_sFileName = Value
        End Set
    End Property

    Public Property LineWidth() As Integer
        Get
            LineWidth = m_iLineLength
        End Get
        Set(ByVal Value As Integer)
            m_iLineLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Load reads XLocation, YLocation, FormHeight and FormWidth to place the window, and
    ''' subCloseClicked writes them back, so a caller can reopen the window where the user left it.
    ''' </summary>
    Public Property XLocation() As Integer
        Get
            XLocation = m_iXLocation
        End Get
        Set(ByVal Value As Integer)
            m_iXLocation = Value
        End Set
    End Property

    Public Property YLocation() As Integer
        Get
            YLocation = m_iYLocation
        End Get
        Set(ByVal Value As Integer)
            m_iYLocation = Value
        End Set
    End Property

    Public Property FormHeight() As Integer
        Get
            FormHeight = m_iFormHeight
        End Get
        Set(ByVal Value As Integer)
            m_iFormHeight = Value
        End Set
    End Property

    Public Property FormWidth() As Integer
        Get
            FormWidth = m_iFormWidth
        End Get
        Set(ByVal Value As Integer)
            m_iFormWidth = Value
        End Set
    End Property


    Public Property xlText() As String
        Get
            xlText = m_sxlText
        End Get
        Set(ByVal Value As String)
            m_sxlText = Value
        End Set
    End Property

    Public Property xlColPosition() As Integer()
        Get
            xlColPosition = m_xlColPosition
        End Get
        Set(ByVal Value As Integer())
            m_xlColPosition = Value
        End Set
    End Property

    Public Property NoOfColumns() As Integer
        Get
            NoOfColumns = m_iNoOfColumns
        End Get
        Set(ByVal Value As Integer)
            m_iNoOfColumns = Value
        End Set
    End Property

    Public Property xlDelimiter() As String
        Get
            xlDelimiter = m_sDelimiter
        End Get
        Set(ByVal Value As String)
            m_sDelimiter = Value
        End Set
    End Property


    Public Property arrOutput() As System.Array
        Get
            arrOutput = m_arrOutput
        End Get
        Set(ByVal Value As System.Array)
            m_arrOutput = Value
        End Set
    End Property


    Private Sub frmViewOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objSR As IO.StreamReader
        Dim sTextLine, sAllText As String

        '***  Open file to display 
        objSR = New IO.StreamReader(FileName)

        '***  Read Each Line of the reference file.
        '***  Add each valid input line to the string variable sAllText
        sAllText = ""
        ' ReadLine returns Nothing at end of file, and Nothing compares equal to "" in Visual
        ' Basic. Both blank lines and the end marker are therefore skipped, so the displayed text
        ' has no blank lines and every kept line ends in vbCrLf.
        Do
            sTextLine = objSR.ReadLine()
            If sTextLine <> "" Then
                sAllText = sAllText & sTextLine & vbCrLf
            End If
        Loop Until sTextLine Is Nothing

        objSR.Close()

        '***  Set text box equal to line to display
        tbOutput.Text = sAllText

        '***  Deselect all text.
        tbOutput.Select(0, 0)

        '***  Set form location and height
        Me.Location = New Point(m_iXLocation, m_iYLocation)

        Me.Height = m_iFormHeight

        Me.Width = m_iFormWidth

        ' Timer1 sends a Tab shortly after loading, which moves focus on to the next control in
        ' tab order.
        Timer1.Start()
        ' The Notepad fallback in subWordPadClicked depends on this clipboard copy, because the
        ' user pastes it with Ctrl+V.
        Clipboard.SetDataObject(tbOutput.Text)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Only the single Start in Load runs this timer. The first tick finds the count at 1,
        ' sends one Tab and stops the timer, so exactly one Tab is sent.
        iNoOfTabClicks = iNoOfTabClicks + 1
        If iNoOfTabClicks <= 2 Then
            SendKeys.Send("{TAB}")
            Timer1.Stop()
        End If
    End Sub

    Private Sub btnXL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXL.Click

        subExportToExcel()

    End Sub

    Private Sub btnWordPad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWordPad.Click
        subWordPadClicked()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' The form stays disabled after being dragged narrower than the minimum, and this timer
        ' re-enables it. The timer keeps ticking until a resize wider than the minimum stops it.
        Me.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        subCloseClicked()
    End Sub

    Private Sub frmViewOutput_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim iWidth As Integer

        iWidth = Me.Width
        ' A width of exactly iMinFormWidth matches neither branch, so the enabled state and Timer2
        ' stay as they were.
        If iWidth < iMinFormWidth Then
            Me.Enabled = False
            Timer2.Start()
            Me.Width = iMinFormWidth
        ElseIf iWidth > iMinFormWidth Then
            Me.Enabled = True
            Timer2.Stop()
        End If
        ' At width 350, 350 / 3 = 116.67 rounds to 117, and 117 - 11 gives buttons 106 wide. Close
        ' then sits at 350 - 106 - 15 = 229, and WordPad sits at 106 + 14 = 120.
        btnXL.Width = Convert.ToInt32(Me.Width / 3) - 11
        btnWordPad.Width = btnXL.Width
        btnClose.Width = btnXL.Width
        btnClose.Left = Me.Width - btnClose.Width - 15
        btnWordPad.Left = btnXL.Width + 14

    End Sub

    Public Sub subExportToExcel()

        Dim iNoOfDataCols, iDelim As Integer
        Dim i, iLen As Integer
        Dim bIsComma, bIsSpace, bIsTab As Boolean
        Dim objSW As IO.StreamWriter
        Dim xlApp As Excel.Application
        Dim ColumnsArraycolSpaces() As Int32
        Dim ColumnsArray() As Object
        Dim colSpacesArray() As Int32
        Dim colFormatArray() As Object
        Dim arrFieldDelimitation() As Int32
        Dim xlFormatArray As Object
        Dim xlFormat As Excel.XlTextParsingType
        Dim iPeriodPosition As Integer
        Dim sWorkingFileName As String
        Dim sTempString As String
        Dim sTempLeftString As String
        Dim sTempRightString As String

        '*** Change name of the output file to a filename that can be opened in Excel.  
        '*** (To avoid the html / xml fiasco)
        sWorkingFileName = sOutputFileName

        ' The scan runs from the end and stops at the first "." or "\". For C:\out\pts.txt (length
        ' 14) the dot is at 11, so the name becomes C:\out\pts_xls.txt. If neither character is
        ' found, the name is kept as it is.
        iPeriodPosition = Len(sWorkingFileName)
        For i = iPeriodPosition To 1 Step -1
            sTempString = Mid(sWorkingFileName, i, 1)
            If sTempString = "." Then
                sTempLeftString = Strings.Left(sWorkingFileName, i - 1)
                sTempRightString = Strings.Right(sWorkingFileName, iPeriodPosition - i)
                sWorkingFileName = sTempLeftString & "_xls" & "." & sTempRightString
                Exit For
            ElseIf sTempString = "\" Then
                sWorkingFileName = sWorkingFileName & "_xls"
                Exit For
            End If
        Next

        '*** Delete the output file if it already exists
        Try
            ' A file locked by another process raises IOException. That branch shows a message,
            ' sets bTerminateRun and returns before Excel is started.
            If System.IO.File.Exists(sWorkingFileName) = True Then
                System.IO.File.Delete(sWorkingFileName)
            End If
        Catch ex As System.IO.IOException
            Dim smsg As String
            smsg = "The Excel output file is currently being used by another process."
            MessageBox.Show(smsg, "Excel Output File Locked", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bTerminateRun = True
            Exit Sub
        Catch ex As Exception
            Dim smsg As String = ex.ToString()
            MessageBox.Show(smsg, "Error Writing Output", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bTerminateRun = True
            Exit Sub
        End Try


        '*** Open up the output file variable
        objSW = System.IO.File.CreateText(sWorkingFileName)

        '*** Write the text to the temporary output file 
        ' The file gets xlText, not the displayed text, so it can differ from what the window
        ' shows.
        objSW.Write(m_sxlText)

        '*** Close the output file
        objSW.Close()

        '*** Open an instance of Excel
        xlApp = New Excel.ApplicationClass

        iNoOfDataCols = m_iNoOfColumns

        ReDim ColumnsArraycolSpaces(1)

        ' In delimited mode each column gets its own two-element pair: its 1-based column number,
        ' then 2.
        ReDim ColumnsArray(iNoOfDataCols - 1)

        ColumnsArraycolSpaces.SetValue(2, 1)

        For iDelim = 0 To (iNoOfDataCols - 1)
            ColumnsArraycolSpaces.SetValue(iDelim + 1, 0)
            ' Clone is needed because the same two-element array is reused. Without it, every
            ' entry would refer to one array holding the last column number.
            ColumnsArray.SetValue(ColumnsArraycolSpaces.Clone, iDelim)
        Next

        '*** Assign the start field to which each column belongs to the 
        '*** array arrFieldDelimitation

        arrFieldDelimitation = m_xlColPosition


        '*** Loop through each start field, setting the column to be 
        '*** the column length

        ReDim colSpacesArray(1)

        ' Fixed-width mode needs NoOfColumns + 1 pairs (indexes 0 to NoOfColumns), each holding a
        ' start position from xlColPosition followed by 2.
        ReDim colFormatArray(iNoOfDataCols)

        colSpacesArray.SetValue(2, 1)

        ' In delimited mode the loop exits at once, and colFormatArray is left unfilled and is not
        ' used.
        For iDelim = 0 To iNoOfDataCols
            If sDelimitedCodeOutput = "Delimited" Then
                Exit For
            Else
                iLen = Convert.ToInt32(arrFieldDelimitation.GetValue(iDelim))
                colSpacesArray.SetValue(iLen, 0)
                colFormatArray.SetValue(colSpacesArray.Clone, iDelim)
            End If
        Next


        '*** Set the column delimitation array equal to the correct array.

        If sDelimitedCodeOutput = "Delimited" Then
            xlFormatArray = ColumnsArray
            xlFormat = Excel.XlTextParsingType.xlDelimited
        Else
            xlFormatArray = colFormatArray
            xlFormat = Excel.XlTextParsingType.xlFixedWidth
        End If

        iDelim = 0

        ' Only the flag matching m_sDelimiter is True, and Excel uses these flags to split
        ' delimited text.
        If m_sDelimiter = "Comma" Then
            bIsComma = True
            iDelim = 44
        ElseIf m_sDelimiter = "Tab" Then
            bIsTab = True
            iDelim = 9
        ElseIf m_sDelimiter = "Space" Then
            bIsSpace = True
            iDelim = 32
        End If

        '*** Open the output workbook 
        xlApp.Workbooks.OpenText(sWorkingFileName, _
                                 FieldInfo:=xlFormatArray, _
                                 DataType:=xlFormat, _
                                 Comma:=bIsComma, _
                                 Tab:=bIsTab, _
                                 Space:=bIsSpace)

        '*** Set the Excel instance to visible 
        xlApp.Visible = True

    End Sub

    ''' <summary>
    ''' Opens sOutputFileName with whatever the system associates with it, so the program used
    ''' depends on the file's extension.
    ''' </summary>
    Public Sub subWordPadClicked()
        ' Create a new instance of the Process component.
        Dim myProcess As Process = New Process

        ' Open the working file
        myProcess.StartInfo.FileName = sOutputFileName
        myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        ' Under Mono the file goes to the desktop's opener, xdg-open.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            myProcess.StartInfo.FileName = "xdg-open"
            myProcess.StartInfo.Arguments = """" & sOutputFileName & """"
        End If

        Try
            ' Run the external process
            myProcess.Start()

        Catch excep As Exception

            Dim smsg As String

            ' If no program can be started, the user can open an empty Notepad and paste in the
            ' text that Load placed on the clipboard.
            smsg = "No program is associated with this file type." & Chr(13)
            smsg = smsg & "Do you want to open NotePad? (Hit Ctrl+V to Paste.)"

            If MessageBox.Show(smsg, "Open NotePad?", MessageBoxButtons.YesNo) = DialogResult.Yes Then

                Dim myProcess2 As Process = New Process

                ' Open NotePad
                myProcess2.StartInfo.FileName = "Notepad.exe"
                myProcess2.Start()
            End If


        End Try

    End Sub


    Public Sub subCloseClicked()
        ' The current geometry is saved before closing, so XLocation, YLocation, FormHeight and
        ' FormWidth give the caller the window's last position and size.
        m_iXLocation = Me.Location.X
        m_iYLocation = Me.Location.Y
        m_iFormHeight = Me.Height
        m_iFormWidth = Me.Width
        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Const WM_KEYDOWN As Integer = &H100
        Const WM_SYSKEYDOWN As Integer = &H104

        ' On key-down, Up and Down are reported as handled and go no further. Left and Right
        ' return False, which skips the base command-key handling and lets them continue through
        ' normal key processing.
        If msg.Msg = WM_KEYDOWN Or msg.Msg = WM_SYSKEYDOWN Then
            Select Case keyData
                Case Keys.Left
                    Return False    ' suppress Left key
                Case Keys.Right
                    Return False    ' suppress Right key
                Case Keys.Up
                    Return True     ' suppress Up key
                Case Keys.Down
                    Return True     ' suppress Down key
            End Select

        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Shift+Enter returns False without any action. Plain Enter clicks the form's AcceptButton
        ' if one is set, then runs the action of the focused button, and is reported as handled.
        If (keyData And Keys.Return) = Keys.Return Then
            If (keyData And Keys.Shift) <> 0 Then
                Return False
            Else
                If TypeOf TopLevelControl Is Form Then
                    If (CType(TopLevelControl, Form).AcceptButton) IsNot Nothing Then
                        CType(TopLevelControl, Form).AcceptButton.PerformClick()
                    End If
                End If
                subReturnPressed()
                Return True
            End If

        ElseIf (keyData And Keys.Escape) = Keys.Escape Then
            If (keyData And Keys.Escape) = Keys.Escape Then
                If keyData = Keys.Escape Then
                    If TypeOf TopLevelControl Is Form Then
                        If (CType(TopLevelControl, Form).CancelButton) IsNot Nothing Then
                            CType(TopLevelControl, Form).CancelButton.PerformClick()
                        End If
                    End If
                    subEscPressed()
                End If
            End If

        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If

    End Function

    Public Sub subReturnPressed()
        Dim nCtrlCol As New Collection
        Dim aCtrl As System.Windows.Forms.Control
        Dim bFocus As Boolean
        Dim sThisControl As String
        nCtrlCol.Add(btnXL)
        nCtrlCol.Add(btnWordPad)
        nCtrlCol.Add(btnClose)
        sThisControl = ""
        bFocus = False
        ' The three buttons are checked in order, and the loop stops at the focused one. If none
        ' has focus, the loop ends holding btnClose's name, so Enter then closes the form.
        For Each aCtrl In nCtrlCol
            sThisControl = aCtrl.Name
            bFocus = aCtrl.Focused
            If bFocus = True Then
                Exit For
            End If
        Next

        Select Case sThisControl
            Case btnXL.Name
                subExportToExcel()

            Case btnWordPad.Name
                subWordPadClicked()

            Case btnClose.Name
                subCloseClicked()

        End Select

    End Sub

    Public Sub subEscPressed()
        ' Unlike subCloseClicked, this path closes without updating the position and size fields,
        ' so callers reading them get the values from before the form was shown.
        m_bFormCancelled = True
        Me.Close()

    End Sub
End Class
