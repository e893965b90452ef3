Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Modules.BasicTime

    ''' <summary>
    ''' 기본시간표 한글(HWP) 출력 — 1·2학기 표(fp1, fp2)를 HTML로 만든 뒤 한글에서 열어
    ''' [basePath]\한글출력자료\ 에 .hwp 로 저장한다. 출력 허용(정식 등록)이 아니면 아무것도 쓰지 않는다.
    ''' </summary>
    Public Class BasicTimetableHwpExporter

        ''' <summary>
        ''' Every field is set once by the constructor and only read afterwards. basePath is the
        ''' root for both the temporary HTML file and the 한글출력자료 output folder.
        ''' </summary>
        Private ReadOnly basePath As String
        Private ReadOnly hak As Integer
        Private ReadOnly ban As Integer
        Private ReadOnly tyear As String
        Private ReadOnly school As String
        Private ReadOnly fp1 As FpSpread
        Private ReadOnly fp2 As FpSpread

        Public Sub New(basePath As String, hak As Integer, ban As Integer, tyear As String,
                       school As String, fp1 As FpSpread, fp2 As FpSpread)
            Me.basePath = basePath : Me.hak = hak : Me.ban = ban : Me.tyear = tyear
            ' A null school is stored as "", so the subtitle built in ExportToHwp starts with the
            ' separator when no school is given.
            Me.school = If(school, "") : Me.fp1 = fp1 : Me.fp2 = fp2
        End Sub

        ''' <summary>
        ''' 만든 .hwp 경로를 돌려준다(못 만들면 ""). forConversion=True 면 보기 창을 띄우지 않고
        ''' 한글을 닫는다 — 워드 변환이나 창 없는 출력용.
        ''' </summary>
        Public Function ExportToHwp(forConversion As Boolean) As String
            ' When output is not permitted, the method returns "" before any HTML file or HWP
            ' object is created.
            If Not AppSettings.한글출력허용() Then Return ""
            ' Each spread contributes only its active sheet. A spread that is null or has no
            ' sheets is left out, and the method returns "" if neither remains.
            Dim secs As New List(Of Tuple(Of SheetView, String))
            If fp1 IsNot Nothing AndAlso fp1.Sheets.Count > 0 Then secs.Add(Tuple.Create(fp1.ActiveSheet, "1학기"))
            If fp2 IsNot Nothing AndAlso fp2.Sheets.Count > 0 Then secs.Add(Tuple.Create(fp2.ActiveSheet, "2학기"))
            If secs.Count = 0 Then Return ""
            Dim title As String = hak & "학년 " & ban & "반 기본시간표"
            Dim hwp As HwpObjectLib.IHwpObject = Nothing
            Try
                Dim tmp As String = Path.Combine(basePath, "프로그램자료", "Temp", "기본시간표_한글.html")
                ' An empty result from the builder ends the export. Otherwise the returned value
                ' is what Open loads as HTML.
                Dim html As String = Output.SpreadHtmlBuilder.BuildMany(secs, title, school & "   ·   " & tyear & "학년도", tmp)
                If html = "" Then Return ""
                hwp = CreateObject("HWPFrame.HwpObject", "")
                ' Both setup calls are optional. Their errors are ignored so the export continues.
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
                ' The failure message is shown only in interactive mode. In conversion mode the
                ' caller sees just "".
                If Not hwp.Open(html, "HTML", "") Then
                    If Not forConversion Then EduMsg.Show("한글 문서 만들기에 실패했습니다.", "기본시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return ""
                End If
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try
                Dim outDir As String = Path.Combine(basePath, "한글출력자료")
                Directory.CreateDirectory(outDir)
                ' The file name carries a timestamp down to the second, so exports made in
                ' different seconds do not overwrite each other.
                Dim savePath As String = Path.Combine(outDir, String.Format("{0}({1}).hwp", title, Date.Now.ToString("yyyy-MM-dd-HHmmss")))
                If Not hwp.SaveAs(savePath, "HWP", "") Then Return ""
                If Not forConversion Then
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(savePath)
                        viewer.Show()
                        ' Clearing hwp hands it over to the viewer, so Finally will not Quit it.
                        ' If any viewer step throws, hwp stays set and is quit, but savePath is
                        ' still returned.
                        hwp = Nothing   ' 보기 창이 한글을 맡는다
                    Catch
                    End Try
                End If
                Return savePath
            Catch ex As Exception
                If Not forConversion Then EduMsg.Show("한글 변환 오류: " & ex.Message, "기본시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ""
            Finally
                Try
                    ' Quit runs whenever hwp is still held: in conversion mode, after a failure,
                    ' or after a viewer error.
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
            End Try
        End Function

    End Class

End Namespace
