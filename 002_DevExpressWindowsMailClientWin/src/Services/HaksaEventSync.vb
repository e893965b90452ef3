Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
' ============================================================================
' HaksaEventSync — 학사일정의 행사 날짜를 학교행사·학년행사에 반영하는 공용 코드
'
' 행사 8종의 날짜는 "학사일정"을 따릅니다. 학사일정에서 항목명으로 행사를 찾아
' Sync학교행사(전학년)와 Sync학년행사(학년별)가 같이 씁니다. 호출하는 쪽은
' 이 코드의 리턴 문자열을 안내 창에 찍을 뿐입니다. 여기서 날짜를 지어내지
' 않습니다.
' ============================================================================
    Public Module HaksaEventSync

        ' 학사일정에서 행사로 옮길 항목 이름들. 날짜는 학사일정이 정합니다.
        Private ReadOnly 기본행사들 As String() = {"시업식", "입학식", "여름방학식", "여름개학식",
                                             "겨울방학식", "겨울개학식", "졸업식", "종업식"}

        ''' <summary>학사일정에서 행사 이름만 뽑은 날짜 줄(행사명, yyyy.MM.dd, 요일)들.</summary>
        Private Function 학사행사들() As List(Of String())
            Dim 목록 As New List(Of String())
            Try
                ' Reads the school-wide calendar (grade 0). A failure part way through returns
                ' only the rows read so far.
                For Each r As DataRow In EasyEduDb.Get학사일정(0).Rows
                    Dim 항목 = Convert.ToString(r("항목명")).Trim()
                    ' Names must match one of the eight exactly after trimming. Other calendar
                    ' items are ignored.
                    If Array.IndexOf(기본행사들, 항목) < 0 Then Continue For
                    Dim 날짜 = Convert.ToString(r("날짜")).Trim()
                    ' An event with no date never reaches the event lists.
                    If 날짜 = "" Then Continue For
                    목록.Add({항목, 날짜, Convert.ToString(r("요일")).Trim()})
                Next
            Catch
            End Try
            Return 목록
        End Function

        ''' <summary>
        ''' 전학년 — 학교행사가 아직 한 줄도 없으면 학사일정에서 행사 줄을 모두 만들고,
        ''' 이미 있으면 행사명이 같은 줄만 날짜를 맞춤. 행사 추가·제거는 하지 않음.
        ''' </summary>
        Public Function Sync학교행사() As String
            Try
                Dim ev = 학사행사들()
                If ev.Count = 0 Then Return ""
                Dim dt As DataTable = Nothing
                Try : dt = EasyEduDb.Get학교행사() : Catch : Return "" : End Try
                Dim cols As String() = {"순번", "날짜", "요일", "행사명", "적용학년",
                    "학년1", "학년2", "학년3", "학년4", "학년5", "학년6",
                    "시작시간", "종료시간", "적용과목", "영역", "학습주제",
                    "관련영역1", "관련영역2", "관련영역3", "상세", "업무부서", "비고"}
                ' Used when the fetch returned nothing or no columns. Every column is a string.
                If dt Is Nothing OrElse dt.Columns.Count = 0 Then
                    dt = New DataTable()
                    For Each c In cols : dt.Columns.Add(c, GetType(String)) : Next
                End If
                ' A full set of rows is created only when the table is empty. Otherwise only dates
                ' are changed.
                If dt.Rows.Count = 0 Then
                    ' 새 줄 — 적용학년은 "전학년", 학년1~6에 '1'
                    Dim 순번 As Integer = 0
                    For Each e In ev
                        순번 += 1
                        Dim nr = dt.NewRow()
                        For Each col As DataColumn In dt.Columns
                            ' Fills string columns with "" so no DBNull is saved. Columns of other
                            ' types keep DBNull.
                            If col.DataType Is GetType(String) Then nr(col.ColumnName) = ""
                        Next
                        nr("순번") = 순번.ToString() : nr("날짜") = e(1) : nr("요일") = e(2)
                        nr("행사명") = e(0) : nr("적용학년") = "전학년"
                        ' Columns 학년1 to 학년6 must exist in the fetched table. If they don't, the
                        ' outer Catch returns "" and nothing is saved.
                        For 학년 As Integer = 1 To 6 : nr("학년" & 학년) = "1" : Next
                        dt.Rows.Add(nr)
                    Next
                    EasyEduDb.Save학교행사(dt)
                    Return "학사일정 행사 " & ev.Count & "줄을 채웠습니다"
                End If
                Dim 고침 As Integer = 0
                For Each e In ev
                    For Each er As DataRow In dt.Rows
                        ' Every row with a matching name is updated, duplicates included. Dates
                        ' are compared as text, so the same day in another format counts as a
                        ' change.
                        If Convert.ToString(er("행사명")).Trim() <> e(0) Then Continue For
                        If Convert.ToString(er("날짜")).Trim() = e(1) Then Continue For
                        er("날짜") = e(1) : er("요일") = e(2) : 고침 += 1
                    Next
                Next
                If 고침 > 0 Then
                    EasyEduDb.Save학교행사(dt)
                    Return "학사일정 변경에 맞춰 " & 고침 & "줄 날짜를 고쳤습니다"
                End If
                Return ""
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' 학년별 — "입학식"은 1학년만, "졸업식"·"종업식"은 그 학년의 끝 항목과
        ''' 같을 때만 맡음. 나머지 행사는 모두 맡음. 줄이 없으면 자기 몫을 모두
        ''' 만들고, 있으면 행사명이 같은 줄만 날짜를 맞춤.
        ''' </summary>
        Public Function Sync학년행사(학년 As Integer) As String
            Try
                If 학년 < 1 OrElse 학년 > 6 Then Return ""
                Dim ev = 학사행사들()
                If ev.Count = 0 Then Return ""
                Dim 자기종업식 As String = "종업식"
                ' Falls back to "종업식" if the calculator throws. The result decides whether this
                ' grade takes 졸업식 or 종업식.
                Try : 자기종업식 = DevExpress.WindowsMailClient.Win.Modules.Haksa.학사일정계산기.학년끝항목(학년) : Catch : End Try
                Dim 맡을것 As New List(Of String())
                For Each e In ev
                    Select Case e(0)
                        Case "입학식" : If 학년 = 1 Then 맡을것.Add(e)
                        ' Only the closing event that matches this grade's end item is taken.
                        Case "졸업식", "종업식" : If e(0) = 자기종업식 Then 맡을것.Add(e)
                        Case Else : 맡을것.Add(e)
                    End Select
                Next
                If 맡을것.Count = 0 Then Return ""

                Dim dt As DataTable = Nothing
                Try : dt = EasyEduDb.Get학년행사(학년) : Catch : Return "" : End Try
                Dim cols As String() = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간",
                    "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3",
                    "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
                If dt Is Nothing OrElse dt.Columns.Count = 0 Then
                    dt = New DataTable()
                    For Each c In cols : dt.Columns.Add(c, GetType(String)) : Next
                End If
                If dt.Rows.Count = 0 Then
                    ' 새 줄 — 시작·종료시간에 '1'
                    Dim 순번 As Integer = 0
                    For Each e In 맡을것
                        순번 += 1
                        Dim nr = dt.NewRow()
                        For Each col As DataColumn In dt.Columns
                            If col.DataType Is GetType(String) Then nr(col.ColumnName) = ""
                        Next
                        nr("순번") = 순번.ToString() : nr("날짜") = e(1) : nr("요일") = e(2)
                        ' New grade rows get "1" as both start and end time.
                        nr("행사명") = e(0) : nr("시작시간") = "1" : nr("종료시간") = "1"
                        dt.Rows.Add(nr)
                    Next
                    EasyEduDb.Save학년행사(학년, dt)
                    Return "학사일정 행사 " & 맡을것.Count & "줄을 채웠습니다"
                End If
                Dim 고침 As Integer = 0
                For Each e In 맡을것
                    ' Same date-only update as the school-wide list, limited to this grade's
                    ' events.
                    For Each er As DataRow In dt.Rows
                        If Convert.ToString(er("행사명")).Trim() <> e(0) Then Continue For
                        If Convert.ToString(er("날짜")).Trim() = e(1) Then Continue For
                        er("날짜") = e(1) : er("요일") = e(2) : 고침 += 1
                    Next
                Next
                If 고침 > 0 Then
                    EasyEduDb.Save학년행사(학년, dt)
                    Return "학사일정 변경에 맞춰 " & 고침 & "줄 날짜를 고쳤습니다"
                End If
                Return ""
            Catch
                Return ""
            End Try
        End Function

    End Module
End Namespace
