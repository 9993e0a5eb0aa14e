' Dialog that opens over the grid's current cell and lists the headers of the other visible
' columns. On OK it copies the current cell's value into the chosen column of the same row. The
' grid comes only from the second constructor, which must be used before Load runs.
Imports System.Text.RegularExpressions
Public Class FrmSpaltenauswahl

   Dim dgv As DataGridView

   Sub New()

      Me.InitializeComponent()

   End Sub

   Sub New(ByVal dataGV As DataGridView)

      Me.InitializeComponent()

      dgv = dataGV

   End Sub

   Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

      Try

         Text = MdlDeclarations.Lng.Spaltenauswahl(1)

         Dim selectedCell As DataGridViewCell = dgv.CurrentCell
         ' The cell's grid-relative position is converted to screen coordinates so the dialog
         ' appears on the cell.
         Dim rect As Point = dgv.GetCellDisplayRectangle(selectedCell.ColumnIndex, selectedCell.RowIndex, False).Location
         Dim control As Point = dgv.PointToScreen(rect)

         Left = control.X
         Top = control.Y

         ' Column 0 and the current column are left out. If nothing remains, setting SelectedIndex
         ' to 0 throws, and the Catch below handles it.
         Dim cb As List(Of String) =
            dgv.Columns.OfType(Of DataGridViewColumn) _
            .Where(Function(x) x.Visible AndAlso x.Index > 0 AndAlso Not x.Index = dgv.CurrentCell.ColumnIndex) _
            .Select(Function(k) k.HeaderText) _
            .ToList

         CbPlaces.DataSource = New BindingSource(cb, Nothing)
         CbPlaces.SelectedIndex = 0

      Catch ex As Exception

         WriteError(ex.StackTrace, True, False)

      End Try

   End Sub


   Private Sub BtOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtOk.Click

      Try

         Me.Close()

         Dim spalteNr As Integer = 0

         Try

            ' The target index is every digit of the header joined together, so "Spalte 3" gives
            ' 3. A header without digits fails to parse and keeps 0, which skips the copy.
            spalteNr = Integer.Parse(Regex.Replace(CStr(CbPlaces.SelectedValue), "[^\d]", ""))

         Catch ex As Exception

         End Try

         If spalteNr > 0 Then

            dgv.Item(spalteNr, dgv.CurrentCell.RowIndex).Value = dgv.CurrentCell.Value

         End If

      Catch ex As Exception

         WriteError(ex.StackTrace, True, False)

      End Try

   End Sub

End Class
