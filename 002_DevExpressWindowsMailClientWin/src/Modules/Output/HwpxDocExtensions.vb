Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Modules.Output
''' <summary>
''' Hwpx문서 를 한글(.hwpx)·워드(.docx) 파일로 내는 확장 — 출력 허브·미리보기 창의 한글로·워드로 단추가 쓴다.
''' 파일은 [basePath]\한글출력자료\이름(시각).확장자 로 떨군다.
''' </summary>
Public Module HwpxDocExtensions

    Private Function 출력경로(이름 As String, 확장자 As String) As String
        For Each bad In Path.GetInvalidFileNameChars()
            이름 = 이름.Replace(bad, "_"c)
        Next
        Return Path.Combine(AppSettings.GetBasePath(), "한글출력자료", 이름 & "(" & Date.Now.ToString("yyyy-MM-dd-HHmmss") & ")." & 확장자)
    End Function

    ''' <summary>.hwpx 로 쓰고 연결 프로그램(한글)으로 연다. 쓴 경로, 못 쓰면 "".</summary>
    <Extension>
    Public Function MakeHwpxFile(문서 As Hwpx문서, tag As String, 이름 As String) As String
        If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
        Dim 만든 As String = HwpxWriter.Write(문서, 출력경로(이름, "hwpx"))
        If 만든 = "" Then Return ""
        Try
            Process.Start(New ProcessStartInfo(만든) With {.UseShellExecute = True})
        Catch
        End Try
        Return 만든
    End Function

    ''' <summary>.docx 로 쓴다(여는 일은 미리보기 창이 한다). 쓴 경로, 못 쓰면 "".</summary>
    <Extension>
    Public Function MakeDocxFile(문서 As Hwpx문서, tag As String, 이름 As String) As String
        If 문서 Is Nothing Then Return ""
        Return DocxWriter.Write(문서, 출력경로(이름, "docx"))
    End Function

    ''' <summary>문단이나 표 칸에 글자가 하나라도 있는가.</summary>
    <Extension>
    Public Function 글자있음(문서 As Hwpx문서) As Boolean
        For Each b In 문서.블록들
            Dim p = TryCast(b, Hwpx문단)
            If p IsNot Nothing AndAlso If(p.Text, "").Trim() <> "" Then Return True
            Dim t = TryCast(b, Hwpx표)
            If t IsNot Nothing AndAlso t.줄들.Any(Function(r) r.칸들.Any(Function(c) c.줄들.Any(Function(k) If(k.Text, "").Trim() <> ""))) Then Return True
        Next
        Return False
    End Function

    ''' <summary>.hwpx 꾸러미 바이트. 못 만들면 빈 배열.</summary>
    <Extension>
    Public Function 바이트로(문서 As Hwpx문서) As Byte()
        Dim 임시 As String = Path.Combine(Path.GetTempPath(), "ezdoc_" & Guid.NewGuid().ToString("N") & ".hwpx")
        Try
            If HwpxWriter.Write(문서, 임시) = "" Then Return New Byte() {}
            Return File.ReadAllBytes(임시)
        Finally
            Try : File.Delete(임시) : Catch : End Try
        End Try
    End Function

End Module
End Namespace
