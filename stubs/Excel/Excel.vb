' Stand-in for the Office interop assembly Microsoft.Office.Interop.Excel: Application (the class
' CreateObject("Excel.Application") makes), Workbooks and Workbook. Open reads a workbook written as
' CSV-like text (cells separated by tab, semicolon or comma, one row a line); Visible = True shows
' the open workbooks in a window. Binary Excel files can't be read here.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    <ComVisible(True)>
    Public Class Application

        Private _visible As Boolean
        Private _window As Form

        Public Sub New()
            Workbooks = New Workbooks()
        End Sub

        Public ReadOnly Property Workbooks As Workbooks

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value Then ShowWindow() Else _window?.Hide()
            End Set
        End Property

        Private Sub ShowWindow()
            If _window Is Nothing OrElse _window.IsDisposed Then
                _window = New Form With {.Text = "Excel", .Size = New Size(800, 500), .StartPosition = FormStartPosition.CenterScreen}
                AddHandler _window.FormClosed, Sub() _visible = False
            End If
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
            For Each book In Workbooks.List
                Dim page As New TabPage(book.Name)
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
                Dim columns = If(book.Rows.Count = 0, 0, book.Rows.Max(Function(r) r.Length))
                For c = 1 To columns
                    grid.Columns.Add("C" & c, ColumnName(c))
                Next
                For Each row In book.Rows
                    If columns > 0 Then grid.Rows.Add(row.Cast(Of Object).ToArray())
                Next
                page.Controls.Add(grid)
                tabs.TabPages.Add(page)
            Next
            _window.Controls.Clear()
            _window.Controls.Add(tabs)
            _window.Show()
            _window.BringToFront()
        End Sub

        Private Shared Function ColumnName(n As Integer) As String
            Dim name = ""
            Do While n > 0
                n -= 1
                name = ChrW(AscW("A"c) + n Mod 26) & name
                n \= 26
            Loop
            Return name
        End Function

    End Class

    Public Class Workbooks

        Friend ReadOnly List As New List(Of Workbook)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>Reads the workbook file; a file that is not text (e.g. a binary .xls) fails.</summary>
        Public Function Open(Filename As String) As Workbook
            Dim book = Workbook.Read(Filename)
            List.Add(book)
            Return book
        End Function

    End Class

    Public Class Workbook

        Public ReadOnly Property FullName As String
        Public ReadOnly Property Name As String
        ''' <summary>The cells, row by row.</summary>
        Public ReadOnly Property Rows As New List(Of String())

        Private Sub New(fullName As String)
            Me.FullName = fullName
            Name = Path.GetFileName(fullName)
        End Sub

        Friend Shared Function Read(fileName As String) As Workbook
            Dim full = Path.GetFullPath(fileName)
            Dim bytes = File.ReadAllBytes(full)
            ' Any zero byte in the first 4096 bytes makes the file count as binary, so it is
            ' refused even where Excel would open it.
            If bytes.Take(4096).Any(Function(b) b = 0) OrElse (bytes.Length >= 2 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B) Then
                Throw New COMException("The workbook is not in a text format the stand-in reads: " & full)
            End If
            Dim book As New Workbook(full)
            ' Empty lines are dropped, so the rows after them move up, unlike Excel, which keeps a
            ' blank row for each empty line of a text file.
            Dim lines = File.ReadAllLines(full, Encoding.UTF8).Where(Function(l) l <> "").ToArray()
            Dim separator = {ControlChars.Tab, ";"c, ","c}.FirstOrDefault(Function(s) lines.Any(Function(l) l.Contains(s)))
            For Each line In lines
                ' Quotes are not honoured: a quoted cell holding the separator is split, and its
                ' quote marks stay in the text, unlike Excel's CSV reading.
                book.Rows.Add(If(separator = Nothing, {line}, line.Split(separator)))
            Next
            Return book
        End Function

    End Class

End Namespace
