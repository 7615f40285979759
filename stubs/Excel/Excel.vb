'Stands in for Microsoft Excel, which cannot be had here (no Excel, no COM).
'It holds only what frmViewOutput calls. OpenText reads the text file into a sheet,
'one row a line, split into cells as asked; setting Visible to True shows the sheet
'by writing its rows to standard output, cells separated by a tab.
Imports System.Collections.Generic
Imports System.IO

Public Enum XlTextParsingType
    xlDelimited = 1
    xlFixedWidth = 2
End Enum

Public Class Application
    Private m_Workbooks As New Workbooks
    Private m_bVisible As Boolean

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return m_Workbooks
        End Get
    End Property

    Public Property Visible() As Boolean
        Get
            Return m_bVisible
        End Get
        Set(ByVal Value As Boolean)
            m_bVisible = Value
            'show the sheet
            If m_bVisible Then
                For Each sRow As String() In m_Workbooks.Rows
                    Console.WriteLine(String.Join(vbTab, sRow))
                Next
            End If
        End Set
    End Property
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Friend Rows As New List(Of String())

    'Delimited: each line is split on the separator whose flag is set, a double quote
    'holding a field together. Fixed width: each FieldInfo entry is {start, type}, the
    'start counted from 1; a cell runs to the next start.
    Public Sub OpenText(ByVal Filename As String, _
                        Optional ByVal DataType As XlTextParsingType = XlTextParsingType.xlDelimited, _
                        Optional ByVal Comma As Boolean = False, _
                        Optional ByVal Tab As Boolean = False, _
                        Optional ByVal Space As Boolean = False, _
                        Optional ByVal FieldInfo As Object = Nothing)
        Dim sSeparators As String = ""
        If Comma Then sSeparators &= ","
        If Tab Then sSeparators &= vbTab
        If Space Then sSeparators &= " "

        Rows.Clear()
        For Each sLine As String In File.ReadAllLines(Filename)
            Dim sCells As New List(Of String)
            If DataType = XlTextParsingType.xlFixedWidth Then
                Dim arrFieldInfo As Array = CType(FieldInfo, Array)
                Dim i, iStart, iNextStart As Integer
                For i = 0 To arrFieldInfo.Length - 1
                    iStart = CInt(CType(arrFieldInfo.GetValue(i), Array).GetValue(0))
                    If i < arrFieldInfo.Length - 1 Then
                        iNextStart = CInt(CType(arrFieldInfo.GetValue(i + 1), Array).GetValue(0))
                    Else
                        iNextStart = sLine.Length + 1
                    End If
                    If iStart <= sLine.Length And iNextStart > iStart Then
                        sCells.Add(Trim(Mid(sLine, iStart, iNextStart - iStart)))
                    End If
                Next
            Else
                Dim sCell As String = ""
                Dim bQuoted As Boolean
                For Each cCharacter As Char In sLine
                    If cCharacter = """"c Then
                        bQuoted = Not bQuoted
                    ElseIf Not bQuoted And sSeparators.IndexOf(cCharacter) >= 0 Then
                        sCells.Add(sCell)
                        sCell = ""
                    Else
                        sCell &= cCharacter
                    End If
                Next
                sCells.Add(sCell)
            End If
            Rows.Add(sCells.ToArray())
        Next
    End Sub
End Class
