''' <summary>
''' Fills a two-column sheet with one row per name read from TB_CDATA for the current 시도명, 학교명 and
''' 내아이디, built when the form is first shown rather than on load. On load the form centres itself
''' over Form_상담스케줄 when that form's Top is not negative. Enter or Escape closes it, and closing
''' disposes it.
''' </summary>
Public Class Form_View
    Private Sub Form_View_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub
    Private Sub Form_View_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub
    Private Sub Form_View_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centring is skipped when Form_상담스케줄.Top is below zero; with a parent Width of 800 and
        ' this form's Width of 300, Left becomes the parent's Left plus 250.
        If Form_상담스케줄.Top > -1 Then
            Left = Form_상담스케줄.Left + ((Form_상담스케줄.Width - Width) / 2)
            Top = Form_상담스케줄.Top + ((Form_상담스케줄.Height - Height) / 2)
        End If
    End Sub
    Private Sub Form_View_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        View()
    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = MouseButtons.Left Then
            Call Module_App.xDrag(Handle)
        End If
    End Sub
    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove
        If e.Button = MouseButtons.Left Then
            Call Module_App.xDrag(Handle)
        End If
    End Sub

    Private Function xSql(ByVal xValue As String) As String
        ' Doubles backslashes and single quotes so a value such as O'Neil\ becomes O''Neil\\
        ' before it is pasted between the quotes of the query in View.
        Return Replace(Replace(xValue, "\", "\\"), "'", "''")
    End Function

    Private Sub View()
        Sheet_A01.ColumnCount = 2
        ' Resetting RowCount to 0 drops any earlier rows, so the loop below appends from row index
        ' 0.
        Sheet_A01.RowCount = 0
        Sheet_A01.ColumnHeader.Columns(0).Width = 140
        Sheet_A01.ColumnHeader.Columns(0).BackColor = Color.FromArgb(175, 223, 215)
        Sheet_A01.ColumnHeader.Columns(0).Label = "이름"
        Sheet_A01.ColumnHeader.Columns(1).Width = 140
        Sheet_A01.ColumnHeader.Columns(1).BackColor = Color.FromArgb(175, 223, 215)
        Sheet_A01.ColumnHeader.Columns(1).Label = "확정여부"

        ' xCol holds the current row index despite its name: it starts at 0 and matches the row
        ' just added by RowCount += 1.
        Dim xCol As Integer
        Dim xSO As New List(Of UserInfos)

        ' Grouping by xName gives one row per name, and the second column shows 확정 only when
        ' Max(xApply) for that name reads "1".
        If xData.ExecuteRead("Select xName, Max(xApply), xWrite From TB_CDATA Where xSido = '" & xSql(시도명) & "' And xSchool = '" & xSql(학교명) & "' And xGrade = '" & xSql(내아이디) & "' Group by xName Order by xWrite Asc") Then
            Do While xData.ReadNext
                Sheet_A01.RowCount += 1

                Sheet_A01.Cells(xCol, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                Sheet_A01.Cells(xCol, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Sheet_A01.Cells(xCol, 0).Text = xData.Read(0)
                Sheet_A01.Cells(xCol, 0).Locked = True
                Sheet_A01.Cells(xCol, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                Sheet_A01.Cells(xCol, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Sheet_A01.Cells(xCol, 1).Text = IIf(xData.Read(1) = "1", "확정", "미확정")
                Sheet_A01.Cells(xCol, 1).Locked = True
                xCol += 1
            Loop
        End If
        ' Close is called whether or not ExecuteRead returned True.
        xData.Close()
    End Sub

End Class
