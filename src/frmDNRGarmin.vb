''' <summary>
''' Lets the user choose a divisor for the elevation field and enter HI flag text, then keeps both
''' for later use. On load the fields show the shared sRegDivideElevField and sRegHIFlag values. OK
''' copies the entries into this form's properties. If the divisor parses as an integer, it also
''' stores them in those shared values and in the registry under sRegistryPath, then closes. Cancel
''' closes without saving.
''' </summary>
Public Class frmDNRGarmin

    Private m_HIFlag As String
    Private m_iDivideElevField As Integer

    Public Property DivideElevField() As Integer
        Get
            DivideElevField = m_iDivideElevField
        End Get
        Set(ByVal Value As Integer)
            m_iDivideElevField = Value
        End Set
    End Property

    Public Property HIFlag() As String
        Get
            HIFlag = m_HIFlag
        End Get
        Set(ByVal Value As String)
            m_HIFlag = Value
        End Set
    End Property

    Private Sub frmDNRGarmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cbDivide.Items.Add("1")
        cbDivide.Items.Add("10")
        cbDivide.Items.Add("100")
        cbDivide.Items.Add("1000")
        cbDivide.Items.Add("10000")

        ' Text is assigned directly, so a stored divisor that is not one of the five listed items
        ' still appears.
        cbDivide.Text = sRegDivideElevField
        tbHIFlag.Text = sRegHIFlag

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim oRegistry As clsRegistry

        m_HIFlag = tbHIFlag.Text
        ' Empty or non-numeric text is refused and the form stays open, so the registry keeps
        ' its old values.
        If Not Integer.TryParse(cbDivide.Text, m_iDivideElevField) Then
            MessageBox.Show("The elevation field must be divided by a whole number.", "Invalid Entry", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        oRegistry = New clsRegistry

        ' The shared values are updated alongside the registry, keeping both in step for this
        ' session.
        sRegHIFlag = tbHIFlag.Text
        sRegDivideElevField = cbDivide.Text

        oRegistry.fcnSetValue(sRegistryPath, "HIFlag", sRegHIFlag)
        oRegistry.fcnSetValue(sRegistryPath, "DivideElevField", sRegDivideElevField)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Splits at each space or comma and drops the empty pieces left by adjacent delimiters; an
    ''' empty or delimiter-only string never allocates the array, so Nothing is returned.
    ''' </summary>
    Function fcnConvertStringToArray(ByVal ValidFlags As String) As Array
        'converts string of Valid Flags into array

        Dim arrHIFlag() As String

        Dim iLoop As Integer
        Dim iCount As Integer
        Dim iArraySize As Integer
        Dim sChar As String
        Dim sHIFlag As String = ""
        Dim iStartPosition As Integer

        iCount = Len(ValidFlags)

        ' Starting at -1 makes the first ReDim create index 0.
        iArraySize = -1
        iStartPosition = 1

        ' For example, with "A, B" the comma yields "A", the space yields an empty piece that is
        ' skipped, and reaching the last character yields "B", giving {"A","B"}.
        For iLoop = 1 To iCount
            sChar = Mid$(ValidFlags, iLoop, 1)
            If sChar = " " Or sChar = "," Then
                sHIFlag = Mid(ValidFlags, iStartPosition, iLoop - iStartPosition)
                If sHIFlag = "" Then
                    'don't do anything
                Else
                    iArraySize = iArraySize + 1
                    ReDim Preserve arrHIFlag(iArraySize)
                    arrHIFlag.SetValue(sHIFlag, iArraySize)
                End If
                iStartPosition = iLoop + 1
            ElseIf iLoop = iCount Then
                'get last value
                sHIFlag = Mid(ValidFlags, iStartPosition, iCount - iStartPosition + 1)
                iArraySize = iArraySize + 1
                ReDim Preserve arrHIFlag(iArraySize)
                arrHIFlag.SetValue(sHIFlag, iArraySize)
            End If
        Next

        fcnConvertStringToArray = arrHIFlag

    End Function


End Class
