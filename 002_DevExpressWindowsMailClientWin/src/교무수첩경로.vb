Option Explicit On

Public Module 교무수첩경로
    '=========================================================
    ' 1) 파일명 후보 리턴 (우선순위)
    '=========================================================
    Public Function 후보파일명(연도 As String) As String()
        Return New String() {
            "Gyomu_Sucheop.exe",                     ' 2025 이전
            "Gyomu_Sucheop_" & 연도 & ".exe",        ' (혹시 존재할 수 있으니)
            "Together_MyNote_" & 연도 & ".exe"       ' 2026 이후 표준
        }
    End Function

    '=========================================================
    ' 2) 실행파일 찾기 (존재하면 full path, 없으면 기본 후보 full path)
    '=========================================================
    Public Function 실행파일(폴더 As String, 연도 As String) As String
        ' 없을 경우 기본 반환(첫 번째 후보)
        Dim 기본경로 As String = ""

        Dim 후보들 = 후보파일명(연도)

        For Each 이름 As String In 후보들
            Dim 경로 = System.IO.Path.Combine(폴더, 이름)
            If 기본경로 = "" Then 기본경로 = 경로

            If System.IO.File.Exists(경로) Then
                Return 경로
            End If
        Next

        ' 존재하는 것이 없으면 기본 후보 경로 반환 (에러 메시지용)
        Return 기본경로
    End Function

End Module
