Imports System.IO
Imports System.Threading

Namespace Modules.Output
    Public Class HwpToDocx


''' <summary>
''' HWP 파일을 DOCX로 변환합니다.
''' - HWP 조판 엔진(HWPFrame.HwpObject) 직접 사용 (COM 원본 경로), 최대 3회 시도
''' </summary>
Public Shared Function Convert(hwpPath As String) As String
	If String.IsNullOrEmpty(hwpPath) OrElse Not File.Exists(hwpPath) Then Return ""

	Dim docxPath As String = Path.ChangeExtension(hwpPath, ".docx")
	Dim previousWrite As DateTime = If(File.Exists(docxPath), File.GetLastWriteTime(docxPath), DateTime.MinValue)

	' ── HWP 조판 엔진 직접 사용 ──────────────────────────
	For attempt As Integer = 1 To 3
		Thread.Sleep(If(attempt = 1, 400, 900))

		Dim hwp As Object = Nothing
		Try
			hwp = CreateObject("HWPFrame.HwpObject")
		Catch
			Continue For
		End Try
		Try
			' 1. 보안 승인 모듈 등록
			Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
			' 2. 다이얼로그 숨기기
			Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
			' 3. 창 숨기기
			Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

			' 4. 파일 열기 (버전 확인 창 무시)
			If hwp.Open(hwpPath, "HWP", "versionwarning:false") Then
				' 5. OOXML(DOCX)로 저장
				hwp.SaveAs(docxPath, "OOXML", "")
			End If
		Catch
		Finally
			' Runs even after a failed open, so each attempt closes its instance before the next.
			Try : hwp.Clear(1) : Catch : End Try
			Try : hwp.Quit() : Catch : End Try
		End Try

		' Success is judged only by a non-empty file on disk written during this call, since Open
		' and SaveAs errors are swallowed.
		If File.Exists(docxPath) AndAlso New FileInfo(docxPath).Length > 0 AndAlso File.GetLastWriteTime(docxPath) <> previousWrite Then
			Return docxPath
		End If
	Next

	Return ""
End Function

''' <summary>
''' make: 문서 생성 Action (WriteHWP 호출 등). outputDir에서 생성된 .hwp를 찾아 DOCX로 변환.
''' </summary>
Public Shared Function MakeThenConvert(make As System.Action, outputDir As String) As String
	' Started two seconds early so an .hwp whose write time falls just before this moment still
	' counts as newly made.
	Dim started As DateTime = DateTime.Now.AddSeconds(-2)

	Try : make.Invoke() : Catch : Return "" : End Try

	Try
		If Not Directory.Exists(outputDir) Then Return ""

		Dim hwpPath = ""
		Dim bestTime = started
		For Each fp In Directory.GetFiles(outputDir, "*.hwp")
			Dim tw = File.GetLastWriteTime(fp)
			' Keeps the newest write time; on equal times the file listed later wins.
			If tw >= bestTime Then bestTime = tw : hwpPath = fp
		Next
		If hwpPath = "" Then Return ""

		Return Convert(hwpPath)
	Catch
		Return ""
	End Try
End Function

    End Class
End Namespace
