' Stores and restores Spread workbooks as files in a fixed subfolder of a base path, which
' defaults to AppSettings.GetBasePath(). Templates are saved in full and data files are saved as
' data only. LoadTemplate fills a spread from a saved template. OverlayData then opens a data file
' in a second, helper spread and copies its non-empty values onto the same positions of the loaded
' sheet. Failures return an empty path, False or an empty list instead of throwing.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports FarPoint.Win.Spread
Namespace Utils


''' <summary>
''' [SpreadTemplateHelper] Spread 템플릿/데이터 파일 저장·로드·오버레이
'''
''' 템플릿: {basePath}/프로그램자료/{이름}.ss9
''' 데이터: {basePath}/프로그램자료/{이름}.ds9  (데이터전용)
''' </summary>
Public Module SpreadTemplateHelper


    Public Const EXT_TEMPLATE As String = ".ss9"
    Public Const EXT_DATA As String = ".ds9"
    Public Const TEMPLATE_FOLDER As String = "프로그램자료"


    ''' <summary>템플릿 저장 — 수식·셀병합·서식 보존</summary>
    Public Function SaveTemplate(fp As FarPoint.Win.Spread.FpSpread, templateName As String,
                                 Optional basePath As String = Nothing) As String
        Try
            ' Callers that pass no base path share the application's configured one.
            If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
            Dim folder = IO.Path.Combine(basePath, TEMPLATE_FOLDER)
            If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            Dim filePath = IO.Path.Combine(folder, templateName & EXT_TEMPLATE)
            ' FileMode.Create replaces any existing template of this name, and the False argument
            ' makes this a full save rather than a data-only one.
            Using fs As New IO.FileStream(filePath, IO.FileMode.Create)
                fp.Save(fs, False)
            End Using
            Return filePath
        Catch ex As Exception
            ' The exception text goes to a log in the same folder, and WriteAllText keeps only the
            ' latest error. If the folder itself could not be created, the log write also fails
            ' and is ignored.
            Try
                Dim bp = If(basePath, AppSettings.GetBasePath())
                Dim logPath = IO.Path.Combine(bp, TEMPLATE_FOLDER, "_save_error.log")
                IO.File.WriteAllText(logPath, ex.ToString())
            Catch
            End Try
            Return ""
        End Try
    End Function


    ''' <summary>템플릿 로드 — .ss9 우선, .ss7, .ss8 순서 폴백</summary>
    Public Function LoadTemplate(fp As FarPoint.Win.Spread.FpSpread, templateName As String,
                                 Optional basePath As String = Nothing) As Boolean
        Try
            If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
            Dim ss9 = IO.Path.Combine(basePath, TEMPLATE_FOLDER, templateName & EXT_TEMPLATE)
            ' The .ss9 file is read through a read-only stream, while the two older extensions are
            ' opened by path.
            If IO.File.Exists(ss9) Then
                Using fs As New IO.FileStream(ss9, IO.FileMode.Open, IO.FileAccess.Read)
                    fp.Open(fs)
                End Using
                Return True
            End If
            Dim ss7 = IO.Path.Combine(basePath, TEMPLATE_FOLDER, templateName & ".ss7")
            If IO.File.Exists(ss7) Then
                fp.Open(ss7)
                Return True
            End If
            Dim ss8 = IO.Path.Combine(basePath, TEMPLATE_FOLDER, templateName & ".ss8")
            If IO.File.Exists(ss8) Then
                fp.Open(ss8)
                Return True
            End If
            ' False here means none of the three candidate files exists.
            Return False
        Catch
            Return False
        End Try
    End Function


    ''' <summary>양식스프레드 로드 후 지정 파일(이력 등)이 있으면 데이터 영역에 오버레이</summary>
    Public Sub OverlayData(targetFp As FarPoint.Win.Spread.FpSpread, fpHelper As FarPoint.Win.Spread.FpSpread, dataFile As String)
        ' A missing data file leaves the target sheet untouched.
        If Not IO.File.Exists(dataFile) Then Return
        Try
            ' A sheet is added to the helper spread before Open when it has none.
            If fpHelper.Sheets.Count = 0 Then fpHelper.Sheets.Add(New SheetView())
            fpHelper.Open(dataFile)
            ' Data with fewer than two columns is treated as having nothing to overlay.
            If fpHelper.Sheets.Count = 0 OrElse fpHelper.ActiveSheet.ColumnCount < 2 Then Return
            Dim srcSheet = fpHelper.ActiveSheet
            Dim tgtSheet = targetFp.ActiveSheet
            ' Only the overlapping area is copied. For example, with a 50-by-10 source and a
            ' 40-by-12 target, rows 0 to 39 and columns 0 to 9 are copied.
            Dim maxRow = Math.Min(srcSheet.RowCount, tgtSheet.RowCount)
            Dim maxCol = Math.Min(srcSheet.ColumnCount, tgtSheet.ColumnCount)
            For r = 0 To maxRow - 1
                For c = 0 To maxCol - 1
                    Dim val = srcSheet.Cells(r, c).Value
                    ' Empty source cells leave the target's existing value in place, so blank data
                    ' never clears what the template shows.
                    If val IsNot Nothing AndAlso val.ToString() <> "" Then
                        tgtSheet.Cells(r, c).Value = val
                    End If
                Next
            Next
        Catch
        End Try
    End Sub


    ''' <summary>[데이터 저장] 현재 Spread를 {이름}.ds9 로 저장 (Data Only)</summary>
    Public Function SaveData(fp As FarPoint.Win.Spread.FpSpread, dataName As String,
                             Optional basePath As String = Nothing) As String
        Try
            If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
            Dim folder = IO.Path.Combine(basePath, TEMPLATE_FOLDER)
            If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            Dim filePath = IO.Path.Combine(folder, dataName & EXT_DATA)
            ' True saves data only, and FileMode.Create replaces any earlier data file of this
            ' name.
            Using fs As New IO.FileStream(filePath, IO.FileMode.Create)
                fp.Save(fs, True)
            End Using
            Return filePath
        Catch
            Return ""
        End Try
    End Function


    ''' <summary>템플릿 존재 여부</summary>
    Public Function TemplateExists(templateName As String, Optional basePath As String = Nothing) As Boolean
        If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
        ' Only an .ss9 file counts here, even though LoadTemplate would also open an .ss7 or .ss8
        ' file.
        Return IO.File.Exists(IO.Path.Combine(basePath, TEMPLATE_FOLDER, templateName & EXT_TEMPLATE))
    End Function


    ''' <summary>템플릿 파일 경로 반환</summary>
    Public Function GetTemplatePath(templateName As String, Optional basePath As String = Nothing) As String
        If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
        Return IO.Path.Combine(basePath, TEMPLATE_FOLDER, templateName & EXT_TEMPLATE)
    End Function


    ''' <summary>프로그램자료 폴더의 .ss9 목록 (이름만)</summary>
    Public Function ListTemplates(Optional basePath As String = Nothing) As String()
        Try
            If basePath Is Nothing Then basePath = AppSettings.GetBasePath()
            Dim folder = IO.Path.Combine(basePath, TEMPLATE_FOLDER)
            If Not IO.Directory.Exists(folder) Then Return New String() {}
            Dim files = IO.Directory.GetFiles(folder, "*" & EXT_TEMPLATE)
            ' With no files this declares names(-1), which is an empty array.
            Dim names(files.Length - 1) As String
            For i = 0 To files.Length - 1
                names(i) = IO.Path.GetFileNameWithoutExtension(files(i))
            Next
            Return names
        Catch
            Return New String() {}
        End Try
    End Function
End Module
End Namespace
