' Stand-in for Microsoft Excel's automation object (COM ProgId Excel.Application) and the enums of
' Microsoft.Office.Interop.Excel that the program uses; no Excel runs here. Only the members the
' program calls. Workbooks are real .xlsx files, read and written by ExcelWorkbook.vb through
' DocumentFormat.OpenXml. It also serves as the Excel add-in's host application object.
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
        xlShared = 2
        xlExclusive = 3
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlDirection
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
    End Enum

    ''' <summary>
    ''' CreateObject("Excel.Application") makes one of these. The last workbook opened or added and
    ''' not yet closed is the active one; Range, Names and Goto work on it.
    ''' </summary>
    <ComVisible(True), ProgId("Excel.Application")> _
    Public Class Application
        Private m_Workbooks As Workbooks
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True

        Public Sub New()
            m_Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return "Microsoft Excel"
            End Get
        End Property

        Public ReadOnly Property Version() As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Workbooks() As Workbooks
            Get
                Return m_Workbooks
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook() As Workbook
            Get
                If m_Workbooks.m_List.Count = 0 Then Return Nothing
                Return m_Workbooks.m_List(m_Workbooks.m_List.Count - 1)
            End Get
        End Property

        ''' <summary>
        ''' A cell, range or defined name ("B2", "A1:C5", "Sheet1!A1", "Data") on the active sheet,
        ''' or the rectangle spanning two Range objects.
        ''' </summary>
        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Return ActiveWorkbook.m_ActiveSheet.Range(Cell1, Cell2)
        End Function

        ''' <summary>A defined name of the active workbook; an unknown name raises an error, as in Excel.</summary>
        Public Function Names(ByVal Index As Object) As Name
            Dim wb As Workbook = ActiveWorkbook
            If Not wb.m_Names.ContainsKey(CStr(Index)) Then Throw New ArgumentException("No defined name '" & CStr(Index) & "'")
            Return New Name(wb, CStr(Index))
        End Function

        ''' <summary>Makes the sheet of the given range the active sheet; there is no screen to scroll.</summary>
        Public Sub [Goto](Optional ByVal Reference As Object = Nothing, Optional ByVal Scroll As Object = Nothing)
            If TypeOf Reference Is String Then Reference = Range(Reference)
            If TypeOf Reference Is Range Then
                Dim ws As Worksheet = CType(Reference, Range).Worksheet
                ws.m_Workbook.m_ActiveSheet = ws
            End If
        End Sub
    End Class

    Public Class Workbooks
        Private m_App As Application
        Friend m_List As New List(Of Workbook)

        Friend Sub New(ByVal app As Application)
            m_App = app
        End Sub

        ''' <summary>Reads the whole .xlsx file; with ReadOnly True (or a read-only file) it cannot be saved over.</summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Workbook
            Dim wb As New Workbook(Me)
            wb.Load(System.IO.Path.GetFullPath(Filename), CBool(If([ReadOnly], False)))
            m_List.Add(wb)
            Return wb
        End Function

        ''' <summary>A new workbook with one empty sheet "Sheet1", not yet saved.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim wb As New Workbook(Me)
            wb.m_Sheets.Add(New Worksheet(wb, "Sheet1"))
            wb.m_ActiveSheet = wb.m_Sheets(0)
            m_List.Add(wb)
            Return wb
        End Function
    End Class

    ''' <summary>One defined name; Value is its formula text, e.g. "=Data!$A$1:$E$9".</summary>
    Public Class Name
        Private m_Workbook As Workbook
        Private m_Name As String

        Friend Sub New(ByVal wb As Workbook, ByVal sName As String)
            m_Workbook = wb
            m_Name = sName
        End Sub

        Public Property Value() As String
            Get
                Return m_Workbook.m_Names(m_Name)
            End Get
            Set(ByVal v As String)
                m_Workbook.m_Names(m_Name) = v
            End Set
        End Property
    End Class

End Namespace
