Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class TallallForm

    ' ── 출력 허브용 진도표 (창 없이) ──
    ' BuildTallallHtml 이 만든 마지막 진도표(스냅샷)를 미리보기 창의 한글·워드·공식문서 단추가 그대로 내보낸다.
    Private Shared _snapHtml As String = ""
    Private Shared _snapHak As Integer, _snapBan As Integer
    Private Shared _snapHakki As String = "", _snapCode As String = ""
    Private Shared _snap성취 As Boolean, _snap평가 As Boolean

    ''' <summary>과목코드 "all"·"*"·"" 은 전과목.</summary>
    Private Shared Function 전과목코드인가(code As String) As Boolean
        Dim c = If(code, "").Trim()
        Return c = "" OrElse c = "all" OrElse c = "*"
    End Function

    ''' <summary>
    ''' 학년·반·학기 한 과목(또는 전과목)의 진도표 HTML 을 [기본]\프로그램자료\Temp 에 쓰고 경로를 돌려준다.
    ''' 단순표 = 성취기준 칸, 평가표 = 평가계획 칸을 넣는다. 연간시간표에 배치가 없으면 "".
    ''' </summary>
    Public Shared Function BuildTallallHtml(기본 As String, 해당년도 As String, hak As Integer, ban As Integer,
                                            hakki As String, code As String, 단순표 As Boolean, 평가표 As Boolean) As String
        Try
            Dim html As String = If(전과목코드인가(code),
                JindoDoc.Build전과목(hak, ban, hakki),
                JindoDoc.Build(hak, ban, hakki, code, 성취:=단순표, 평가:=평가표))
            If html = "" Then Return ""
            Dim outPath = IO.Path.Combine(기본, "프로그램자료", "Temp", "진도표출력_" & hak & "_" & ban & ".html")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(outPath))
            IO.File.WriteAllText(outPath, html, New System.Text.UTF8Encoding(False))
            _snapHtml = outPath : _snapHak = hak : _snapBan = ban : _snapHakki = hakki
            _snapCode = If(code, "") : _snap성취 = 단순표 : _snap평가 = 평가표
            Return outPath
        Catch
            Return ""
        End Try
    End Function

    Private Shared Function 스냅샷이름() As String
        Return _snapHak & "학년 " & _snapBan & "반 " &
               If(전과목코드인가(_snapCode), "전과목", JindoDoc.과목이름(_snapHak, _snapCode)) & " 진도표"
    End Function

    ''' <summary>스냅샷 HTML → 문서 모델. 전과목은 과목 제목(h2)마다 새 쪽.</summary>
    Private Shared Function 스냅샷문서(h2마다장 As Boolean) As Hwpx문서
        If _snapHtml = "" OrElse Not IO.File.Exists(_snapHtml) Then Return Nothing
        Return HtmlToDocModel.변환(IO.File.ReadAllText(_snapHtml), Nothing, "", h2마다장)
    End Function

    ''' <summary>공식양식: 스냅샷 조건으로 다시 만든 진도표 문서 모델.</summary>
    Public Shared Function Build진도Hwpx문서(tag As String) As Hwpx문서
        If _snapHtml = "" Then Return Nothing
        If 전과목코드인가(_snapCode) Then Return JindoDoc.BuildDoc전과목(_snapHak, _snapBan, _snapHakki)
        Return JindoDoc.BuildDoc(_snapHak, _snapBan, _snapHakki, _snapCode, Nothing, _snap성취, _snap평가)
    End Function

    Public Shared Function TallallHtmlToDocxFile(tag As String) As String
        Return 스냅샷문서(False).MakeDocxFile(tag, 스냅샷이름())
    End Function

    Public Shared Function AllSubjectsHtmlToDocxFile(tag As String) As String
        Return 스냅샷문서(True).MakeDocxFile(tag, 스냅샷이름())
    End Function

    ''' <summary>미리보기에 보이는 진도표(스냅샷)를 한글(.hwpx)로 만들어 연다.</summary>
    Friend NotInheritable Class EvalHwpxDocController
        Public Shared Function 스냅샷내보내기(tag As String) As String
            Return 스냅샷문서(False).MakeHwpxFile(tag, 스냅샷이름())
        End Function
    End Class

End Class
End Namespace
