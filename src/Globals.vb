''' <summary>
''' Holds constants and shared state used across the program: the names of the settings files and
''' the keys searched for inside them, format codes, and the file names, folders, precision,
''' delimiter and header choices and flags that forms read and set. The sReg strings are grouped
''' under input, output and form settings, and sRegistryPath is the base path they go with.
''' </summary>
Module Globals

    Public Const sFormatFileName As String = "PELVILIA File Formats.txt"
    Public Const sSpecialFormatFileName As String = "PELVILIA SDR File Formats.txt"
    Public Const sUnitsFileName As String = "PELVILIA File Units.txt"
    Public Const sHeaderRowInFile As String = "HeaderRow="
    Public Const sXYUnitsInFile As String = "XYUnits="
    Public Const sElevUnitsInFile As String = "ElevUnits="
    Public Const sSpecialFormatKey As String = "File="
    Public Const sSpecialFormat As String = "SpecialFormat"
    Public Const sDNRGarmin As String = "DNRGarmin"
    Public Const sDNRGarminOutputFlag As String = "DNRGarmin: Type"
    Public Const sOutputDNRGarmin As String = "OutputDNRGarmin"
    Public Const sSpecialValidRowKey As String = "POS"
    ''' <summary>
    ''' sFormatCode1D has the same text as the literal "Delimited" that subExportToExcel compares
    ''' sDelimitedCodeOutput against. That comparison chooses between delimited and fixed-width
    ''' parsing.
    ''' </summary>
    Public Const sFormatCode1D As String = "Delimited"
    Public Const sFormatCode1F As String = "FixedWidth"
    Public Const sValidLetters As String = "TPNEZD"
    Public Const iFixedWidthCommentColWidth As Integer = 20
    ''' <summary>
    ''' The doubled quote inside the literal makes this a single double-quote character.
    ''' </summary>
    Public Const sTextQualifier As String = """"
    Public sInputFileName As String
    ''' <summary>
    ''' sOutputFileName is the file the view form opens with the system's program, and it is the
    ''' base for the name of the Excel working copy.
    ''' </summary>
    Public sOutputFileName As String
    Public sFullPathFormatFileName As String
    Public sFullPathUnitsFileName As String
    Public sFullPathSpecialFormatFileName As String
    Public sDefaultFolderInputFiles As String
    Public sDefaultFolderOutputFiles As String
    Public sXYPrecision As String
    Public sElevPrecision As String
    Public sDelimiterTypeOutput As String
    ''' <summary>
    ''' A value of "Delimited" makes the Excel export parse delimited text; any other value,
    ''' including an empty one, makes it parse fixed-width columns.
    ''' </summary>
    Public sDelimitedCodeOutput As String
    Public bInputHeaderRow As Boolean
    Public bOutputHeaderRow As Boolean
    Public sInputHeaderRow As String
    ''' <summary>
    ''' subExportToExcel sets this to True when it cannot delete an existing Excel working copy, and
    ''' then it stops the export.
    ''' </summary>
    Public bTerminateRun As Boolean
    Public bFormLoaded As Boolean
    Public dReturnKeyTime As Double

    'Registry Path:

    Public sRegistryPath As String = "Software\\FENNERIO\\PELVILIAConversion\\"

    'Registry Keys Input:
    Public sRegDefaultFolderInputFiles As String
    Public sRegDefaultFolderOutputFiles As String
    Public sRegProgramFilePath As String
    Public sRegFileNameInput As String
    Public sRegFileFormatInput As String
    Public sRegHeaderRowInput As String
    Public sRegXYUnitsInput As String
    Public sRegElevUnitsInput As String

    'Registry Keys Output:
    Public sRegFileNameOutput As String
    Public sRegFileFormatOutput As String
    Public sRegHeaderRowOutput As String
    Public sRegXYUnitsOutput As String
    Public sRegElevUnitsOutput As String
    Public sRegDelimiterOutput As String
    Public sRegPrecisionXYOutput As String
    Public sRegPrecisionElevOutput As String

    'Registry Keys Form
    Public sRegFormLocationX As String
    Public sRegFormLocationY As String
    Public sRegViewFormLocationX As String
    Public sRegViewFormLocationY As String
    Public sRegViewFormHeight As String
    Public sRegViewFormWidth As String
    Public sRegHIFlag As String
    Public sRegDivideElevField As String
    Public sRegApplyDNRGarminAdjustments As String

End Module
