Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Modules.Sisupyo

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class ExportSettings
        ''' <summary>
        ''' Holds small export-settings objects for the output hub, whose methods each build one
        ''' document and then return it, write it as HWPX or DOCX, or write it and open it through
        ''' the shell. Most classes are filled field by field or copied from another instance
        ''' through a constructor that accepts a Nothing source. Their methods pass those fields to
        ''' JindoDoc, the HWPX and DOCX writers and helpers of the enclosing form. Where these paths
        ''' fail, the code returns an empty string. Written file names carry a timestamp down to the
        ''' second. Smaller helpers read option flags, remove duplicate notice items, match grade
        ''' and term tuples, and log per-document write results into a shared StringBuilder.
        ''' </summary>
        Public AreaMode As Boolean
        Public Grade As Integer
        Public Semester As Integer
        Public SubjectName As String

        ''' <summary>
        ''' Builds the plan document chosen by AreaMode, writes it as HWPX into the 한글출력자료 folder
        ''' under the base path, and opens it through the shell. A Nothing document or an empty
        ''' writer result returns an empty string before anything is launched.
        ''' </summary>
        Friend Function OpenHwpxPlan(tag As String) As String
            Dim doc As Hwpx문서 = If(AreaMode, JindoDoc.BuildDoc영역별(Grade, Semester, SubjectName, 지면읽기()), JindoDoc.BuildDoc관련영역(Grade, Semester, SubjectName, 지면읽기()))
            If doc Is Nothing Then Return ""
            ' The name combines the grade, the plan kind picked by AreaMode and a timestamp down
            ' to the second, so exports made in different seconds get different file names.
            Dim target As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 " & If(AreaMode, "영역별 연간계획", "관련지도 영역 연간계획") & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
            Dim written As String = HwpxWriter.Write(doc, target)
            If written = "" Then Return ""
            ' A launch failure is swallowed. The file is already written, so the fixed success
            ' text is still returned.
            Try
                Process.Start(New ProcessStartInfo(written) With {.UseShellExecute = True})
            Catch ex As Exception
            End Try
            Return "열었습니다"
        End Function

        ''' <summary>
        ''' Uses the same document choice and folder as OpenHwpxPlan but with a .docx name, and
        ''' returns the DocxWriter result as it is without opening anything.
        ''' </summary>
        Friend Function SaveDocxPlan(tag As String) As String
            Dim doc As Hwpx문서 = If(AreaMode, JindoDoc.BuildDoc영역별(Grade, Semester, SubjectName, 지면읽기()), JindoDoc.BuildDoc관련영역(Grade, Semester, SubjectName, 지면읽기()))
            If doc Is Nothing Then Return ""
            Dim target As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 " & If(AreaMode, "영역별 연간계획", "관련지도 영역 연간계획") & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
            Return DocxWriter.Write(doc, target)
        End Function

        ''' <summary>
        ''' Returns the same AreaMode-selected document without writing any file; a Nothing result
        ''' passes straight through.
        ''' </summary>
        Friend Function BuildPlanDocument(tag As String) As Hwpx문서
            Return If(AreaMode, JindoDoc.BuildDoc영역별(Grade, Semester, SubjectName, 지면읽기()), JindoDoc.BuildDoc관련영역(Grade, Semester, SubjectName, 지면읽기()))
        End Function
    End Class

    ''' <summary>
    ''' Snapshot of the progress-table choices; its methods use these flags to pick between the
    ''' all-subject and single-subject builders and between HTML, HWPX and DOCX output.
    ''' </summary>
    Friend NotInheritable Class ProgressTableArgs
        Public IsHtmlOutput As Boolean
        Public IsAllSubjects As Boolean
        Public Grade As Integer
        Public ClassNumber As Integer
        Public Period As String
        ''' <summary>
        ''' May be Nothing; the all-subject calls then pass Nothing instead of reading 열과목.
        ''' </summary>
        Public Options As 출력옵션
        Public IncludeNotes As Boolean
        Public IncludeActivities As Boolean
        Public ExtraText As String
        Public OutputFolder As String
        Public SchoolYear As String
        Public FormName As String
        Public SubjectLabel As String
        ''' <summary>
        ''' Read only by the JindoDoc.BuildDoc calls of the single-subject HWPX and DOCX routes; the
        ''' HTML route passes the subject string instead.
        ''' </summary>
        Public ProgramCode As String

        ''' <summary>
        ''' Copies every field from other, and a Nothing source leaves all defaults. Options is a
        ''' reference type, so the copy shares the same 출력옵션 object.
        ''' </summary>
        Public Sub New(other As ProgressTableArgs)
            If other IsNot Nothing Then
                IsHtmlOutput = other.IsHtmlOutput
                IsAllSubjects = other.IsAllSubjects
                Grade = other.Grade
                ClassNumber = other.ClassNumber
                Period = other.Period
                Options = other.Options
                IncludeNotes = other.IncludeNotes
                IncludeActivities = other.IncludeActivities
                ExtraText = other.ExtraText
                OutputFolder = other.OutputFolder
                SchoolYear = other.SchoolYear
                FormName = other.FormName
                SubjectLabel = other.SubjectLabel
                ProgramCode = other.ProgramCode
            End If
        End Sub

        ''' <summary>
        ''' Produces the progress table as an HTML file along one of three routes. With IsHtmlOutput
        ''' it gets finished HTML from JindoDoc and writes it itself. Otherwise it gathers
        ''' per-semester fragments, a matrix per semester for all subjects or JindoRowProvider rows
        ''' for one subject, and passes them with a Temp path to
        ''' SpreadHtmlBuilder.BuildManyFromFragments. Any empty stage yields an empty string.
        ''' </summary>
        Friend Function BuildHtmlFile(subj As String) As String
            Dim result As String
            Dim fragments As List(Of Tuple(Of String, String))
            Dim subjects As String()()
            Dim terms As String()
            Dim outPath As String
            If IsHtmlOutput Then
                Dim html As String
                If IsAllSubjects Then
                    html = JindoDoc.Build전과목(Grade, ClassNumber, Period, If(Options Is Nothing, Nothing, Options.열과목))
                Else
                    html = JindoDoc.Build(Grade, ClassNumber, Period, subj, IncludeNotes, IncludeActivities, 칸켬(Options, "관련"), 칸켬(Options, "비고"), 칸켬(Options, "쪽수"), 칸켬(Options, "차시"), 칸켬(Options, "학습활동"), 칸켬(Options, "병합"), ExtraText)
                End If
                If html = "" Then
                    result = ""
                Else
                    ' The Temp file name is fixed per subject, or one shared name for all
                    ' subjects, so each run overwrites the previous file for that subject.
                    Dim htmlPath As String = Path.Combine(OutputFolder, "프로그램자료", "Temp", If(IsAllSubjects, "출력_진도표_전과목.html", "출력_진도표_" & subj & ".html"))
                    Try
                        Directory.CreateDirectory(Path.GetDirectoryName(htmlPath))
                        ' Writes UTF-8 without a byte order mark. Any directory or write error
                        ' returns an empty string instead of a path.
                        File.WriteAllText(htmlPath, html, New UTF8Encoding(False))
                    Catch ex As Exception
                        Return ""
                    End Try
                    result = htmlPath
                End If
            Else
                If IsAllSubjects Then
                    Dim columns As List(Of String()) = 전과목열목록(Grade, Options)
                    ' '연간' expands to both semesters and any other period is used as the single
                    ' semester. A caption is attached only when there are two: 연간 gives fragments
                    ' captioned 1학기 and 2학기, while 1학기 alone gives one uncaptioned fragment.
                    Dim semesters As String() = If(Period = "연간", New String() {"1학기", "2학기"}, New String() {Period})
                    Dim parts As New List(Of Tuple(Of String, String))
                    For Each sem As String In semesters
                        Dim piece As String = 전과목매트릭스조각(Grade, ClassNumber, sem, SchoolYear, columns, Options)
                        If piece <> "" Then parts.Add(Tuple.Create(If(semesters.Length > 1, sem, ""), piece))
                    Next
                    ' If no semester produced a matrix piece, nothing is built and the result is
                    ' empty.
                    If parts.Count = 0 Then
                        result = ""
                    Else
                        result = SpreadHtmlBuilder.BuildManyFromFragments(parts, Grade & "학년 " & ClassNumber & "반 전과목진도표", AppSettings.gSchool & "   ·   " & SchoolYear & "학년도   ·   " & Period, Path.Combine(OutputFolder, "프로그램자료", "Temp", "출력_진도표_전과목.html"), "")
                    End If
                Else
                    fragments = New List(Of Tuple(Of String, String))
                    ' A one-element list pairs the subject code with its name from 과목이름, so the
                    ' outer loop runs once and the inner loop runs once per term.
                    subjects = New String()() {New String() {subj, 과목이름(Grade, subj)}}
                    terms = If(Period = "연간", New String() {"1학기", "2학기"}, New String() {Period})
                    For Each subjectPair As String() In subjects
                        For Each term As String In terms
                            Dim rows As List(Of 진도행) = JindoRowProvider.Build(Grade, ClassNumber, term, SchoolYear, subjectPair(0))
                            ' Terms without rows, or whose fragment comes back empty, are skipped
                            ' rather than adding an empty section.
                            If rows Is Nothing OrElse rows.Count = 0 Then Continue For
                            Dim piece As String = 진도표조각(rows, subjectPair(0), FormName, Options)
                            If piece = "" Then Continue For
                            Dim caption As String = ""
                            ' Caption rule: subject name plus term when all subjects span two
                            ' terms, subject name alone for all subjects over one term, term alone
                            ' for one subject over two terms, and blank otherwise.
                            If IsAllSubjects AndAlso terms.Length > 1 Then
                                caption = subjectPair(1) & " · " & term
                            ElseIf IsAllSubjects Then
                                caption = subjectPair(1)
                            ElseIf terms.Length > 1 Then
                                caption = term
                            End If
                            fragments.Add(Tuple.Create(caption, piece))
                        Next
                    Next
                    ' An empty fragment list returns an empty string without calling the HTML
                    ' builder.
                    If fragments.Count = 0 Then
                        result = ""
                    Else
                        outPath = Path.Combine(OutputFolder, "프로그램자료", "Temp", If(IsAllSubjects, "출력_진도표_전과목.html", "출력_진도표_" & subj & ".html"))
                        ' The title joins grade, class, either 전과목 or SubjectLabel, and 양식이름 of
                        ' FormName. The subtitle joins school, school year and period.
                        result = SpreadHtmlBuilder.BuildManyFromFragments(fragments, Grade & "학년 " & ClassNumber & "반 " & If(IsAllSubjects, "전과목 ", SubjectLabel & " ") & 양식이름(FormName), AppSettings.gSchool & "   ·   " & SchoolYear & "학년도   ·   " & Period, outPath, "")
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Opens the progress table as HWPX. For all subjects, IsHtmlOutput chooses between a
        ''' JindoDoc.BuildDoc전과목 document written here and 전과목한글만들기, which returns a file path. A
        ''' single subject always goes through JindoDoc.BuildDoc with ProgramCode. Each route
        ''' launches the file through the shell, swallows launch errors and returns the fixed
        ''' success text, or returns an empty string when the document or file is missing.
        ''' </summary>
        Friend Function OpenHwpxOutput(tag As String) As String
            Dim doc As Hwpx문서
            Dim target As String
            Dim written As String
            If IsAllSubjects Then
                Dim made As String
                If IsHtmlOutput Then
                    Dim allDoc As Hwpx문서 = JindoDoc.BuildDoc전과목(Grade, ClassNumber, Period, 지면읽기(), If(Options Is Nothing, Nothing, Options.열과목))
                    If allDoc Is Nothing Then Return ""
                    Dim allTarget As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 연간 교육과정 운영계획(진도표)(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
                    Dim allWritten As String = HwpxWriter.Write(allDoc, allTarget)
                    If allWritten = "" Then Return ""
                    Try
                        Process.Start(New ProcessStartInfo(allWritten) With {.UseShellExecute = True})
                    Catch ex As Exception
                    End Try
                    Return "열었습니다"
                Else
                    ' The returned path is launched directly; an empty string means nothing was
                    ' made.
                    made = 전과목한글만들기(Grade, ClassNumber, Period, "hwpx", Options)
                    If made = "" Then Return ""
                    Try
                        Process.Start(New ProcessStartInfo(made) With {.UseShellExecute = True})
                    Catch ex As Exception
                    End Try
                    Return "열었습니다"
                End If
            Else
                doc = JindoDoc.BuildDoc(Grade, ClassNumber, Period, ProgramCode, 지면읽기(), IncludeNotes, IncludeActivities, 칸켬(Options, "관련"), 칸켬(Options, "비고"), 칸켬(Options, "쪽수"), 칸켬(Options, "차시"), 칸켬(Options, "학습활동"), 칸켬(Options, "병합"), ExtraText)
                If doc Is Nothing Then Return ""
                ' Single-subject file names use SubjectLabel plus a timestamp down to the second.
                target = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 " & SubjectLabel & " 진도표(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
                written = HwpxWriter.Write(doc, target)
                If written = "" Then Return ""
                Try
                    Process.Start(New ProcessStartInfo(written) With {.UseShellExecute = True})
                Catch ex As Exception
                End Try
                Return "열었습니다"
            End If
        End Function

        ''' <summary>
        ''' DOCX counterpart of the all-subject route. IsHtmlOutput picks either the JindoDoc
        ''' document written by DocxWriter or 전과목한글만들기 asked for docx. IsAllSubjects is not checked
        ''' here.
        ''' </summary>
        Friend Function ExportDocxOutput(tag As String) As String
            If IsHtmlOutput Then
                Dim doc As Hwpx문서 = JindoDoc.BuildDoc전과목(Grade, ClassNumber, Period, 지면읽기(), If(Options Is Nothing, Nothing, Options.열과목))
                If doc Is Nothing Then Return ""
                Dim target As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 연간 교육과정 운영계획(진도표)(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
                Return DocxWriter.Write(doc, target)
            Else
                Return 전과목한글만들기(Grade, ClassNumber, Period, "docx", Options)
            End If
        End Function

        ''' <summary>
        ''' Single-subject DOCX export built with the same JindoDoc.BuildDoc arguments as the HWPX
        ''' route; it returns DocxWriter's result.
        ''' </summary>
        Friend Function ExportDocxForProgress(tag As String) As String
            Dim doc As Hwpx문서 = JindoDoc.BuildDoc(Grade, ClassNumber, Period, ProgramCode, 지면읽기(), IncludeNotes, IncludeActivities, 칸켬(Options, "관련"), 칸켬(Options, "비고"), 칸켬(Options, "쪽수"), 칸켬(Options, "차시"), 칸켬(Options, "학습활동"), 칸켬(Options, "병합"), ExtraText)
            If doc Is Nothing Then Return ""
            Dim target As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", Grade & "학년 " & SubjectLabel & " 진도표(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
            Return DocxWriter.Write(doc, target)
        End Function

        ''' <summary>
        ''' Returns the unwritten document for the subject scope that IsAllSubjects selects; a
        ''' Nothing result is passed through.
        ''' </summary>
        Friend Function BuildHwpxDocument(tag As String) As Hwpx문서
            If IsAllSubjects Then
                Return JindoDoc.BuildDoc전과목(Grade, ClassNumber, Period, 지면읽기(), If(Options Is Nothing, Nothing, Options.열과목))
            Else
                Return JindoDoc.BuildDoc(Grade, ClassNumber, Period, ProgramCode, 지면읽기(), IncludeNotes, IncludeActivities, 칸켬(Options, "관련"), 칸켬(Options, "비고"), 칸켬(Options, "쪽수"), 칸켬(Options, "차시"), 칸켬(Options, "학습활동"), 칸켬(Options, "병합"), ExtraText)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Makes table cells that carry the CellBackground set on this instance.
    ''' </summary>
    Friend NotInheritable Class CellStyleFactory
        Public CellBackground As String

        Public Sub New(other As CellStyleFactory)
            If other IsNot Nothing Then CellBackground = other.CellBackground
        End Sub

        ''' <summary>
        ''' The object initializer runs after the constructor, so 배경 ends up as CellBackground
        ''' whatever the constructor set, even when CellBackground is Nothing.
        ''' </summary>
        Friend Function CreateCell(글 As String) As Hwpx표칸
            Return New Hwpx표칸(글, 9.0F, True, "#FFFFFF") With {.배경 = CellBackground}
        End Function
    End Class

    Friend NotInheritable Class DocOptionsContext
        ''' <summary>
        ''' Shared with any instance copied from this one, because the constructor copies the
        ''' reference.
        ''' </summary>
        Public Flags As Dictionary(Of String, Boolean)

        Public Sub New(other As DocOptionsContext)
            If other IsNot Nothing Then Flags = other.Flags
        End Sub

        ''' <summary>
        ''' Returns 기본 when there is no dictionary or the key is absent, and the stored value
        ''' otherwise. For example, with Flags holding a = False, GetFlag("a", True) is False and
        ''' GetFlag("b", True) is True.
        ''' </summary>
        Friend Function GetFlag(k As String, 기본 As Boolean) As Boolean
            If Flags Is Nothing OrElse Not Flags.ContainsKey(k) Then Return 기본
            Return Flags(k)
        End Function
    End Class

    ''' <summary>
    ''' Plain carrier of grade, class, subject, title and options, read by GuideExportContext
    ''' through its Schedule field.
    ''' </summary>
    Friend NotInheritable Class ParentProgressArgs
        Public Grade As Integer
        Public ClassNumber As Integer
        Public Subject As String
        Public Title As String
        Public Options As 출력옵션

        Public Sub New(other As ParentProgressArgs)
            If other IsNot Nothing Then
                Grade = other.Grade
                ClassNumber = other.ClassNumber
                Subject = other.Subject
                Title = other.Title
                Options = other.Options
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Builds the progress guide document from Schedule plus this instance's title and header
    ''' switch, then either writes it and opens it or only writes it.
    ''' </summary>
    Friend NotInheritable Class GuideExportContext
        Public Title As String
        Public IncludeHeader As Boolean
        Public FilePath As String
        Public DisplayName As String
        Public Preview As OutputPreviewForm
        ''' <summary>
        ''' Must be assigned before either method runs, because both read grade, class, subject,
        ''' title and options from it.
        ''' </summary>
        Public Schedule As ParentProgressArgs

        Public Sub New(other As GuideExportContext)
            If other IsNot Nothing Then
                Title = other.Title
                IncludeHeader = other.IncludeHeader
                FilePath = other.FilePath
                DisplayName = other.DisplayName
                Preview = other.Preview
            End If
        End Sub

        Friend Function OpenWithHwpx(tag As String) As String
            ' The calls run from the inside out: build the document, write it to FilePath with
            ' False as the last argument, then pass the written result, display name and preview
            ' form to 안내한글열기.
            Return 안내한글열기(안내파일쓰기(진도안내문서만들기(Schedule.Grade, Schedule.ClassNumber, Schedule.Subject, Schedule.Title, Title, IncludeHeader, Schedule.Options), FilePath, False), DisplayName, Preview)
        End Function

        Friend Function WriteGuideFile(tag As String) As String
            ' Differs from OpenWithHwpx only in passing True to 안내파일쓰기 and in returning its result
            ' without opening.
            Return 안내파일쓰기(진도안내문서만들기(Schedule.Grade, Schedule.ClassNumber, Schedule.Subject, Schedule.Title, Title, IncludeHeader, Schedule.Options), FilePath, True)
        End Function
    End Class

    ''' <summary>
    ''' Collects notice items without duplicates. Keys and Items must already exist, and copies made
    ''' through the constructor share both collections.
    ''' </summary>
    Friend NotInheritable Class NoticeCollector
        Public Keys As HashSet(Of String)
        Public Items As List(Of HaksaNoticeHtml.항목)

        Public Sub New(other As NoticeCollector)
            If other IsNot Nothing Then
                Keys = other.Keys
                Items = other.Items
            End If
        End Sub

        Friend Sub AddItem(dt0 As DateTime, nm As String, g As String)
            Dim key As String = g & dt0.ToString("yyyyMMdd") & nm
            ' The key joins category, date as yyyyMMdd and name, so the same name on the same date
            ' in the same category is added once. A blank name returns before Keys.Add runs and so
            ' never takes a key. Keys.Add returning False marks a duplicate.
            If nm = "" OrElse Not Keys.Add(key) Then Return
            Items.Add(New HaksaNoticeHtml.항목() With {.날짜 = dt0, .이름 = nm, .갈래 = g})
        End Sub
    End Class

    Friend NotInheritable Class GradeContext
        Public Grade As Integer
    End Class

    ''' <summary>
    ''' Same open-or-save pair as GuideExportContext, but the document comes from 학사안내문서만들기 with the
    ''' grade held in Holder plus header, footer and signature switches.
    ''' </summary>
    Friend NotInheritable Class HaksaGuideExport
        Public Title As String
        Public IncludeHeader As Boolean
        Public IncludeFooter As Boolean
        Public IncludeSignature As Boolean
        Public FilePath As String
        Public DisplayName As String
        Public Preview As OutputPreviewForm
        Public Holder As GradeContext

        ''' <summary>
        ''' Holder must be set. The only difference between the open and save methods is the False
        ''' or True last argument to 안내파일쓰기 and whether 안내한글열기 follows.
        ''' </summary>
        Friend Function OpenGuideInHwpx(tag As String) As String
            Return 안내한글열기(안내파일쓰기(학사안내문서만들기(Holder.Grade, Title, IncludeHeader, IncludeFooter, IncludeSignature), FilePath, False), DisplayName, Preview)
        End Function

        Friend Function SaveGuideFile(tag As String) As String
            Return 안내파일쓰기(학사안내문서만들기(Holder.Grade, Title, IncludeHeader, IncludeFooter, IncludeSignature), FilePath, True)
        End Function
    End Class

    Friend NotInheritable Class EventContext
        Public Year As Integer
        Public IsSpring As Boolean
    End Class

    ''' <summary>
    ''' Event counterpart that takes the year and the IsSpring choice from Holder, which must be
    ''' assigned before either method is called.
    ''' </summary>
    Friend NotInheritable Class EventGuideExport
        Public Title As String
        Public IncludeHeader As Boolean
        Public IncludeFooter As Boolean
        Public IncludeSignature As Boolean
        Public FilePath As String
        Public DisplayName As String
        Public Preview As OutputPreviewForm
        Public Holder As EventContext

        Friend Function OpenGuideInHwpx(tag As String) As String
            Return 안내한글열기(안내파일쓰기(행사안내문서만들기(Holder.Year, Holder.IsSpring, Title, IncludeHeader, IncludeFooter, IncludeSignature), FilePath, False), DisplayName, Preview)
        End Function

        Friend Function SaveGuideFile(tag As String) As String
            Return 안내파일쓰기(행사안내문서만들기(Holder.Year, Holder.IsSpring, Title, IncludeHeader, IncludeFooter, IncludeSignature), FilePath, True)
        End Function
    End Class

    Friend NotInheritable Class KidDocOptions
        Public Grade As Integer
        Public ClassNumber As Integer
        Public Period As String

        Public Sub New(other As KidDocOptions)
            If other IsNot Nothing Then
                Grade = other.Grade
                ClassNumber = other.ClassNumber
                Period = other.Period
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Passes its own title and switches, plus the grade, class and period in Options, to Kid한글열기
    ''' or Kid워드파일만들기, so Options must be assigned first. ExtraText and Preview reach only the HWPX
    ''' route.
    ''' </summary>
    Friend NotInheritable Class KidExport
        Public Title As String
        Public IncludeNotes As Boolean
        Public IncludeActivities As Boolean
        Public ExtraText As String
        Public Preview As OutputPreviewForm
        Public Options As KidDocOptions

        Public Sub New(other As KidExport)
            If other IsNot Nothing Then
                Title = other.Title
                IncludeNotes = other.IncludeNotes
                IncludeActivities = other.IncludeActivities
                ExtraText = other.ExtraText
                Preview = other.Preview
            End If
        End Sub

        Friend Function OpenKidHwpx(tag As String) As String
            Return Kid한글열기(Options.Grade, Options.ClassNumber, Options.Period, Title, IncludeNotes, IncludeActivities, ExtraText, Preview)
        End Function

        Friend Function SaveKidDocx(tag As String) As String
            Return Kid워드파일만들기(Options.Grade, Options.ClassNumber, Options.Period, Title, IncludeNotes, IncludeActivities)
        End Function
    End Class

    Friend NotInheritable Class FlagReader
        Public Flags As Dictionary(Of String, Boolean)

        Public Sub New(other As FlagReader)
            If other IsNot Nothing Then Flags = other.Flags
        End Sub

        Friend Function IsEnabled(k As String) As Boolean
            ' Treats a missing dictionary or key as enabled and otherwise returns the stored
            ' value: with Flags holding x = False, IsEnabled("x") is False and IsEnabled("y") is
            ' True. The OrElse short circuit stops Flags(k) from running when the key is absent.
            Return Not (Flags IsNot Nothing AndAlso Flags.ContainsKey(k)) OrElse Flags(k)
        End Function
    End Class

    Friend NotInheritable Class PeriodMatcher
        Public Grade As Integer
        Public Term As Integer

        Public Sub New(other As PeriodMatcher)
            If other IsNot Nothing Then
                Grade = other.Grade
                Term = other.Term
            End If
        End Sub

        ''' <summary>
        ''' Predicate over (grade, term, weeks) tuples. Only the first two items are compared and
        ''' the week list is ignored.
        ''' </summary>
        Friend Function Matches(x As Tuple(Of Integer, Integer, List(Of YearGridWeek))) As Boolean
            Return x.Item1 = Grade AndAlso x.Item2 = Term
        End Function
    End Class

    Friend NotInheritable Class SisupyoExport
        Public Form As SisupyoForm
        Public SchoolName As String
        Public Year As Integer
        Public Settings As SisupyoSettings

        Friend Function BuildPreviewForVerify(tag As String) As String
            ' An empty tag falls back to "1" before the call is passed to the form.
            Return Form.BuildPreviewForVerify(If(tag = "", "1", tag))
        End Function

        Friend Function ExportToHwp(tag As String) As String
            ' The exporter is built from the school name, the two sheet numbers in Settings, the
            ' year and both export spreads of the form, so Settings and Form must be assigned.
            Dim exporter As New SisupyoHwpExporter(SchoolName, Settings.FirstSheet, Settings.SecondSheet, Year, Form.Spread1ForExport, Form.Spread2ForExport)
            ' An empty tag means Settings.OutputName. The fixed success text follows unless the
            ' exporter throws.
            exporter.ExportToHwp(If(tag = "", Settings.OutputName, tag))
            Return "열었습니다"
        End Function

        Friend Function ExportToDocx(tag As String) As String
            Dim exporter As New SisupyoHwpExporter(SchoolName, Settings.FirstSheet, Settings.SecondSheet, Year, Form.Spread1ForExport, Form.Spread2ForExport)
            ' Unlike ExportToHwp, this returns the exporter's own result.
            Return exporter.ExportToDocx(If(tag = "", Settings.OutputName, tag))
        End Function

        ''' <summary>
        ''' Close-event handler that disposes the wrapped form.
        ''' </summary>
        Friend Sub OnFormClosed(sender As Object, e As FormClosedEventArgs)
            DisposeForm()
        End Sub

        Friend Sub DisposeForm()
            ' Dispose errors are swallowed, so closing does not raise an exception from here.
            Try
                Form.Dispose()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class SisupyoSettings
        Public FirstSheet As Integer
        Public SecondSheet As Integer
        Public OutputName As String
    End Class

    Friend NotInheritable Class NoticeHwpxLog
        Public Report As StringBuilder
        Public SucceededKeys As List(Of String)

        Public Sub New(other As NoticeHwpxLog)
            If other IsNot Nothing Then
                Report = other.Report
                SucceededKeys = other.SucceededKeys
            End If
        End Sub

        ''' <summary>
        ''' Writes one document both as HWPX and as DOCX next to the executable, named after 키, and
        ''' adds one report line labelled 표찰. A Nothing document logs the no-data marker and stops.
        ''' Any exception logs its message instead of escaping.
        ''' </summary>
        Friend Sub WriteNoticeFiles(키 As String, 표찰 As String, 문서 As Hwpx문서)
            Try
                If 문서 Is Nothing Then
                    Report.AppendLine(표찰 & ": ◆자료 없음◆")
                    Return
                End If
                Dim hwpxPath As String = Path.Combine(Application.StartupPath, "noticehwpx_" & 키 & ".hwpx")
                Dim docxPath As String = Path.Combine(Application.StartupPath, "noticehwpx_" & 키 & ".docx")
                Dim hwpxResult As String = HwpxWriter.Write(문서, hwpxPath)
                Dim docxResult As String = DocxWriter.Write(문서, docxPath)
                ' A format counts as OK only when its writer returned a non-empty result and the
                ' file exists, and then its size in bytes is shown. A good HWPX with a failed DOCX
                ' logs HWPX OK with its size, followed by the failure marker for DOCX.
                Report.AppendLine(표찰 & ": HWPX " & If(Not (hwpxResult = "" OrElse Not File.Exists(hwpxPath)), "OK " & (New FileInfo(hwpxPath)).Length & "B", "◆실패◆") & " · DOCX " & If(Not (docxResult = "" OrElse Not File.Exists(docxPath)), "OK " & (New FileInfo(docxPath)).Length & "B", "◆실패◆"))
                ' Only the HWPX writer result decides whether the key is recorded as succeeded;
                ' the file-existence check above is not repeated here.
                If hwpxResult <> "" Then SucceededKeys.Add(키)
            Catch ex As Exception
                Report.AppendLine(표찰 & ": 예외 " & ex.Message)
            End Try
        End Sub
    End Class

    Friend NotInheritable Class OutputHubContext
        Public Grade As Integer
        Public Term As Integer

        Public Sub New(other As OutputHubContext)
            If other IsNot Nothing Then
                Grade = other.Grade
                Term = other.Term
            End If
        End Sub
    End Class

    Partial Friend NotInheritable Class OptionContext
        Public Report As StringBuilder
        Public Period As OutputHubContext

        Public Sub New(other As OptionContext)
            If other IsNot Nothing Then Report = other.Report
        End Sub

        ''' <summary>
        ''' Opens a sample progress table for Period's grade and term with the given option set. It
        ''' then reports which columns exist, how many rows carry the evaluation and related
        ''' markers, and how many rowspan merges the HTML holds. Period and Report must be set. An
        ''' empty path or a missing file logs the no-data marker instead.
        ''' </summary>
        Friend Sub AppendReport(이름 As String, o As 출력옵션)
            Dim checker As HtmlCellChecker = Nothing
            checker = New HtmlCellChecker(checker)
            Dim filePath As String = 진도표열기(False, Period.Grade, Period.Term, "1학기", "국", "f1", Nothing, o, False, "")
            If filePath = "" OrElse Not File.Exists(filePath) Then
                Report.AppendLine(이름 & ": ◆자료 없음◆")
            Else
                checker.Html = File.ReadAllText(filePath)
                ' Binds CellExists through a delegate, so each column check in the report line is
                ' a single call.
                Dim hasCell As CellFunc(Of String, String) = New CellFunc(Of String, String)(AddressOf checker.CellExists)
                ' The counts are plain text matches in the HTML. The brackets in the next two
                ' patterns are escaped so that [평가] and [관련] match literally rather than as
                ' character classes.
                Dim rowspanCount As Integer = Regex.Matches(checker.Html, "rowspan=").Count
                Dim evalCount As Integer = Regex.Matches(checker.Html, "\[평가\]").Count
                Dim relatedCount As Integer = Regex.Matches(checker.Html, "\[관련\]").Count
                Report.AppendLine(이름 & ": 성취" & hasCell.Invoke("성취기준") & " 평가열" & hasCell.Invoke("평가계획") & " 관련열" & hasCell.Invoke("관련지도영역1") & " 비고" & hasCell.Invoke("비고") & " 학습활동" & hasCell.Invoke("학습활동") & " 쪽수" & hasCell.Invoke("쪽수") & " 차시" & hasCell.Invoke("차시") & " 누계" & hasCell.Invoke("누계") & " · 주제아래 [평가]" & evalCount & "줄 [관련]" & relatedCount & "줄 · 기간병합(rowspan) " & rowspanCount & "개")
            End If
        End Sub
    End Class
End Class
End Namespace
