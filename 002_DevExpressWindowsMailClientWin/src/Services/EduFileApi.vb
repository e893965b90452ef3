Namespace Services
    ''' <summary>
    ''' 학습자료실(FileA2)·업무자료실(FileA) 목록·건수·등록 — EduApiClient 의 file 호출.
    ''' 목록 행 = ID, F2(구분) F3(제목) F4(폴더) F5(갯수) F7(크기) F9(시도) F10(학교) F11(과목) F12(참고) F13(저장일시) F14(조회수) F15(공지).
    ''' </summary>
    Public NotInheritable Class EduFileApi
        ''' <summary>
        ''' The constructor is private, so the class cannot be instantiated and every member is
        ''' called through the type.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Get총건수(table As String, cat As String, keyword As String, sido As String, school As String) As Integer
            ' FileCount's result goes through GetValueOrDefault, so a call that yields no value
            ' returns 0, the same as a real count of zero.
            Return EduApiClient.FileCount(table, cat, keyword, sido, school).GetValueOrDefault()
        End Function

        ''' <summary>page(1부터) 한 쪽 분량. 실패 Nothing.</summary>
        Public Shared Function Get자료목록(table As String, cat As String, keyword As String, page As Integer, sido As String, school As String) As List(Of Dictionary(Of String, String))
            ' The arguments pass through unchanged, and the list comes straight from FileList, so
            ' this adds no paging or error handling of its own.
            Return EduApiClient.FileList(table, cat, keyword, page, sido, school)
        End Function

        Public Shared Function Get분류별건수(table As String, sido As String, school As String) As Dictionary(Of String, Integer)
            ' This passes False as the last argument to FileCatCount, while Get업무분류별건수 passes
            ' True.
            Return EduApiClient.FileCatCount(table, sido, school, False)
        End Function

        Public Shared Function Get업무분류별건수(sido As String, school As String) As Dictionary(Of String, Integer)
            ' This differs from Get분류별건수 only in the fixed table "FileA" and the final argument
            ' True.
            Return EduApiClient.FileCatCount("FileA", sido, school, True)
        End Function

        ''' <summary>올릴 파일들이 들어갈 서버 폴더 이름. 실패 Nothing.</summary>
        Public Shared Function 새폴더번호(table As String, stamp As String) As String
            ' The stamp is forwarded as given, and the folder name returned is whatever
            ' FileNewFolder produces.
            Return EduApiClient.FileNewFolder(table, stamp)
        End Function

        Public Shared Function Insert자료(table As String, cat As String, title As String, folder As String, fileCount As String,
                                        fileNames As String, size As String, subject As String, memo As String,
                                        sido As String, school As String, savedAt As String, notice As String) As Boolean
            ' AppSettings.외부아이디() is appended as the last argument, so callers never supply it. A
            ' missing result becomes False through GetValueOrDefault.
            Return EduApiClient.FileInsert(table, cat, title, folder, fileCount, fileNames, size, subject, memo, sido, school,
                                           savedAt, notice, AppSettings.외부아이디()).GetValueOrDefault()
        End Function

        Public Shared Function Insert요청(table As String, cat As String, title As String, memo As String,
                                        sido As String, school As String, savedAt As String) As Boolean
            ' This follows the same pattern as Insert자료 but without the folder, file count, file
            ' names, size, subject and notice fields.
            Return EduApiClient.FileRequest(table, cat, title, memo, sido, school, savedAt, AppSettings.외부아이디()).GetValueOrDefault()
        End Function

    End Class
End Namespace
