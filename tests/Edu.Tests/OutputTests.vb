Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms

Public Class OutputTests
    Private Shared Function Table(cols As String, ParamArray rows As String()()) As DataTable
        Dim dt As New DataTable()
        For Each c In cols.Split(","c) : dt.Columns.Add(c) : Next
        For Each r In rows : dt.Rows.Add(r) : Next
        Return dt
    End Function

    Private Shared Sub Seed()
        EasyEduDb.Save학사일정(3, Table("항목명,날짜,요일,학기", {"시업식", "2027-03-02", "화", "1학기"}, {"여름방학식", "2027-07-16", "금", "1학기"}, {"2학기시작일", "2027-08-17", "화", "2학기"}, {"종업식", "2028-01-06", "목", "2학기"}))
        EasyEduDb.Save공휴일(3, Table("날짜,요일,휴일명", {"2027-05-05", "수", "어린이날"}))
        EasyEduDb.Save학교행사(Table("순번,날짜,요일,행사명,적용학년,시작시간,종료시간,적용과목", {"1", "2027-04-21", "수", "봄맞이운동회", "전학년", "1", "4", "창"}))
        EasyEduDb.Save학년행사(3, Table("순번,날짜,요일,행사명,시작시간,종료시간,적용과목", {"1", "2027-05-12", "수", "과학관현장학습", "1", "6", "창"}))
        Dim bt = Table("요일,교시,과목명")
        For Each d In {"월", "화", "수", "목", "금"}
            For p = 1 To 5 : bt.Rows.Add(d, p, If(p = 1, "국어", If(p = 2, "수학", "과학"))) : Next
        Next
        EasyEduDb.Save기본시간표(3, 1, "1학기", AppSettings.gYear, bt)
        Dim q = Function(a As String()) "[" & String.Join(",", a.Select(Function(x) ChrW(34) & x & ChrW(34))) & "]"
        Dim day = q({"국", "수", "과", "사", "체", "", "", "", "", ""})
        Dim json = "{'weeks':[{'week':1,'period':'3.2~3.5','days':4,'mon':D,'tue':D,'wed':D,'thu':D,'fri':D,'bigo':'새학기적응주간'},{'week':2,'period':'8.17~8.20','days':4,'mon':D,'tue':D,'wed':D,'thu':D,'fri':D,'bigo':'2학기첫주'}],'totalDays':4}".Replace("'", ChrW(34)).Replace("D", day)
        EasyEduDb.Save연간시간표2(3, 1, "연간", AppSettings.gYear, "", json)
        EasyEduDb.Save시수조정(3, AppSettings.gYear, Table("학기구분,교과명,기준시수,증감시수,편성시수,일학기시수,이학기시수,비례모드", {"홀수학년", "국어", "204", "6", "210", "105", "105", "52:48"}, {"홀수학년", "창의적체험활동", "102", "0", "102", "51", "51", "52:48"}))
        Services.EduApiClient.TukClassSave(AppSettings.gCity, AppSettings.gSchool, New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"name", "과학실"}, {"count", "1"}}})
        Services.EduApiClient.TukTotalSave(AppSettings.gCity, AppSettings.gSchool, "1학기", New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"day", "1"}, {"time", "2"}, {"subject", "3-1 과학실험"}, {"room", "과학실"}}})
    End Sub

    Private Shared Function ZipText(path As String) As String
        Dim sb As New StringBuilder
        Using z = ZipFile.OpenRead(path)
            For Each e In z.Entries.Where(Function(x) x.FullName.EndsWith(".xml"))
                Using r As New StreamReader(e.Open()) : sb.Append(r.ReadToEnd()) : End Using
            Next
        End Using
        Return sb.ToString()
    End Function

    <Fact>
    Public Sub Sweep()
        EduEnv.Init(3, 1)
        Seed()
        Dim log As New StringBuilder
        Dim cases = "haksadoc/std haksadoc/ilram haksadoc/sum haksadoc/stat haksadoc/cal haksa/ hakgyohangsa/ hangsa/ hangsaschool1/ hangsaschool2/ hangsaschool3/ hangsagrade1/ hangsagrade2/ hangsagrade3/ bigyo/ timebasic/basicdoc timebasic/basic timeyear/yeardoc timeyear/yearweek timeyear/yearsisu basic/ yeargrid/ weeklyplan/1 specialroom/detail specialroom/simple sijeong/grade sijeong/class jd_gwamok/ jd_all/ jindo/ jindoall/ jindomonth/ jindoweek/ jindohak/ kandoc/sisu kandoc/yeongan kandoc/byarea kancurri/ curri/ sisudoc/timeplan sisudoc/allgradetime sisudoc/jeungbae sisudoc/changcheplan sisudoc/hakjaplan sisudoc/jinroplan sisudoc/sisualloc sisudoc/sisuallocgun sisudoc/sisuallochakki".Split(" "c).Select(Function(x) x.Split("/"c)).ToArray()
        OutputHubForm._조용히 = True
        Using owner As New Form, holder As New Panel
            For Each c In cases
                Dim line = c(0) & "/" & c(1) & ": "
                File.AppendAllText("/tmp/h15_sweep.txt", "> " & line & vbLf)
                Try
                    Dim html = OutputHubForm.열기(c(0), 3, 1, "1학기", "국", c(1), Nothing)
                    If html <> "" AndAlso File.Exists(html) Then html = File.ReadAllText(html)
                    Directory.CreateDirectory("/tmp/h15_html") : File.WriteAllText("/tmp/h15_html/" & c(0) & "_" & c(1) & ".html", html)
                    line &= "html=" & html.Length & If(html.Contains("봄맞이운동회"), " +school", "") & If(html.Contains("과학관현장학습"), " +grade", "") & If(html.Contains("시업식"), " +haksa", "") & If(html.Contains("과학") OrElse html.Contains("수학"), " +tt", "") & If(html.Contains("새학기적응주간"), " +bigo", "") & If(html.Contains("210"), " +210", "") & If(html.Contains("과학실"), " +room", "")
                    holder.Controls.Clear()
                    OutputPreviewForm.담을자리 = holder
                    Dim r = OutputHubForm.열기(c(0), 3, 1, "1학기", "국", c(1), owner)
                    OutputPreviewForm.담을자리 = Nothing
                    Dim pv = holder.Controls.OfType(Of OutputPreviewForm)().FirstOrDefault()
                    If pv Is Nothing Then pv = Application.OpenForms.OfType(Of OutputPreviewForm)().LastOrDefault()
                    line &= " open=" & r & " pv=" & (pv IsNot Nothing)
                    If pv IsNot Nothing Then
                        For Each mk In {pv.MakeHwp, pv.MakeDocx}
                            If mk Is Nothing Then line &= " [no maker]" : Continue For
                            Try
                                OutputHubForm._조용히 = True
                                Dim p = mk.Invoke("")
                                If p.EndsWith(".html") Then p = New DirectoryInfo(Path.Combine(AppSettings.GetBasePath(), "한글출력자료")).GetFiles("*.hwpx").OrderBy(Function(f) f.LastWriteTime).Last().FullName
                                line &= " -> " & p
                                If p <> "" AndAlso File.Exists(p) Then
                                    Dim x = ZipText(p)
                                    line &= " zip=" & x.Length & If(x.Contains("봄맞이운동회"), " +school", "") & If(x.Contains("과학관현장학습"), " +grade", "") & If(x.Contains("시업식"), " +haksa", "") & If(x.Contains("과학") OrElse x.Contains("수학"), " +tt", "") & If(x.Contains("새학기적응주간"), " +bigo", "") & If(x.Contains("210"), " +210", "") & If(x.Contains("과학실"), " +room", "")
                                End If
                            Catch ex As Exception
                                line &= " MAKE-EX " & ex.GetType().Name & ": " & ex.Message & " @ " & ex.StackTrace.Split(ChrW(10)).FirstOrDefault()
                            End Try
                        Next
                        pv.Close()
                    End If
                Catch ex As Exception
                    line &= " EX " & ex.GetType().Name & ": " & ex.Message & " @ " & ex.StackTrace.Split(ChrW(10)).FirstOrDefault()
                End Try
                File.AppendAllText("/tmp/h15_sweep.txt", line & vbLf)
            Next
        End Using
    End Sub
End Class
