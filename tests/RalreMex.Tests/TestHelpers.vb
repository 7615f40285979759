Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Starts the program's window as the program does and answers its modal windows (dialogs,
''' message boxes, the output viewer) from a timer while the program waits for them.
''' </summary>
Module TestHelpers

    Public sDataFolder As String
    Public Messages As New List(Of String)
    Private Answers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private Answered As New HashSet(Of Form)
    Private WithEvents tmrAnswer As New Timer With {.Interval = 100}

    'A first start: no saved settings, no format or units file, an empty data folder.
    Public Function fcnStartForm(Optional ByVal bFirstStart As Boolean = True) As Form1
        If bFirstStart Then
            Registry.CurrentUser.DeleteSubKeyTree("Software\FENNERIO", False)
            File.Delete(Path.Combine(Application.StartupPath, sFormatFileName))
            File.Delete(Path.Combine(Application.StartupPath, sUnitsFileName))
            File.Delete(Path.Combine(Application.StartupPath, sSpecialFormatFileName))
        End If
        sDataFolder = Path.Combine(Path.GetTempPath(), "pelvilia-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDataFolder)
        Messages.Clear()
        Answers.Clear()
        tmrAnswer.Start()
        Dim frm As New Form1
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Function fcnDataFile(ByVal sName As String, ByVal sText As String) As String
        Dim sFile As String = Path.Combine(sDataFolder, sName)
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    'Picks the first item of a list that starts with sText, as a user's pick does.
    Public Sub subChoose(ByVal cb As ComboBox, ByVal sText As String)
        cb.SelectedIndex = cb.FindString(sText)
        Assert.NotEqual(-1, cb.SelectedIndex)
    End Sub

    'The next modal window of this type gets this answer.
    Public Sub subAnswer(ByVal sFormType As String, ByVal Answer As Action(Of Form))
        Answers.Add(New KeyValuePair(Of String, Action(Of Form))(sFormType, Answer))
    End Sub

    'A message box is noted and answered with the button of that text.
    Public Sub subAnswerMessage(Optional ByVal sButton As String = "OK")
        subAnswer("MessageBoxForm", Sub(f) fcnButton(f, sButton).PerformClick())
    End Sub

    Public Function fcnButton(ByVal frm As Form, ByVal sText As String) As Button
        Return frm.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = sText)
    End Function

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        'the last modal window is the one that waits
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal And f.Visible)
        If frm Is Nothing OrElse Answered.Contains(frm) Then Exit Sub
        Dim bMessage As Boolean = frm.GetType().Name = "MessageBoxForm"
        If bMessage Then
            Messages.Add(frm.Text & ": " & frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
        End If
        'the first answer given for this kind of window, run after the tick, so that the timer
        'can answer a window that the answer opens
        Dim iAnswer As Integer = Answers.FindIndex(Function(a) a.Key = frm.GetType().Name)
        Dim Answer As Action(Of Form) = Nothing
        If iAnswer >= 0 Then
            Answer = Answers(iAnswer).Value
            Answers.RemoveAt(iAnswer)
        ElseIf bMessage Or frm.GetType().Name = "ThreadExceptionDialog" Then
            'a message or error no test waits for: closed, so that the test fails rather than waits
            Messages.Add(frm.Text)
            Answer = Sub(f) f.Close()
        End If
        If Answer IsNot Nothing Then
            Answered.Add(frm)
            frm.BeginInvoke(New Action(Sub()
                                           Answer(frm)
                                           Answered.Remove(frm)
                                       End Sub))
        End If
    End Sub

    'The viewer's text, then Close.
    Public Function fcnConvert(ByVal frm As Form1, Optional ByVal Start As Action = Nothing) As String
        Dim sShown As String = Nothing
        subAnswer("frmViewOutput", Sub(f)
                                       sShown = CType(f, frmViewOutput).tbOutput.Text
                                       CType(f, frmViewOutput).btnClose.PerformClick()
                                   End Sub)
        If Start Is Nothing Then frm.btnConvertFile.PerformClick() Else Start()
        Answers.Clear()
        Return sShown
    End Function

    Public Function fcnCallKey(ByVal frm As Form, ByVal Key As Keys) As Object
        Return frm.GetType().GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {Key})
    End Function
End Module
