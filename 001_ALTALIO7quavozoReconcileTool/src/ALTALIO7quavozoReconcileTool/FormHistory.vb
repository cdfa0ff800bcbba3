' Shows the rows of an edit-log table in a styled, read-only grid. On load the grid is styled
' first and then filled: a query against the table named in AppConfig is read into a DataTable,
' and each result row is copied into the grid by position. The last row is then selected and
' scrolled into view. Reload clears the grid and runs the same query again to refresh an open
' form. The grid's columns are defined outside the query, so the query's column order must line up
' with them.
Imports System.Data.SqlClient
Imports GridUtilities
Namespace ALTALIO7quavozoReconcileTool
Public Class FormHistory
    Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    'フォームロード処理
    Private Sub FormHistory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Styling runs before loading so that the 42-pixel row template height applies to every
        ' row that is added.
        DataFormatInit()
        KensakuKekka()
    End Sub
    'フォーム表示処理
    Private Sub FormHistory_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' After the form appears, focus goes to btn_dummy rather than to whichever control would
        ' get it by default.
        btn_dummy.Focus()
    End Sub
#Region "#処理_共用関数・定数等定義"
    '見出しの背景色
    Private Shared ReadOnly 基本背景色 As Color = Color.SteelBlue
    '1行おきの背景色
    Private Shared ReadOnly AlternateColor As Color = Color.AliceBlue
    '選択行の背景色
    Private Shared ReadOnly 選択背景色 As Color = Color.LightSkyBlue
#Region "#処理_共用関数"
    '描画フォーマットの初期化
    Private Sub DataFormatInit()
        Try

            GridHelper.EnableGridDoubleBuffering(DataGridView1)
            GridHelper.ShowGridScrollBars(DataGridView1)
            ' Sorting is turned off so the rows stay in query order, which keeps the last-row
            ' selection on the query's final row.
            For Each col As DataGridViewColumn In DataGridView1.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next col
            ' Header visual styles must be off, or the header BackColor set below is ignored.
            DataGridView1.EnableHeadersVisualStyles = False
            DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = 基本背景色

            DataGridView1.ColumnHeadersDefaultCellStyle.SelectionBackColor = 基本背景色
            DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            DataGridView1.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single

            DataGridView1.RowTemplate.Height = 42
            DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = AlternateColor
            DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black
            DataGridView1.DefaultCellStyle.SelectionBackColor = 選択背景色

            '一部の列にパディングと中央寄せを設定
            '売上年月日
            sales_売上年月日.HeaderCell.Style.Padding = New Padding(10, 0, 0, 0)
            sales_売上年月日.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'カルテ番号
            sales_カルテ番号.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            sales_カルテ番号.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            '操作
            selfreg_edit_log_操作.HeaderCell.Style.Padding = New Padding(10, 0, 0, 0)
            selfreg_edit_log_操作.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Catch ex As Exception
        End Try
    End Sub
#End Region
#End Region
#Region "#処理_共用関数・定数等定義"
#Region "#処理_閉じる_クリック"
    Private Sub btn_close_Click(sender As Object, e As EventArgs) Handles btn_close.Click
        Me.Close()
    End Sub
#End Region
#Region "#処理_集計相殺額一覧_検索"
    Private Sub KensakuKekka()
        Try

            ' Layout is suspended while rows are added one by one; the Finally block resumes it
            ' even if the query fails.
            Me.DataGridView1.SuspendLayout()

            Using newDataDT As New DataTable
                '操作履歴の取得
                Using cn As SqlConnection = New SqlConnection(AppConfig.ConnectionString)
                    cn.Open()
                    With cn.CreateCommand()

                        ' The SQL text is two literal fragments placed around the configured table
                        ' name.
                        .CommandText =
                            StringLiterals.LiteralAt340Len28() &
                            AppConfig.EditLogTable &
                            StringLiterals.LiteralAt9512Len64()
                        newDataDT.Load(.ExecuteReader)
                    End With
                End Using
                ' Values are copied in column-index order, so a five-column result gives a
                ' five-element array for Rows.Add.
                For Each row As DataRow In newDataDT.Rows
                    Dim AddData As New List(Of Object)
                    For i As Integer = 0 To newDataDT.Columns.Count - 1
                        AddData.Add(row(i))
                    Next
                    DataGridView1.Rows.Add(AddData.ToArray)
                Next
            End Using
            ' With 30 rows, row 0's default selection is cleared, and row 29 is selected and shown
            ' at the top; with no rows, nothing is selected.
            If DataGridView1.Rows.Count >= 1 Then
                DataGridView1.Rows(0).Selected = False
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Selected = True
                DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count - 1
            End If

        Catch ex As Exception
            ' Connection or query errors are shown in a dialog titled with the form caption, and
            ' rows already added stay in the grid.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally

            Me.DataGridView1.ResumeLayout()
        End Try
    End Sub
#End Region
#Region "#処理_集計相殺額一覧_再読込"
    Friend Sub Reload()
        ' KensakuKekka only appends rows, so clearing first keeps rows from being duplicated.
        DataGridView1.Rows.Clear()
        KensakuKekka()
    End Sub
#End Region
#End Region

End Class
End Namespace
