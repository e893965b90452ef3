' Shows per-grade class-hour tables in FarPoint spreadsheet grids and lets the user adjust them:
' fpSpreadAll holds all six grades, and fpSpread36 holds one pair of grades (an odd grade and the
' next one). The helpers check school autonomy time cells against a per-semester unit taken from
' the standard-hours table. They also flag allocation totals that differ from the standard total,
' using red text and a cell note. Unless 내학년만 reports a non-staff user, every grade is editable.
' Otherwise other grades' rows are locked and greyed, and whole-school actions are refused through
' 전학년단추막힘. The fpSpreadAll helpers take 1-based row and column numbers and subtract one, while the
' single-grid helpers index the sheet 0-based.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Imports System.Text.Encodings.Web
Imports System.Text.Json
Imports System.Web
Imports DevExpress.XtraScheduler

Namespace Forms
    Partial Public Class SiganpyoAdjustForm
        Inherits EduXtraForm

        Private Const 없음표시 As String = "—"   ' 없는(편성 불가) 칸을 보여줄 때 쓰는 표시

        Private currentFp As FpSpread    ' 현재 화면에 올려놓은 격자

        ' ── 변경 감지 (Dirty Tracking) ──
        ' isDirty = True  → 저장하지 않은 변경이 있음
        ' isLoading = True → 프로그램이 자동으로 숫자를 채울 때 (이때는 변경 기록을 안 함)

        ' ── 시수 비율: 1·2학기 배분 ──

        ' 학교자율시간 안내문
        Private Const 학자안내 As String = "학교자율시간 — 한 학기 단위로 운영합니다(두 학기 분산 불가). 한 학기 시수 = 학년 총 시수 ÷ 34 → 3·4학년 29시간, 5·6학년 32시간. 연간은 0·29·58(3·4학년) / 0·32·64(5·6학년)만 가능하며 다른 값은 빨간 글자로 표시합니다. [1·2학기 배분]에서 다른 학기에 두려면 그 학기 칸에 전부 넣으세요."

        ' ── 단독 학년 모드 ──
        ' 잠긴 칸 색상

        Private Shared ReadOnly 긴이름 As String() = {
            "기본시수불러오기", "다른학교자료", "작년자료", "학년 공유본 받기"}
        ''' <summary>
        ''' Short captions, used in place of 긴이름. The four caption arrays and the two width arrays
        ''' line up by index, one entry per loader button.
        ''' </summary>
        Private Shared ReadOnly 짧은이름 As String() = {
            "기본시수", "다른학교", "작년", "학년공유본"}
        ''' <summary>
        ''' Pixel widths that pair with the long and short captions at the same index.
        ''' </summary>
        Private Shared ReadOnly 긴폭 As Int32() = {145, 130, 100, 130}
        Private Shared ReadOnly 짧은폭 As Int32() = {92, 96, 70, 96}
        ''' <summary>
        ''' One shared text cell type instance, held at class level rather than created per use.
        ''' </summary>
        Private Shared ReadOnly 글자셀 As New FarPoint.Win.Spread.CellType.TextCellType()

        ''' <summary>
        ''' Returns True only for the marks that stand for an impossible cell: ".", 없음표시, "-" or "–"
        ''' after trimming. Nothing becomes "", and a blank is not a mark, so both return False.
        ''' </summary>
        Private Shared Function 없는칸(v As Object) As Boolean
            Dim t = (If(v Is Nothing, "", v.ToString())).Trim()
            Return t = "." OrElse t = 없음표시 OrElse t = "-" OrElse t = "–"
        End Function
        ''' <summary>
        ''' Grade button currently shown as active, if any.
        ''' </summary>
        Private activeGradeBtn As Button

        ' 색상

        ' 연하늘 - 메뉴(단추) 색상 - 활성/유휴 구분

        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' WithEvents lets designer-created controls be wired to handlers with Handles clauses.
        ''' </summary>
        Friend WithEvents headerPanel As Panel
        Friend WithEvents headerLabel As Label
        Friend WithEvents lblHwpNumbers As Label
        Friend WithEvents lblOldData As Label
        Friend WithEvents btnHwp1 As Button
        Friend WithEvents btnDownload As Button
        Friend WithEvents instructionLabel As Label
        Friend WithEvents gradeButtonPanel As FlowLayoutPanel
        Friend WithEvents lblGrade As Label
        Friend WithEvents btnGrade전 As Button
        Friend WithEvents btnGrade1 As Button
        Friend WithEvents btnGrade2 As Button
        Friend WithEvents btnGrade3 As Button
        Friend WithEvents btnGrade4 As Button
        Friend WithEvents btnGrade5 As Button
        Friend WithEvents btnGrade6 As Button
        Friend WithEvents btnSave As Button
        Friend WithEvents btnHistory As Button
        Friend WithEvents tabPanel As Panel
        Friend WithEvents btnTabAnnual As Button
        Friend WithEvents btnTabSemester As Button
        Friend WithEvents cboGradeTop As ComboBox
        Friend WithEvents btnBasicSetting As Button
        Friend WithEvents configPanel As Panel
        Friend WithEvents configInfoLabel As Label
        Friend WithEvents cboRatio As ComboBox
        Friend WithEvents ratioLabel As Label
        Friend WithEvents btnRatio As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnMore As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnPreset1816 As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnPreset1717 As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnPreset1618 As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnLoadDefault As DevExpress.XtraEditors.SimpleButton   ' 기본시수 불러오기
        Friend WithEvents btnOtherSchool As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnLastYear As Button        ' 작년 불러오기
        Friend WithEvents btnGradeShare As Button      ' 학년 공유본 받기
        Friend WithEvents btnAutoDraft As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents toolbarPanel As Panel
        Friend WithEvents btnClose As Button
        Friend WithEvents footerPanel As Panel
        Friend WithEvents footerInfoLabel As Label
        ''' <summary>
        ''' fpSpread12 and fpSpread36 are single-pair grids and fpSpreadAll covers every grade.
        ''' 학자검산모두 only checks fpSpreadAll and fpSpread36.
        ''' </summary>
        Friend WithEvents fpSpread12 As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpSpread36 As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpSpreadAll As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpSpread12_Sheet1 As FarPoint.Win.Spread.SheetView

        ''' <summary>
        ''' Win32 DWM call; attrSize is the byte size of attrValue (4 for an Integer), and the
        ''' return value is an HRESULT.
        ''' </summary>
        <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
        Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
        End Function

        ''' <summary>
        ''' The per-semester autonomy unit is the grade's annual standard total divided by 34 with
        ''' integer division. For example, a total of 1088 gives 32.
        ''' </summary>
        Private Shared Function 학자단위(grade As Integer) As Integer
            Try
                ' A missing grade or a failing lookup drops into the fallback, as does a zero sum.
                Dim 합계 As Integer = DevExpress.WindowsMailClient.Win.Modules.기준시수표.연간표준(grade).Values.Sum()
                If 합계 > 0 Then Return 합계 \ 34
            Catch ex As Exception
            End Try
            ' Fallback when the table gives nothing usable: 29 for grades up to 4, 32 above.
            Return If(grade <= 4, 29, 32)
        End Function

        ''' <summary>
        ''' Row and col are 1-based. 학기칸 marks a semester cell, which allows only 0 or the unit,
        ''' while an annual cell also allows twice the unit.
        ''' </summary>
        Private Sub 학자검산칸(s As SheetView, grade As Integer, row As Integer, col As Integer, 학기칸 As Boolean)
            Dim 값 As String = GetCellValue(s, row, col)
            ' Leaves the cell untouched when it is Nothing, a no-value mark or blank, so its
            ' colour and note stay as they were.
            If Not (값 IsNot Nothing AndAlso Not 없는칸(값)) OrElse 값.Trim() = "" Then Return
            Dim 시수 As Integer = CInt(Val(값))
            Dim 단위 As Integer = 학자단위(grade)
            ' Grade 3 (unit 29): annual 58 passes, semester 58 turns red, and 30 turns red either
            ' way. Val makes non-numeric text 0, which passes.
            Dim 맞음 As Boolean = Not (시수 <> 0 AndAlso 시수 <> 단위) OrElse (Not 학기칸 AndAlso 시수 = 2 * 단위)
            Dim 셀 As Cell = s.Cells(row - 1, col - 1)
            If 맞음 Then
                셀.ForeColor = Color.Black
                셀.Note = ""
            Else
                셀.ForeColor = Color.Red
                셀.Note = "학교자율시간은 한 학기 " & 단위 & "시간 단위입니다. " & grade & "학년은 한 학기 0 또는 " & 단위 & ", 연간 0·" & 단위 & "·" & (2 * 단위) & "만 가능합니다. 다른 값이라 빨간 글자로 표시했습니다."
            End If
        End Sub

        ''' <summary>
        ''' Row and col are 1-based. For example, 편성 110 against 기준 100 gives red text and "10시간
        ''' 많습니다". A 기준 of 0 or less skips the comparison, and the cell is reset to black.
        ''' </summary>
        Private Sub 편성총계검산(s As SheetView, row As Integer, col As Integer, 편성 As Integer, 기준 As Integer)
            Try
                Dim 셀 As Cell = s.Cells(row - 1, col - 1)
                If 기준 > 0 AndAlso 편성 <> 기준 Then
                    셀.ForeColor = Color.Red
                    셀.Note = "편성 총계가 기준 총계(" & 기준 & ")보다 " & Math.Abs(편성 - 기준) & "시간 " & If(편성 > 기준, "많습니다", "적습니다") & ". 학교자율시간은 다른 교과(군)·창의적 체험활동에서 덜어 편성하므로 총계는 기준과 같게 맞추는 것이 원칙입니다."
                Else
                    셀.ForeColor = Color.Black
                    셀.Note = ""
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Rechecks every autonomy time cell in column 17 of the given grid; other grids fall
        ''' through without changes.
        ''' </summary>
        Private Sub 학자검산모두(fp As FpSpread)
            Try
                If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
                Dim s As SheetView = fp.ActiveSheet
                If fp Is fpSpreadAll Then
                    ' Each entry holds a grade, then its annual row and two semester rows
                    ' (1-based); grades 1 and 2 have no entry.
                    Dim 학년행 As Integer()() = {New Integer() {3, 16, 65, 66}, New Integer() {4, 21, 70, 71}, New Integer() {5, 27, 76, 77}, New Integer() {6, 32, 81, 82}}
                    For Each 행 As Integer() In 학년행
                        학자검산칸(s, 행(0), 행(1), 17, False)
                        학자검산칸(s, 행(0), 행(2), 17, True)
                        학자검산칸(s, 행(0), 행(3), 17, True)
                    Next
                ElseIf fp Is fpSpread36 Then
                    학자검산칸(s, _단독학년, 5, 17, False)
                    학자검산칸(s, _단독학년, 10, 17, False)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' True means restricted to the user's own grade; only a positive staff check returns
        ''' False, so any exception leaves the restriction on.
        ''' </summary>
        Private Function 내학년만() As Boolean
            Try
                If AppSettings.Is교무연구() Then Return False
            Catch ex As Exception
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Sets Protect on the whole sheet, so Locked cells become read-only. Every grade except
        ''' AppSettings.gHaknyun gets its rows locked and painted with the clr잠금 colours.
        ''' </summary>
        Private Sub 다른학년잠그기()
            If Not 내학년만() Then Return
            Try
                If fpSpreadAll.Sheets.Count = 0 Then Return
                Dim s As SheetView = fpSpreadAll.ActiveSheet
                s.Protect = True
                Dim 내학년 As Integer = AppSettings.gHaknyun
                ' 1-based first row of each grade's block (index 0 unused). Four rows follow from
                ' 기준행 and three from 학기행; grade 3 covers rows 9–12 and 59–61.
                Dim 기준행 As Integer() = {0, 4, 9, 15, 20, 26, 31}
                Dim 학기행 As Integer() = {0, 54, 59, 65, 70, 76, 81}
                For g As Integer = 1 To 6
                    If g <> 내학년 Then
                        Dim 행목록 As New List(Of Integer)
                        For k As Integer = 0 To 3
                            행목록.Add(기준행(g) + k)
                        Next
                        For l As Integer = 0 To 2
                            행목록.Add(학기행(g) + l)
                        Next
                        ' Grades 1–2 span columns 6–13, the others 6–18. The inner loop stops
                        ' early if the sheet has fewer columns.
                        Dim 끝열 As Integer = If(g <= 2, 13, 18)
                        For Each r As Integer In 행목록
                            If r - 1 < s.RowCount Then
                                s.Rows(r - 1).Locked = True
                                For c As Integer = 6 To 끝열
                                    If Not (c - 1 < s.ColumnCount) Then Exit For
                                    s.Cells(r - 1, c - 1).Locked = True
                                    s.Cells(r - 1, c - 1).BackColor = clr잠금Bg
                                    s.Cells(r - 1, c - 1).ForeColor = clr잠금Fg
                                Next
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' A single grid shows the odd grade on 0-based row 5 and the next grade on row 10. With
        ''' grade 4, rows 5 (grade 3) and 10 (grade 4) are checked, and only the one not equal to
        ''' gHaknyun is locked and greyed.
        ''' </summary>
        Private Sub 단독그리드다른학년잠그기(fp As FpSpread, grade As Integer)
            If Not 내학년만() Then Return
            Try
                If fp.Sheets.Count = 0 Then Return
                Dim s As SheetView = fp.ActiveSheet
                Dim 홀수학년 As Integer = If(grade Mod 2 = 1, grade, grade - 1)
                Dim 내학년 As Integer = AppSettings.gHaknyun
                ' Last 0-based column is 11 for grades 1–2 and 16 otherwise, also capped at the
                ' sheet's last column.
                Dim 끝열 As Integer = If(grade <= 2, 11, 16)
                Dim 학년행 As Integer()() = {New Integer() {홀수학년, 5}, New Integer() {홀수학년 + 1, 10}}
                For Each 항목 As Integer() In 학년행
                    If 항목(0) <> 내학년 Then
                        Dim r As Integer = 항목(1)
                        If r < s.RowCount Then
                            s.Rows(r).Locked = True
                            For c As Integer = 5 To Math.Min(끝열, s.ColumnCount - 1)
                                s.Cells(r, c).BackColor = clr잠금Bg
                                s.Cells(r, c).ForeColor = clr잠금Fg
                            Next
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' For each grade the user may edit, the standard row (1-based 기준행) is locked and the
        ''' allocation row right below it is unlocked. For grade 2, row 4 is fixed and row 5
        ''' editable.
        ''' </summary>
        Private Sub 기준고정편성열기()
            Try
                If fpSpreadAll.Sheets.Count = 0 Then Return
                Dim s As SheetView = fpSpreadAll.ActiveSheet
                Dim 내학년 As Integer = AppSettings.gHaknyun
                Dim 기준행 As Integer() = {0, 4, 9, 15, 20, 26, 31}
                For g As Integer = 1 To 6
                    ' In restricted mode other grades are skipped, so the locks set by 다른학년잠그기 on
                    ' their rows stay in place.
                    If Not (내학년만() AndAlso g <> 내학년) Then
                        Dim 기준 As Integer = 기준행(g)
                        Dim 편성 As Integer = 기준 + 1
                        Dim 끝열 As Integer = If(g <= 2, 13, 18)
                        If 기준 - 1 < s.RowCount Then
                            s.Rows(기준 - 1).Locked = True
                            For c As Integer = 6 To 끝열
                                If Not (c - 1 < s.ColumnCount) Then Exit For
                                s.Cells(기준 - 1, c - 1).Locked = True
                            Next
                        End If
                        If 편성 - 1 < s.RowCount Then
                            s.Rows(편성 - 1).Locked = False
                            For c As Integer = 6 To 끝열
                                If Not (c - 1 < s.ColumnCount) Then Exit For
                                s.Cells(편성 - 1, c - 1).Locked = False
                            Next
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Rows 3/4 and 8/9 (0-based) are the standard and allocation rows of the odd grade and the
        ''' next grade. Standard rows are always locked.
        ''' </summary>
        Private Sub 단독기준고정편성열기(fp As FpSpread, grade As Integer)
            Try
                If fp.Sheets.Count = 0 Then Return
                Dim s As SheetView = fp.ActiveSheet
                Dim 홀수학년 As Integer = If(grade Mod 2 = 1, grade, grade - 1)
                Dim 내학년 As Integer = AppSettings.gHaknyun
                Dim 끝열 As Integer = If(grade <= 2, 11, 16)
                Dim 학년행 As Integer()() = {New Integer() {홀수학년, 3, 4}, New Integer() {홀수학년 + 1, 8, 9}}
                For Each 항목 As Integer() In 학년행
                    Dim 학년 As Integer = 항목(0)
                    Dim 기준 As Integer = 항목(1)
                    Dim 편성 As Integer = 항목(2)
                    Dim 열기 As Boolean
                    If 기준 < s.RowCount Then
                        s.Rows(기준).Locked = True
                        For c As Integer = 5 To Math.Min(끝열, s.ColumnCount - 1)
                            s.Cells(기준, c).Locked = True
                        Next
                    End If
                    If 편성 < s.RowCount Then
                        열기 = Not 내학년만() OrElse 학년 = 내학년
                        If 열기 Then
                            s.Rows(편성).Locked = False
                            For c As Integer = 5 To Math.Min(끝열, s.ColumnCount - 1)
                                s.Cells(편성, c).Locked = False
                            Next
                        Else
                            s.Rows(편성).Locked = True
                            For c As Integer = 5 To Math.Min(끝열, s.ColumnCount - 1)
                                s.Cells(편성, c).BackColor = clr잠금Bg
                                s.Cells(편성, c).ForeColor = clr잠금Fg
                            Next
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the caller must abort the whole-school action: the user is restricted
        ''' and has been shown the explanation. Staff users get False with no message.
        ''' </summary>
        Private Function 전학년단추막힘(name As String) As Boolean
            If Not 내학년만() Then
                Return False
            Else
                Try
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("[" & name & "]은(는) 전 학년 시수를 한꺼번에 다시 채우므로 교무·연구 담당 선생님만 할 수 있습니다." & vbCrLf & "담당 선생님이시면 시작 화면 [등록](사용자 등록)에서 「교무·연구 담당」에 체크해 주세요.", "교무·연구 담당 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Catch ex As Exception
                End Try
                ' Still blocks even if showing the message threw.
                Return True
            End If
        End Function

    End Class
End Namespace
