Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms

    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        ' ── 시수표 (계획·실시·누계·기준) — 과목형과 같은 한 벌 ──
        Private Sub FillSisuTable(s As SheetView, startRow As Integer)
            ' Called with the footer start plus FOOT_SISU after the hour editor saves, so the
            ' table is redrawn from currentData into the same rows the document reader later
            ' scans.
            WeeklySisuTable.Fill(s, startRow, 3, thak, tban, hakki, tyear, currentData, Nothing)
        End Sub

        ''' <summary>현재 화면(=미리보기) 상태로 한글 변환기를 만든다.</summary>
        Private Function NewExporter() As WeeklyHorizHwpExporter
            ' The exporter takes the live spread and the current week, so it reflects what is on
            ' screen at the moment it is built.
            Dim ex As New WeeklyHorizHwpExporter(basePath, thak, tban, hakki, tyear, currentWeek,
                                                 fpSpread1, periodsPerDay, footerSlots)
            ' 단원명 칸을 따로 두면 단원 필드가 있는 양식(주간가로1)
            ex.OutputFormat = If(_단원명분리출력, 1, 0)
            ' The hour rows come from currentData, not from the sheet, unlike 새문서만들기, which reads
            ' them back from the visible footer rows.
            ex.SisuRows = WeeklySisuTable.ExportRows(thak, tban, hakki, tyear, currentData, Nothing)
            ' Header, 다짐 and approval values are shared with the official document path through
            ' the same settings object.
            Dim opt = 새문서만들기()
            ex.HeaderPeriod = opt.기간
            ' Trim drops the leading space when the school name is empty or Nothing.
            ex.HeaderSchoolClass = (If(AppSettings.gSchool, "") & " " & opt.학반).Trim()
            ex.HeaderDajim = opt.다짐
            ex.ApprovalUse = opt.결재란쓰나
            ex.ApprovalNames = opt.결재이름
            Return ex
        End Function

        ''' <summary>공식문서(문서 모델 → HWPX 또는 DOCX)를 한글출력자료에 만들고 경로를 돌려준다. 못 만들면 "".</summary>
        Private Function 공식문서만들기(docx As Boolean) As String
            ' A Nothing document ends the call with "" before any file name is made.
            Dim doc As Hwpx문서 = WeeklyHorizDoc.BuildDoc(새문서줄들(), 새문서만들기(), Nothing)
            If doc Is Nothing Then Return ""
            ' The time stamp to the second keeps repeated saves of the same week apart, for
            ' example "3학년 2반 주간학습안내 가로형 5주(…).hwpx".
            Dim name As String = thak & "학년 " & tban & "반 주간학습안내 가로형 " & 표시주차(currentWeek) & "주(" &
                                 DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ")" & If(docx, ".docx", ".hwpx")
            Dim outPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료", name)
            ' A failure here is swallowed. The writer below then meets the missing folder itself.
            Try : IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(outPath)) : Catch : End Try
            Return If(docx, DocxWriter.Write(doc, outPath), HwpxWriter.Write(doc, outPath))
        End Function

        ''' <summary>화면 시트의 요일별 수업 줄.</summary>
        Private Function 새문서줄들() As List(Of WeeklyHorizDoc.줄)
            If fpSpread1.Sheets.Count = 0 Then Return New List(Of WeeklyHorizDoc.줄)
            Return WeeklyHorizDoc.화면읽기(fpSpread1.ActiveSheet, periodsPerDay)
        End Function

        ''' <summary>문서 설정: 제목줄·결재란·아래칸·가정통신·시수 행과 양식(WeeklyDocStyleForm) 값.</summary>
        Private Function 새문서만들기() As WeeklyHorizDoc.설정
            Dim c As New WeeklyHorizDoc.설정
            c.형식 = If(_단원명분리출력, 1, 0)
            c.스타일 = WeeklyDocStyle.Load()
            c.학반 = tyear & "학년도 " & thak & "학년 " & tban & "반"
            ' 기간 is set only when currentWeek indexes weekRanges, which is 1-based against a
            ' 0-based list.
            If weekRanges IsNot Nothing AndAlso currentWeek >= 1 AndAlso currentWeek <= weekRanges.Count Then
                c.기간 = weekRanges(currentWeek - 1).StartMd & " ~ " & weekRanges(currentWeek - 1).EndMd &
                         " · 제" & 표시주차(currentWeek) & "주"
            End If
            c.다짐 = If(txtDajim.Text, "").Trim()
            c.읽을책 = If(txtBookOfWeek.Text, "").Trim()
            Try
                ' If loading fails, the approval fields keep their defaults.
                Dim a = ApprovalConfigForm.LoadSetting(thak, tban, tyear)
                c.결재란쓰나 = a.Item1 : c.결재이름 = a.Item2
            Catch : End Try
            ' Without a sheet, the footer-derived fields stay unset.
            If fpSpread1.Sheets.Count = 0 Then Return c
            Dim sv As SheetView = fpSpread1.ActiveSheet
            Dim fs As Integer = 2 + periodsPerDay * 5
            ' A row counts as shown only if it exists, is visible and is taller than 1 pixel, so
            ' collapsed footer blocks are left out of the document.
            Dim shown = Function(r As Integer) r < sv.RowCount AndAlso sv.Rows(r).Visible AndAlso sv.Rows(r).Height > 1
            If c.스타일.특별콘텐츠 Then
                Dim 아래 = WeeklyHorizDoc.아래칸읽기(sv, periodsPerDay, ActiveSlots())
                If 아래.Count > 0 Then c.아래칸 = 아래
            End If
            ' Only the first notice row is tested. Then 13 rows of column 3 are read, blank ones
            ' are skipped and CRLF becomes LF.
            If c.스타일.가정통신 AndAlso shown(fs + FOOT_GAJEONG) Then
                Dim 통신들 As New List(Of String)
                For k As Integer = 0 To 12
                    Dim v = SafeCellText(sv, fs + FOOT_GAJEONG + k, 3).Replace(vbCrLf, vbLf)
                    If v.Trim() <> "" Then 통신들.Add(v)
                Next
                If 통신들.Count > 0 Then c.가정통신들 = 통신들
            End If
            If c.스타일.시수계 AndAlso shown(fs + FOOT_SISU) Then
                Dim 행들 As New List(Of String())
                For k As Integer = 0 To 4
                    Dim row As New List(Of String) From {SafeCellText(sv, fs + FOOT_SISU + k, 0)}
                    ' Column 0 gives the row label and column 3 is split on spaces and tabs, so "3
                    ' 2 5" becomes label, "3", "2", "5".
                    row.AddRange(SafeCellText(sv, fs + FOOT_SISU + k, 3).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries))
                    행들.Add(row.ToArray())
                Next
                ' Rows holding only their label do not count, so an empty table is not exported.
                If 행들.Any(Function(rw) rw.Length > 1) Then c.시수행들 = 행들
            End If
            Return c
        End Function

        ''' <summary>테스트 훅(EASYEDU_TYPETEST): 창이 뜬 뒤 한 번만 그 형태의 주간학습 창으로 넘어간다.</summary>
        Private Sub OnTypeTestAutoNavigate(typeId As Integer)
            Dim handler As New SwitchTypeHandler(Nothing) With {.TypeId = typeId, .OwnerForm = Me}
            ' The 300 ms delay lets the form finish showing. The tick stops and disposes the
            ' timer, so the switch runs once.
            Dim t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub(s, e)
                                   t.Stop() : t.Dispose()
                                   handler.SwitchToStoredType()
                               End Sub
            t.Start()
        End Sub

    End Class

End Namespace
