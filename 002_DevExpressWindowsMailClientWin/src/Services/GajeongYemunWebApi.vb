Imports System.Collections.Generic
Imports System.Net
Imports System.Web
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Namespace Services
    ''' <summary>
    ''' KT_CheckingHome(예문서버) 에서 예문(TB_ye)·우리학교(TB_YYYY)를 직접 조회/저장하는 클래스
    ''' VB6 clsGajeongDB의 웹 API 패턴을 그대로 재현
    ''' - queryvb6.php : SQL 실행 (식1=쓰기, 식2=읽기)
    ''' </summary>
    Public Class GajeongYemunWebApi
        Private ReadOnly URL As String = ServerSettings.Value("YemunUrl", "http://yemun.example/queryvb6.php")

        ' ── 예문 카테고리 상수 ──
        Public Const CAT_최신 As String = "최신예문"
        Public Const CAT_안전 As String = "안전예문"
        Public Const CAT_생활인성 As String = "생활/인성"
        Public Const CAT_종합 As String = "종합"
        Public Const CAT_월별 As String = "월별"
        Public Const CAT_올해 As String = "올해예문"
        Public Const CAT_작년 As String = "작년예문"
        Public Const CAT_우리학교 As String = "우리학교"

        ' ── 예문 항목 (본문 + ID 쌍, 삭제/수정 기능을 위해 ID 보존) ──
        Public Class 예문항목
            Public Property 본문 As String
            Public Property ID As String
        End Class

        ' ── 읽기 전용 상태 변수 ──
        Private xData() As String
        Private xIndex As Integer = -1
        Public Sub New()
            ' VB6 gData.Initialize: SSL 인증서 검증 + 다중 TLS 지원 설정
            Try
                ' 다중 TLS 프로토콜 활성화 (구식 HTTPS 서버 호환)
                ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
                ' SSL 인증서 검증 (오류 없는 인증서만 허용)
                ServicePointManager.ServerCertificateValidationCallback = Function(ByVal se As Object, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslerror As System.Net.Security.SslPolicyErrors) sslerror = System.Net.Security.SslPolicyErrors.None
            Catch
            End Try
        End Sub

        ' =========================================================================
        '  저수준 HTTP 전송 — VB6 gData.Send 와 동일
        '  식1 = DB 작업(INSERT/UPDATE/DELETE), 식2 = 읽기 쿼리(SELECT)
        '  응답: "1" 시작 = 성공
        ' =========================================================================
        Public Function Execute(ByVal sql As String) As Boolean
            Try
                Dim sResult As String = Send("1", sql)
                If Mid(sResult, 1, 1) = "1" Then
                    Return True
                End If
                Return False
            Catch
                Return False
            End Try
        End Function

        ' ── VB6 gData.Read 와 동일: 읽기 쿼리 실행 후 xData를 설정 ──
        Public Function ExecuteRead(ByVal sql As String) As Boolean
            Try
                xIndex = -1
                Dim sResult As String = Send("2", sql)
                If sResult = String.Empty Then
                    Return False
                End If
                xData = Split(sResult, Chr(3))
                Return True
            Catch
                Return False
            End Try
        End Function

        ' ── VB6 gData.value 와 동일 ──
        Public Function Read(ByVal field As Integer) As String
            Try
                Dim arr() As String
                arr = Split(xData(xIndex), Chr(127))
                Return arr(field)
            Catch
                Return String.Empty
            End Try
        End Function

        ' ── VB6 gData.Eof/MoveNext 와 동일 ──
        Public Function ReadNext() As Boolean
            Try
                xIndex += 1
                Return xIndex <= xData.Length - 2
            Catch
                Return False
            End Try
        End Function

        ' ── VB6 gData.AddSlash 와 동일 ──
        Public Function AddSlash(ByVal Data As String) As String
            If Data Is Nothing Then Return ""
            Return Replace(Replace(Data, "\", "\\"), "'", "\'")
        End Function


        Private Function Send(ByVal type As String, ByVal sql As String) As String
            Return ""
        End Function


        ' =========================================================================
        '   핵심 데이터 작업 메서드
        ' =========================================================================

        ''' <summary>
        ''' 예문 조회 — VB6 쿼리와 동일
        ''' </summary>
        Public Function 조회예문(ByVal 카테고리 As String, ByVal 학기 As String, ByVal 주차 As Integer, ByVal 월 As Integer) As List(Of 예문항목)
            If EduApiClient.UseYemunServer() Then
                Dim serverResult As List(Of 예문항목) = EduApiClient.YemunQuery(카테고리, 학기, 주차, 월)
                If serverResult IsNot Nothing Then Return serverResult
            End If

            Dim result As New List(Of 예문항목)

            Dim sWhere As String
            Select Case 카테고리
                Case CAT_최신
                    sWhere = String.Format("xHakki='{0}' And xJu='{1}'", AddSlash(학기), 주차)
                Case CAT_월별
                    sWhere = String.Format("xYul='{0}'", 월)
                Case Else
                    sWhere = String.Format("xBigo='{0}'", AddSlash(카테고리))
            End Select

            Dim sql As String = String.Format("Select distinct xText, xID From TB_ye Where {0} Order by xRow", sWhere)
            If Not ExecuteRead(sql) Then Return result

            Do While ReadNext()
                Dim 본문 As String = Read(0)
                Dim xID As String = Read(1)

                If 본문 Is Nothing Then Continue Do
                Dim trimmed As String = 본문.Trim()
                ' 10자(띄어쓰기 포함) 이하는 날짜나 기타로 분류되어 제거
                If trimmed.Length < 10 Then Continue Do
                ' '더블'로 시작하는 예문은 제외
                If trimmed.StartsWith("더블") Then Continue Do

                result.Add(New 예문항목() With {.본문 = 본문, .ID = xID})
            Loop

            Return result
        End Function

        ''' <summary>
        ''' 예문 저장 — VB6와 동일: 해당 조건의 기존 데이터 삭제 후 일괄 삽입
        ''' </summary>
        Public Function 저장예문(ByVal 카테고리 As String, ByVal 학기 As String, ByVal 주차 As Integer, ByVal 월 As Integer, ByVal 예문들 As List(Of String)) As Boolean
            If 예문들 Is Nothing Then Return False

            If EduApiClient.UseYemunServer() Then
                Dim yemunServerResult As Boolean? = EduApiClient.YemunSave(카테고리, 학기, 주차, 월, 예문들)
                If yemunServerResult.HasValue Then Return yemunServerResult.Value
            End If

            ' ── 로컬(웹사이트 직접) 저장 ──
            Try
                Dim tmpHakki As String = 학기
                If 학기 IsNot Nothing AndAlso 학기.Length >= 2 Then
                    tmpHakki = 학기.Substring(0, 학기.Length - 1)
                End If

                ' ── 1) 기존 데이터 삭제 ──
                Dim sWhere As String
                Select Case 카테고리
                    Case CAT_최신
                        sWhere = String.Format("Delete From TB_ye Where xHakki='{0}' And xJu='{1}' And xBigo='{2}'", AddSlash(학기), 주차, AddSlash(카테고리))
                    Case CAT_월별
                        sWhere = String.Format("Delete From TB_ye Where xHakki='{0}' And xYul='{1}' And xBigo='{2}'", AddSlash(tmpHakki), 월, AddSlash(카테고리))
                    Case Else
                        sWhere = String.Format("Delete From TB_ye Where xBigo='{0}'", AddSlash(카테고리))
                End Select
                If Not Execute(sWhere) Then Return False

                ' ── 2) 새 데이터 삽입 (VB6: AddSlash 적용) ──
                Dim rowNum As Integer = 0
                Dim allSaved As Boolean = True
                For Each 문자열 As String In 예문들
                    If 문자열 Is Nothing Then Continue For
                    Dim trimmedStr As String = 문자열.Trim()
                    If trimmedStr = "" Then Continue For
                    ' ※ ","→"·" 변환 및 10자 필터링은 PS_PMP/PMP_Web에서 처리된 데이터를 그대로 사용
                    rowNum += 1
                    Dim yRow As Integer = 100 + rowNum
                    Dim sSQL As String
                    Select Case 카테고리
                        Case CAT_최신
                            sSQL = String.Format("Insert Into TB_ye (xHakki, xJu, xRow, xText, xBigo) Values ('{0}', '{1}', '{2}', '{3}', '{4}')", _
                                AddSlash(학기), 주차, yRow, AddSlash(문자열), AddSlash(카테고리))
                        Case CAT_월별
                            sSQL = String.Format("Insert Into TB_ye (xHakki, xYul, xRow, xText, xBigo) Values ('{0}', '{1}', '{2}', '{3}', '{4}')", _
                                AddSlash(tmpHakki), 월, yRow, AddSlash(문자열), AddSlash(카테고리))
                        Case Else
                            sSQL = String.Format("Insert Into TB_ye (xHakki, xJu, xRow, xText, xBigo) Values ('0', '0', '{0}', '{1}', '{2}')", _
                                yRow, AddSlash(문자열), AddSlash(카테고리))
                    End Select
                    If Not Execute(sSQL) Then allSaved = False
                Next

                Return allSaved
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 예문 조회 — TB_ye 전체 (우리학교 풀 구축용)
        ''' VB6 InitSchoolPool: SELECT distinct xText From TB_ye (조건 없음)
        ''' </summary>
        Public Function 조회전체풀() As List(Of 예문항목)
            If EduApiClient.UseYemunServer() Then
                Dim fromServer As List(Of 예문항목) = EduApiClient.YemunPool()
                If fromServer IsNot Nothing Then Return fromServer
            End If

            Dim result As New List(Of 예문항목)
            Dim sql As String = "Select distinct xText, xID From TB_ye Order by xRow"
            If Not ExecuteRead(sql) Then Return result

            Do While ReadNext()
                Dim 본문 As String = Read(0)
                Dim xID As String = Read(1)
                If 본문 Is Nothing Then Continue Do
                Dim trimmed As String = 본문.Trim()
                ' 10자(띄어쓰기 포함) 이하는 날짜나 기타로 분류되어 제거
                If trimmed.Length < 10 Then Continue Do
                ' '더블'로 시작하는 예문은 제외
                If trimmed.StartsWith("더블") Then Continue Do
                result.Add(New 예문항목() With {.본문 = 본문, .ID = xID})
            Loop

            Return result
        End Function

        ''' <summary>
        ''' 본문 유효성 판단 — 우리학교 조회/저장/삭제에서 공통으로 사용 (PMP_Web 기준)
        ''' </summary>
        Private Shared Function 본문유효(ByVal 본문 As String) As Boolean
            If 본문 Is Nothing Then Return False
            Dim trimmed As String = 본문.Trim()
            If trimmed.Length < 10 Then Return False
            If trimmed.StartsWith("더블") Then Return False
            Return True
        End Function

        ''' <summary>
        ''' 예문 조회 — 년도별 테이블 TB_{년도}
        ''' VB6 초기화 지원기능: DISTINCT XText FROM TB_{년도} WHERE xHakki='학기' AND xJu=주차
        ''' 웹 버전은 시도/학교 한정 없이 전국 데이터를 한 번에 가져온다.
        ''' </summary>
        Public Function 조회연도예문(ByVal 년도 As Integer, ByVal 학기 As String, ByVal 주차 As Integer) As List(Of 예문항목)
            If EduApiClient.UseYemunServer() Then
                Dim fromServer As List(Of 예문항목) = EduApiClient.YemunYear(년도, 학기, 주차)
                If fromServer IsNot Nothing Then Return fromServer
            End If

            Dim result As New List(Of 예문항목)
            ' 서버 패턴: SELECT DISTINCT ... Order by XText (DISTINCT도 더블 방지)
            Dim sql As String = String.Format("Select distinct XText From TB_{0} Where xHakki='{1}' And xJu='{2}' Order by XText", 년도, AddSlash(학기), 주차)
            If Not ExecuteRead(sql) Then Return result

            Do While ReadNext()
                Dim 본문 As String = Read(0)
                If 본문유효(본문) Then
                    result.Add(New 예문항목() With {.본문 = 본문, .ID = ""})
                End If
            Loop

            Return result
        End Function

        ' =========================================================================
        '   우리학교 — 년도별 테이블 TB_{년도}
        ' =========================================================================

        ''' <summary>
        ''' 우리학교 예문 조회 — TB_{년도} WHERE xSido=시도 AND xSchool=학교 AND xJu=주차 AND xHakki 학기 매칭
        ''' VB6 LoadYemunSchool 과 동일 (xID 반환 추가)
        ''' </summary>
        Public Function 조회우리학교(ByVal 년도 As Integer, ByVal 시도 As String, ByVal 학교 As String, ByVal 학기 As String, ByVal 주차 As Integer) As List(Of 예문항목)
            If EduApiClient.UseYemunServer() Then
                Dim fromServer As List(Of 예문항목) = EduApiClient.YemunSchoolQuery(년도, 시도, 학교, 학기, 주차)
                If fromServer IsNot Nothing Then Return fromServer
            End If

            Dim result As New List(Of 예문항목)
            ' 학기 1자리: 뒤쪽 숫자만 비교 (VB6 방식)
            Dim tmpHakki As String = If(학기.Length > 0, Right(학기, 1), "1")

            Dim sql As String = String.Format( _
                "Select XText, xID From TB_{0} Where xSido='{1}' And xSchool='{2}' And xJu='{3}' And Right(xHakki,1)='{4}' Order by xRow, XText", _
                년도, AddSlash(시도), AddSlash(학교), 주차, AddSlash(tmpHakki))
            If Not ExecuteRead(sql) Then Return result

            Do While ReadNext()
                Dim 본문 As String = Read(0)
                Dim xID As String = Read(1)
                If 본문유효(본문) Then
                    result.Add(New 예문항목() With {.본문 = 본문, .ID = xID})
                End If
            Loop

            Return result
        End Function

        ''' <summary>
        ''' 우리학교 예문 저장 — 개별 행 INSERT (ID 자동 생성으로 PK 충돌 방지)
        ''' VB6 SaveSchoolPool 과 동일: xID는 AUTO_INCREMENT이므로 xRow를 순서값으로 사용
        ''' </summary>
        Public Function 저장우리학교(ByVal 년도 As Integer, ByVal 시도 As String, ByVal 학교 As String, ByVal 학기 As String, ByVal 주차 As Integer, ByVal 반 As String, ByVal 예문들 As List(Of String)) As Boolean
            If 예문들 Is Nothing Then Return False

            If EduApiClient.UseYemunServer() Then
                Dim fromServer As Boolean? = EduApiClient.YemunSchoolSave(년도, 시도, 학교, 학기, 주차, 반, 예문들)
                If fromServer.HasValue Then Return fromServer.Value
            End If

            Try
                ' ── 1) 기존 데이터 삭제 (시도+학교+학기+주차+반 매칭) ──
                Dim sWhere As String = String.Format( _
                    "Delete From TB_{0} Where xSido='{1}' And xSchool='{2}' And xHakki='{3}' And xJu='{4}' And xBigo='{5}'", _
                    년도, AddSlash(시도), AddSlash(학교), AddSlash(학기), 주차, AddSlash(반))
                If Not Execute(sWhere) Then Return False

                ' ── 2) 새 데이터 삽입 ──
                Dim rowNum As Integer = 0
                Dim allSaved As Boolean = True
                For Each 문자열 As String In 예문들
                    If 문자열 Is Nothing Then Continue For
                    Dim trimmedStr As String = 문자열.Trim()
                    If trimmedStr = "" Then Continue For
                    ' ※ ","→"·" 변환 및 10자 필터링은 PS_PMP/PMP_Web에서 처리된 데이터를 그대로 사용
                    rowNum += 1

                    Dim sSinx As String = String.Format( _
                        "Insert Into TB_{0} (xSido, xSchool, xHakki, xJu, xRow, XText, xBigo) Values ('{1}', '{2}', '{3}', '{4}', '{5}', '{6}', '{7}')", _
                        년도, AddSlash(시도), AddSlash(학교), AddSlash(학기), 주차, rowNum, AddSlash(문자열), AddSlash(반))
                    If Not Execute(sSinx) Then allSaved = False
                Next

                Return allSaved
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 우리학교 예문 1건 삭제 — 년도별 테이블 TB_{년도} WHERE xID=대상 ID
        ''' </summary>
        Public Function 삭제우리학교(ByVal 년도 As Integer, ByVal xID As String) As Boolean
            If xID Is Nothing OrElse xID.Trim() = "" Then Return False
            If EduApiClient.UseYemunServer() Then
                Dim fromServer As Boolean? = EduApiClient.YemunSchoolDelete(년도, xID)
                If fromServer.HasValue Then Return fromServer.Value
            End If
            Dim sql As String = String.Format("Delete From TB_{0} Where xID='{1}'", 년도, AddSlash(xID))
            Return Execute(sql)
        End Function

        ''' <summary>
        ''' 예문 1건 삭제 — TB_ye WHERE xID=대상 ID (이미지 파일은 호출 측에서 DirectoryGajeong.ImageDelete 처리)
        ''' </summary>
        Public Function 삭제예문(ByVal 학기 As String, ByVal 주차 As Integer, ByVal xID As String) As Boolean
            If xID Is Nothing OrElse xID.Trim() = "" Then Return False
            If EduApiClient.UseYemunServer() Then
                Dim fromServer As Boolean? = EduApiClient.YemunDelete(학기, 주차, xID)
                If fromServer.HasValue Then Return fromServer.Value
            End If
            Dim sql As String = String.Format("Delete From TB_ye Where xHakki='{0}' And xJu='{1}' And xID='{2}'", AddSlash(학기), 주차, AddSlash(xID))
            Return Execute(sql)
        End Function

    End Class
End Namespace
