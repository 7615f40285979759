' Holds the main window's state: the designer-created menus, file dialogs, group boxes, combo
' boxes and buttons for picking an input and output file, a delimiter, and the units and precision
' of XY and elevation values. It also holds instrument-height limits and flags kept beside these
' controls. The constructor builds every control through InitializeComponent, and Dispose releases
' the designer's component container before the base form cleans up.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where other managed objects
        ' may already be gone, so the container is released only on an explicit Dispose.
        If disposing Then
            ' The container can stay Nothing when the designer created no components that need it,
            ' so it is checked before being disposed.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so the form always frees its own window resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Input and output file selection each have their own dialog instance, so each keeps its own
    ''' settings independently.
    ''' </summary>
    Friend WithEvents ofdInputFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ofdOutputFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConvertFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents gbDelimiter As System.Windows.Forms.GroupBox
    Friend WithEvents gbInputFile As System.Windows.Forms.GroupBox
    Friend WithEvents tbInputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnInputFile As System.Windows.Forms.Button
    Friend WithEvents cbFileFormatInputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cbHeaderRowInputFile As System.Windows.Forms.CheckBox
    Friend WithEvents cbXYUnitsInputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cbElevUnitsInputFile As System.Windows.Forms.ComboBox
    Friend WithEvents gbOutputFile As System.Windows.Forms.GroupBox
    Friend WithEvents tbOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnOutputFile As System.Windows.Forms.Button
    Friend WithEvents cbFileFormatOutputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cbHeaderRowOutputFile As System.Windows.Forms.CheckBox
    Friend WithEvents cbDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents gbXYUnitsOutputFile As System.Windows.Forms.GroupBox
    Friend WithEvents cbXYUnitsOutputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cbXYPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents gbElevUnitsOutputFile As System.Windows.Forms.GroupBox
    Friend WithEvents cbElevUnitsOutputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cbElevPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents btnConvertFile As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents gbXYUnitsInputFile As System.Windows.Forms.GroupBox
    Friend WithEvents gbElevUnitsInputFile As System.Windows.Forms.GroupBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuF1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuApplyAdjustments As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDNRGarmin As System.Windows.Forms.MenuItem
#End Region

    Const iMinHI As Integer = 20        'minimum instrument height in feet
    Const iMaxHI As Integer = 5000      'maximum instrument height in feet
    'Declarations
    Const sVersionDate As String = "2/2006"
    Dim bAboutClicked As Boolean
    Dim bAboutOKClicked As Boolean
    ''' <summary>
    ''' Field initializers run right after MyBase.New and before InitializeComponent, so the
    ''' text helpers already exist if designer-triggered events use them.
    ''' </summary>
    Dim objTextHelpers As New TextHelpers()
    ''' <summary>
    ''' A Boolean field starts as False, so this reads as not valid until code in the class sets it,
    ''' even though the elevation below already holds 0.
    ''' </summary>
    Dim bValidInputBoxHIElevation As Boolean
    Dim dInputBoxHIElevation As Double  'instrument height elevation (elevation + instrument height) to decode Hevellier mini station pelvilia files.

#Region " Common globals and code for PELVILIA Conversion and Combine Tiles utilities........."

    ''' <summary>
    ''' A shared ComboBox reference that starts as Nothing and is not bound to any of the designer's
    ''' combo boxes until code assigns it.
    ''' </summary>
    Dim cbComboBox As ComboBox


#End Region
End Class
