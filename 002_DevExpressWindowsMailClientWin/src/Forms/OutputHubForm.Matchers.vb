' Nested helpers of the output hub: one summarises a progress-table HTML file, several hold one
' value and compare list items against it, and one drives the bundle dialog's buttons. The summary
' opens the table through the hub's static opener, reads the file, and appends one line to the
' shared Report builder. Each copy constructor copies the fields of another instance, or leaves
' them at defaults when given Nothing. The bundle context relies on ItemList and DocList sharing
' indexes.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
    Partial Public Class OutputHubForm
        Inherits EduXtraForm

        Partial Friend NotInheritable Class OptionContext

            Friend Sub AppendSummary(이름 As String, o As OutputHubForm.출력옵션)
                Dim 파일경로 As String = OutputHubForm.진도표열기(True, Period.Grade, Period.Term, "1학기", "국", "f1", Nothing, o, False, "")
                ' An empty path or a missing file yields the no-data line instead of an exception
                ' from ReadAllText.
                If 파일경로 = "" OrElse Not IO.File.Exists(파일경로) Then
                    Report.AppendLine(이름 & ": ◆자료 없음◆")
                Else
                    Dim html As String = IO.File.ReadAllText(파일경로)
                    Dim 열목록 As List(Of String()) = OutputHubForm.전과목열목록(Period.Grade, o)
                    Dim 과목열 As String = String.Join("·", 열목록.Select(Function(x) x(1)))
                    ' The match is non-greedy and Singleline, so it takes only the first row even
                    ' when that row spans several lines. Its td/th openings give the column count,
                    ' or 0 when the file has no row.
                    Dim 첫행 As Match = Regex.Match(html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
                    Dim 열수 As Integer = If(첫행.Success, Regex.Matches(첫행.Groups(1).Value, "<t[dh]").Count, 0)
                    ' The first row is treated as the header, so 5 "<tr" occurrences report 4 week
                    ' rows; Math.Max keeps a file with no rows at 0.
                    Dim 행수 As Integer = Regex.Matches(html, "<tr").Count
                    Dim 병합수 As Integer = Regex.Matches(html, "rowspan=").Count
                    Report.AppendLine(이름 & ": 열 " & CStr(열수) & "개 · 주차행 " & CStr(Math.Max(0, 행수 - 1)) & " · 기간병합 " & CStr(병합수) & "개 · 과목열=" & 과목열 & " · 수업시수칸" & If(html.Contains("수업"), "있음", "없음"))
                End If
            End Sub
        End Class

        Friend NotInheritable Class HtmlCellChecker
            Public Html As String

            Public Sub New(other As OutputHubForm.HtmlCellChecker)
                If other IsNot Nothing Then Html = other.Html
            End Sub

            Friend Function CellExists(칸 As String) As String
                ' Only a cell whose whole text sits directly between tags counts. For example,
                ' ">수업<" matches, but "> 수업<" does not.
                Return If(Html.Contains(">" & 칸 & "<"), "있음", "없음")
            End Function
        End Class

        Friend NotInheritable Class DocumentCodeMatcher
            Public Code As String

            Public Sub New(other As OutputHubForm.DocumentCodeMatcher)
                If other IsNot Nothing Then Code = other.Code
            End Sub

            Private Function MatchesCode(x As OutputHubForm.문서) As Boolean
                Return x.Code = Code
            End Function
        End Class

        Friend NotInheritable Class TupleNameMatcher
            Public NameIndexPair As Tuple(Of String, Integer)

            Public Sub New(other As OutputHubForm.TupleNameMatcher)
                If other IsNot Nothing Then NameIndexPair = other.NameIndexPair
            End Sub

            Friend Function MatchesName(x As Tuple(Of String, Integer)) As Boolean
                ' Only the name part is compared; the integer in Item2 is ignored.
                Return x.Item1 = NameIndexPair.Item1
            End Function
        End Class

        Friend NotInheritable Class FormSelection
            Public TargetKey As String

            Public Sub New()
            End Sub

            ''' <summary>
            ''' TargetKey is set only by direct assignment, since the constructor copies nothing.
            ''' </summary>
            Friend Function MatchesKey(x As StockFormCatalog.항목) As Boolean
                Return x.키 = TargetKey
            End Function
        End Class

        ''' <summary>'여러 개 묶어 뽑기' 창 — 목록(ItemList)의 i 번째 칸이 DocList(i) 문서다.</summary>
        Private NotInheritable Class BundleContext
            Public Hub As OutputHubForm
            Public OwnerForm As Form
            Public ItemList As CheckedListBox
            Public DocList As List(Of 문서)

            Public Sub New(other As BundleContext)
                If other IsNot Nothing Then
                    Hub = other.Hub
                    OwnerForm = other.OwnerForm
                    ItemList = other.ItemList
                    DocList = other.DocList
                End If
            End Sub

            Friend Sub OnCloseClick(sender As Object, e As EventArgs)
                OwnerForm.Close()
            End Sub

            ' 체크한 문서를 모아 창을 닫고 한 문서로 묶어 연다.
            Friend Sub OnConfirmClick(sender As Object, e As EventArgs)
                Dim 체크 As New List(Of 문서)
                ' The checked indexes come in list order, so the bundle keeps the order shown on
                ' screen.
                For Each i As Integer In ItemList.CheckedIndices
                    체크.Add(DocList(i))
                Next
                ' With nothing checked, the dialog stays open so the user can pick again.
                If 체크.Count = 0 Then
                    Utils.EduMsg.Show(OwnerForm, "묶을 문서를 하나 이상 고르십시오.", "출력")
                    Return
                End If
                OwnerForm.Close()
                Hub.묶어열기(체크)
            End Sub
        End Class

    End Class
End Namespace
