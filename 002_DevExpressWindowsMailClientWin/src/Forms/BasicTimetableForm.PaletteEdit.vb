Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' 칸 편집이 시작되면(더블클릭·입력) 글자 대신 팔레트로 고르게 한다 — 편집을 멈추고 그 칸의 팔레트를 연다.
    ''' 팔레트 Tag 에 (행, 열, 표 번호 1·2)를 남긴다.
    ''' </summary>
    Private Sub fpMain_EditModeOn(sender As Object, e As EventArgs)
        Dim fp As FpSpread = TryCast(sender, FpSpread)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
        Dim ea = TryCast(e, EditModeEventArgs)
        Dim row As Integer = If(ea IsNot Nothing, ea.Row, fp.ActiveSheet.ActiveRowIndex)
        Dim col As Integer = If(ea IsNot Nothing, ea.Column, fp.ActiveSheet.ActiveColumnIndex)
        Try : fp.StopCellEditing() : Catch : End Try
        OnGridCellClick(fp, row, col)
        If palettePanel IsNot Nothing Then palettePanel.Tag = Tuple.Create(row, col, If(fp Is fpMain2, 2, 1))
    End Sub

    ''' <summary>열린 팔레트가 container 안(자식·손자 포함)에 있으면 그 패널.</summary>
    Private Function FindPalettePanel(container As Control) As Panel
        If palettePanel Is Nothing OrElse container Is Nothing Then Return Nothing
        Dim p As Control = palettePanel.Parent
        While p IsNot Nothing
            If p Is container Then Return palettePanel
            p = p.Parent
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' 팔레트의 과목 단추를 누른 것처럼 넣는다. mallInControl=True 면 지금 마우스 밑의 칸을 대상으로 삼는다.
    ''' </summary>
    Private Sub 팔레트에서과목(panel As Panel, subject As String, Optional mallInControl As Boolean = True)
        If panel Is Nothing Then Return
        If mallInControl AndAlso paletteTargetFp IsNot Nothing Then
            Dim pt As Point = paletteTargetFp.PointToClient(Cursor.Position)
            Dim hit = paletteTargetFp.GetCellFromPixel(0, 0, pt.X, pt.Y)
            If hit IsNot Nothing AndAlso hit.Row >= 1 AndAlso hit.Column >= 1 Then paletteRow = hit.Row : paletteCol = hit.Column
        End If
        For Each c As Control In panel.Controls
            Dim b = TryCast(c, Button)
            If b Is Nothing Then Continue For
            If If(b.Tag, "").ToString() = subject OrElse b.Text = subject Then
                OnPaletteButtonClick(b, EventArgs.Empty)
                Return
            End If
        Next
    End Sub

    ''' <summary>이 반의 1·2학기 전담 장소(요일 0~4, 교시 0~9 → 장소). 작업 스레드에서 부른다.</summary>
    Private Function 특별실값읽기() As Tuple(Of Dictionary(Of Tuple(Of Integer, Integer), String), Dictionary(Of Tuple(Of Integer, Integer), String))
        Dim r1 = Modules.Jeondam.MyClassRooms.Load(thak, tban, "1학기", tyear)
        Dim r2 = Modules.Jeondam.MyClassRooms.Load(thak, tban, "2학기", tyear)
        Return Tuple.Create(r1, r2)
    End Function

    ''' <summary>읽어 온 장소를 달아도 되나 — 창이 살아 있고 읽기 시작할 때의 학년·반·연도를 그대로 보고 있는가.</summary>
    Private Function can배정복구(grade As Integer, classNumber As Integer, year As String) As Boolean
        Return Not IsDisposed AndAlso thak = grade AndAlso tban = classNumber AndAlso tyear = year
    End Function

End Class
End Namespace
