Imports Microsoft.Win32
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.SchoolClass

Namespace Forms
''' <summary>학반/전담/비교과</summary>
Public Class SchoolClassForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Items for the 비교과 combo. The empty first entry lets a user clear the cell. Every other entry
    ''' already starts with "비-", so ToBigyo leaves a picked item unchanged when it normalizes the
    ''' cell on validate and on save.
    ''' </summary>
    Private Shared ReadOnly 비교과갈래목록 As String() = _
        New String() {"", "비-사서", "비-보건", "비-영양", "비-상담", "비-강사", "비-기타"}

    ''' <summary>
    ''' Connection string for the direct MariaDB path that LoadFromWeb and SaveToWeb take when the
    ''' server API is off, or when the API returns no result.
    ''' </summary>
    Private ReadOnly DB_CONNECT As String = LegacyWebDb.Conn

    ''' <summary>
    ''' Data rows run from 1 to 21, because row 0 is the header. That is why SetupGrid sets RowCount
    ''' to 22, and why every data loop here runs 1 To TOTAL_ROWS.
    ''' </summary>
    Private Const TOTAL_ROWS As Integer = 21
    Private Const TOTAL_COLS As Integer = 9
    ''' <summary>
    ''' SaveToWeb reports failure only through message boxes and returns nothing, so it sets this
    ''' flag True at the end of a successful save instead. btnSave_Click resets it before the call
    ''' and reads it afterwards to decide whether to sync the 전담 roster.
    ''' </summary>
    Private 저장성공 As Boolean = False
    ''' <summary>
    ''' FormClosing writes the window's X and Y here. The form's position is placed by
    ''' EduStartAnchor, and this class never reads the key back.
    ''' </summary>
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings\SchoolClassForm"

    ''' <summary>
    ''' Column layout: 0 holds the row number, 1–6 hold the grades, 7 holds 전담 and 8 holds 비교과. The
    ''' index of a grade column equals its grade number, and ToGradeDisplay uses that index as the
    ''' grade prefix. Many loops use the literals 1 To 8 and 0 To 8 rather than these constants, so
    ''' the layout and those loops must change together.
    ''' </summary>
    Private Const COL_SEQ As Integer = 0
    Private Const COL_GRADE1 As Integer = 1
    Private Const COL_GRADE2 As Integer = 2
    Private Const COL_GRADE3 As Integer = 3
    Private Const COL_GRADE4 As Integer = 4
    Private Const COL_GRADE5 As Integer = 5
    Private Const COL_GRADE6 As Integer = 6
    Private Const COL_JEONDAM As Integer = 7
    Private Const COL_BIGYO As Integer = 8

    ''' <summary>
    ''' Base folder passed to LoadFromDatFile when the year setting has not been loaded yet.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    <System.Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' The order of steps matters. SetupGrid must run before LoadFromWeb, because it creates the 22
    ''' rows and the cell types that LoadFromWeb writes into. The settings file is loaded before
    ''' SetupGrid so that gSchool, gCity and gYear are filled when the label is set and the query is
    ''' built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' Manifest resource names carry a namespace prefix, so the icon is found by suffix and
            ' the first match is used. Any failure leaves the designer's default icon in place.
            For Each rn As String In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using stm As System.IO.Stream = asm.GetManifestResourceStream(rn)
                        Me.Icon = New System.Drawing.Icon(stm)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        Try

            ' Sets two DWM window attributes with 4-byte integer values. The return codes are
            ' ignored, and any exception, such as a missing dwmapi.dll, is swallowed, so the form
            ' still opens with the default title bar.
            DwmSetWindowAttribute(Handle, 35, EasyEduColors.HeaderCaptionRef, 4)
            Dim white As Integer = &HFFFFFF
            DwmSetWindowAttribute(Handle, 36, white, 4)

        Catch

        End Try

        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
        ' A blank year or "0" is taken to mean the settings have not been read yet.
        If AppSettings.gYear = "" OrElse AppSettings.gYear = "0" Then AppSettings.LoadFromDatFile(basePath)
        SetupGrid()
        lblSchool.Text = AppSettings.gSchool
        LoadFormPosition()
        LoadFromWeb()

    End Sub

    ''' <summary>
    ''' Decides whether the user may edit. A user with the 교무·연구 role keeps full editing. For
    ''' everyone else, an empty roster set from the server means no school roster exists yet, so the
    ''' first creator may save and only gets a notice. A Nothing result or an exception falls
    ''' through to view-only mode.
    ''' </summary>
    Private Sub SchoolClassForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            If AppSettings.Is교무연구() Then Return
            Try
                Dim ks As System.Collections.Generic.HashSet(Of String) = RosterLocalSync.서버명부아이디()
                ' Nothing and an empty set are handled differently here: only a set that exists
                ' and is empty leaves editing open.
                If ks IsNot Nothing AndAlso ks.Count = 0 Then
                    EduMsg.Show("우리 학교의 학반 명부가 아직 서버에 없습니다. 처음 만드는 분이 저장할 수 있습니다." & vbCrLf & _
                                "저장한 뒤부터는 교무·연구 담당 선생님만 고칠 수 있습니다(사용자 등록에서 체크).", _
                                "전체 학반 설정", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                    Return
                End If
            Catch
            End Try
            보기만모드()
            EduMsg.Show("이 화면은 학교 전체 학반 명부를 정하는 곳이라 교무·연구 담당 선생님만 저장할 수 있습니다." & vbCrLf & _
                        "지금은 보기만 됩니다. 담당 선생님이시면 시작 화면 [등록](사용자 등록)에서 「교무·연구 담당」에 체크해 주세요.", _
                        "전체 학반 설정", MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure in one still lets the others run. Query, export and
    ''' history stay available. Only saving is removed, and the sheet becomes read-only.
    ''' </summary>
    Private Sub 보기만모드()
        Try
            btnSave.Visible = False
        Catch
        End Try
        Try
            fp1.ActiveSheet.OperationMode = OperationMode.ReadOnly
        Catch
        End Try
        Try
            Me.Text = Me.Text & "  (보기만 — 교무·연구 담당 선생님이 저장합니다)"
        Catch
        End Try
        Try
            lblSchool.Text = AppSettings.gSchool & "   ·   보기만"
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' When BuildSchoolClassPreview yields HTML, a preview dialog opens with HWP and DOCX makers
    ''' attached. An empty string, which also covers a preview error, skips the dialog and exports
    ''' at once.
    ''' </summary>
    Private Sub btnHwp_Click(sender As System.Object, e As System.EventArgs) Handles btnHwp.Click
        Dim previewHtml As String = BuildSchoolClassPreview()
        If previewHtml <> "" Then
            Dim dlg As New OutputPreviewForm()
            dlg.Setup(AppSettings.gYear & "학년도 전체 학반", previewHtml, "")
            dlg.DocKind = "schoolclass" : dlg.DocGrade = 0 : dlg.DocBan = 0
            ' These lambdas call GatherRows when the user clicks inside the dialog, not when the
            ' dialog opens. Edits made while the preview is showing are therefore exported. With
            ' True the export's result is discarded and a fixed message is returned. With False
            ' its return value is used as a file path for DOCX conversion.
            dlg.MakeHwp = Function(tag As String)
                              Dim x As New SchoolClassHwpExporter(AppSettings.GetBasePath(), AppSettings.gYear, AppSettings.gSchool, AppSettings.gCity)
                              x.Export(GatherRows(), True)
                              Return "열었습니다"
                          End Function
            dlg.MakeDocx = Function(tag As String)
                               Dim x As New SchoolClassHwpExporter(AppSettings.GetBasePath(), AppSettings.gYear, AppSettings.gSchool, AppSettings.gCity)
                               Return Modules.Output.HwpToDocx.Convert(x.Export(GatherRows(), False))
                           End Function
            dlg.Show(Me)
        Else
            Dim exporter As New SchoolClassHwpExporter(AppSettings.GetBasePath(), AppSettings.gYear, AppSettings.gSchool, AppSettings.gCity)
            exporter.Export(GatherRows(), True)
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when there is no sheet or when building the preview throws. btnHwp treats that
    ''' empty string as "no preview".
    ''' </summary>
    Private Function BuildSchoolClassPreview() As String
        Try
            If fp1 Is Nothing OrElse fp1.Sheets.Count = 0 Then Return ""
            Dim previewPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "전체학반미리보기.html")
            Return Modules.Output.SpreadHtmlBuilder.Build(fp1.ActiveSheet, AppSettings.gYear & "학년도 전체 학반", AppSettings.gSchool & "   ·   " & AppSettings.gCity, previewPath, "", "", False)
        Catch
            Return ""
        End Try
    End Function

    Friend Function BuildPreviewForVerify() As String
        Return BuildSchoolClassPreview()
    End Function

    ''' <summary>
    ''' Produces exactly 21 arrays of 9 strings, one per data row and including blank rows and the
    ''' row-number column. A null cell becomes "". The text is taken as displayed and trimmed,
    ''' without the storage conversion that SaveToWeb applies.
    ''' </summary>
    Private Function GatherRows() As List(Of String())
        Dim ws = fp1.ActiveSheet
        Dim rows As New List(Of String())
        For r As Integer = 1 To TOTAL_ROWS
            Dim arr(8) As String
            For c As Integer = 0 To 8
                arr(c) = If(ws.Cells(r, c).Value IsNot Nothing, ws.Cells(r, c).Value.ToString().Trim(), "")

            Next
            rows.Add(arr)
        Next
        Return rows
    End Function

    ''' <summary>
    ''' Exports without any dialog and writes "out=" plus the returned path to a fixed temp file. A
    ''' failure to write that file is ignored.
    ''' </summary>
    Public Sub ExportHwpHeadless()
        Dim exporter As New SchoolClassHwpExporter(AppSettings.GetBasePath(), AppSettings.gYear, AppSettings.gSchool, AppSettings.gCity)
        Dim outPath As String = exporter.Export(GatherRows(), False)
        Try
            IO.File.WriteAllText(IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "_hwp_out.txt"), "out=" & outPath)
        Catch
        End Try
    End Sub

    Private Sub SetupGrid()
        Dim ws As SheetView = fp1.ActiveSheet
        ws.ColumnCount = TOTAL_COLS
        ' One header row plus TOTAL_ROWS data rows.
        ws.RowCount = 22
        ws.ColumnHeader.Visible = False
        ws.RowHeader.Visible = False
        ' Freezing the first row and the first column keeps the titles and row numbers in view
        ' while scrolling.
        ws.FrozenRowCount = 1
        ws.FrozenColumnCount = 1
        ws.DefaultStyle.Font = New Font("맑은 고딕", 11, FontStyle.Regular)
        ws.Columns(COL_SEQ).Width = 50
        For c As Integer = 1 To 8
            ws.Columns(c).Width = 110
        Next
        Dim hdr() As String = {"순", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "전담아이디", "비교과"}
        For c As Integer = 0 To 8
            Dim ct As New TextCellType()
            ws.Cells(0, c).CellType = ct
            ws.Cells(0, c).Value = hdr(c)
            ws.Cells(0, c).BackColor = Color.FromArgb(47, 111, 180)
            ws.Cells(0, c).ForeColor = Color.White
            ws.Cells(0, c).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            ws.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            ws.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            ws.Cells(0, c).Locked = True
        Next
        ws.Rows(0).Height = 34
        For r As Integer = 1 To TOTAL_ROWS
            ws.Rows(r).Height = 34
            ' Even rows get a light tint. The 전담 and 비교과 cells are recoloured after this general
            ' pass, so their colours must be set after it.
            Dim bg As Color = If(r Mod 2 = 0, Color.FromArgb(245, 248, 252), Color.White)
            For c As Integer = 0 To 8 : ws.Cells(r, c).BackColor = bg : ws.Cells(r, c).Font = New Font("맑은 고딕", 11, FontStyle.Regular) : Next
            ws.Cells(r, COL_BIGYO).BackColor = If(r Mod 2 = 0, Color.FromArgb(202, 228, 162), Color.FromArgb(222, 238, 190))
            ws.Cells(r, COL_SEQ).Value = r
            ws.Cells(r, COL_SEQ).Locked = True
            ws.Cells(r, COL_SEQ).BackColor = Color.FromArgb(235, 240, 248)
            ws.Cells(r, COL_SEQ).HorizontalAlignment = CellHorizontalAlignment.Center
            ws.Cells(r, COL_SEQ).VerticalAlignment = CellVerticalAlignment.Center
            ws.Cells(r, COL_JEONDAM).BackColor = If(r Mod 2 = 0, Color.FromArgb(225, 240, 225), Color.FromArgb(240, 248, 240))
            For c As Integer = 1 To 8
                ws.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                ws.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
            Next
            Try
                ' Each row gets its own combo cell type, all sharing one items array. Editable
                ' lets a user type any 비교과 label as well as pick one. If creating the combo fails,
                ' the cell stays a plain text cell.
                Dim cbt As New ComboBoxCellType() : cbt.Items = 비교과갈래목록 : cbt.Editable = True : cbt.MaxDrop = 8
                ws.Cells(r, COL_BIGYO).CellType = cbt
            Catch
            End Try
        Next
        fp1.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fp1.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
    End Sub

#Region "웹 연동: 조회 / 저장"

    ''' <summary>
    ''' Refills the grid from the server API when it is enabled and returns data, otherwise from a
    ''' direct query. Both paths clear columns 1–8 and leave the row numbers. Each record goes into
    ''' the next free row of its column, with the grade column shown as "grade-class" and 전담/비교과
    ''' given their prefixes. Counts go to the class-count label, and the last non-empty update time
    ''' goes to the last-save label.
    ''' </summary>
    Private Sub LoadFromWeb()
        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool

        If String.IsNullOrEmpty(city) OrElse String.IsNullOrEmpty(school) Then
            Return
        End If

        ' Adds the suffix when it is missing: "가나" becomes "가나초등학교". SaveToWeb and
        ' SyncJeondamRoster do the same, so reads and writes use the same school key.
        If Not school.EndsWith("초등학교") Then school &= "초등학교"

        Try
            If EduApiClient.UseServerApi() Then
                Dim apiDs = EduApiClient.GradeClassLoad(city, school)
                ' A Nothing result falls through to the database path. An empty result still
                ' clears the grid and shows zero counts.
                If apiDs IsNot Nothing Then
                    Dim apiWs As SheetView = fp1.ActiveSheet
                    For r As Integer = 1 To TOTAL_ROWS
                        For c As Integer = 1 To 8
                            apiWs.Cells(r, c).Value = Nothing
                        Next
                    Next
                    ' One counter per column group: indexes 0–5 for grades 1–6, 6 for 전담, 7 for
                    ' 비교과. Each counter holds the last row filled. For example, three "2학년"
                    ' records land in rows 1, 2 and 3 of column 2, in the order the API returns
                    ' them.
                    Dim rowByCol() As Integer = New Integer(7) {}
                    Dim strCnt As Integer = 0
                    Dim jdCnt As Integer = 0
                    Dim byCnt As Integer = 0
                    Dim srvUpdt As String = ""
                    For Each apiR In apiDs
                        Dim apiGrade As String = apiR("grade")
                        Dim apiCls As String = apiR("class")
                        Dim apiU As String = apiR("updtDt")
                        ' Ends as the last non-empty value in record order, which need not be the
                        ' latest time.
                        If apiU <> "" Then srvUpdt = apiU
                        Dim apiCol As Integer = -1
                        Dim apiIdx As Integer = -1
                        ' A grade value outside these eight leaves col at -1, so the record is
                        ' neither shown nor counted.
                        Select Case apiGrade
                            Case "1학년" : apiCol = 1 : apiIdx = 0
                            Case "2학년" : apiCol = 2 : apiIdx = 1
                            Case "3학년" : apiCol = 3 : apiIdx = 2
                            Case "4학년" : apiCol = 4 : apiIdx = 3
                            Case "5학년" : apiCol = 5 : apiIdx = 4
                            Case "6학년" : apiCol = 6 : apiIdx = 5
                            Case "전담" : apiCol = 7 : apiIdx = 6
                            Case "비교과" : apiCol = 8 : apiIdx = 7
                        End Select
                        If apiCol >= 0 AndAlso apiIdx >= 0 Then
                            rowByCol(apiIdx) += 1
                            Dim rIdx As Integer = rowByCol(apiIdx)
                            Dim disp As String = apiCls
                            If apiCol = 8 Then
                                disp = ToBigyo(apiCls)
                            ElseIf apiCol = 7 Then
                                disp = ToJeondam(apiCls)
                            Else
                                disp = ToGradeDisplay(apiCol, apiCls)
                            End If
                            ' A 22nd entry in one column has no row and is not shown, but it is
                            ' still counted below. The label can therefore report more entries
                            ' than the grid displays.
                            If rIdx >= 1 AndAlso rIdx <= TOTAL_ROWS Then apiWs.Cells(rIdx, apiCol).Value = disp
                            If apiIdx <= 5 Then
                                strCnt += 1
                            ElseIf apiIdx = 6 Then
                                jdCnt += 1
                            Else
                                byCnt += 1
                            End If
                        End If
                    Next
                    UpdateClassCountLabel(strCnt, jdCnt, byCnt)
                    If srvUpdt <> "" Then lblLastSave.Text = "최종저장: " & srvUpdt
                    Dim fromServer As String = EduApiClient.WebDbFooter("main")
                    ' The footer from the server is appended after any last-save time, and Trim
                    ' drops the leading spaces when no time was set.
                    If fromServer <> "" Then lblLastSave.Text = (lblLastSave.Text & "   " & fromServer).Trim()
                    Return
                End If
            End If
            Dim db = New Connector3.MariaDB()
            db.DBConnect = DB_CONNECT
            If Not db.Connect() Then Return
            Try

            ' Ordering by grade and then sort fills each column in saved order. The API path
            ' relies on whatever order the API returns instead. City and school pass through
            ' EscSql before being placed in quotes.
            Dim sqlSel As String = String.Format(
            "SELECT grade, class, sort, mb_id, updt_dt " &
            "FROM g5_grade_class_info " &
            "WHERE area='{0}' AND school_name='{1}' " &
            "ORDER BY grade, sort",
            EscSql(city), EscSql(school))

            db.Close()
            ' If the read fails, the method returns silently and leaves the grid as it was.
            If Not db.ExecuteRead(sqlSel) Then
                db.Close()
                db.Exit()
                Return
            End If

            Dim ws As SheetView = fp1.ActiveSheet
            For r As Integer = 1 To TOTAL_ROWS
                For c As Integer = 1 To 8
                    ws.Cells(r, c).Value = Nothing
                Next
            Next

            Dim rowByColumn() As Integer = New Integer(7) {}
            Dim strClassCnt As Integer = 0
            Dim jeondamCnt As Integer = 0
            Dim bigyoCnt As Integer = 0
            Dim lastUpdt As String = ""

            While db.ReadNext()

                ' Only grade, class and updt_dt are read, by their positions 0, 1 and 4 in the
                ' SELECT list.
                Dim grade As String = db.Read(0)
                Dim cls As String = db.Read(1)
                Dim updt As String = db.Read(4)

                If updt <> "" Then lastUpdt = updt

                Dim col As Integer = -1
                Dim idx As Integer = -1

                If grade = "1학년" Then
                    col = 1 : idx = 0
                ElseIf grade = "2학년" Then
                    col = 2 : idx = 1
                ElseIf grade = "3학년" Then
                    col = 3 : idx = 2
                ElseIf grade = "4학년" Then
                    col = 4 : idx = 3
                ElseIf grade = "5학년" Then
                    col = 5 : idx = 4
                ElseIf grade = "6학년" Then
                    col = 6 : idx = 5
                ElseIf grade = "전담" Then
                    col = 7 : idx = 6
                ElseIf grade = "비교과" Then
                    col = 8 : idx = 7
                End If

                If col >= 0 AndAlso idx >= 0 Then
                    rowByColumn(idx) += 1
                    Dim rowIdx As Integer = rowByColumn(idx)
                    Dim cellText As String = cls
                    If col = 8 Then
                        cellText = ToBigyo(cls)
                    ElseIf col = 7 Then
                        cellText = ToJeondam(cls)
                    Else
                        cellText = ToGradeDisplay(col, cls)
                    End If
                    If rowIdx >= 1 AndAlso rowIdx <= TOTAL_ROWS Then
                        ws.Cells(rowIdx, col).Value = cellText
                    End If

                    If idx <= 5 Then
                        strClassCnt += 1
                    ElseIf idx = 6 Then
                        jeondamCnt += 1
                    Else
                        bigyoCnt += 1
                    End If
                End If

            End While

            db.Close()
            db.Exit()
            UpdateClassCountLabel(strClassCnt, jeondamCnt, bigyoCnt)

            If lastUpdt <> "" Then
                lblLastSave.Text = "최종저장: " & lastUpdt
            End If
            Catch
                ' Closes the connection on any error inside the query and rethrows, so the outer
                ' handler can put the message on lblLastSave.
                db.Close()
                db.Exit()
                Throw
            End Try

        Catch ex As Exception
            ' Load errors are shown only in the label, never as a dialog.
            lblLastSave.Text = "조회 오류: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the whole school's roster with the grid's contents. Within each grade, 전담 and 비교과,
    ''' sort numbers restart at 1 and count only non-empty cells, so gaps close up. For example,
    ''' column 3 holding "3-1", a blank and "3-2" is stored as "1반"/sort 1 and "2반"/sort 2, and
    ''' reloads into rows 1 and 2. On success it saves a local backup, updates the labels, writes a
    ''' history entry and sets 저장성공.
    ''' </summary>
    Private Sub SaveToWeb()
        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool

        If String.IsNullOrEmpty(city) OrElse String.IsNullOrEmpty(school) Then
            EduMsg.Show("학교정보가 설정되지 않았습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        If Not school.EndsWith("초등학교") Then school &= "초등학교"

        Try
            If EduApiClient.UseServerApi() Then
                Dim apiWs As SheetView = fp1.ActiveSheet
                Dim apiSaveDt As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                Dim apiUser As String = AppSettings.외부아이디()
                Dim apiYear As String = AppSettings.gYear
                Dim apiStr As Integer = 0
                Dim apiJd As Integer = 0
                Dim apiBy As Integer = 0
                Dim items As New List(Of Dictionary(Of String, String))
                For colIdx As Integer = 1 To 6
                    Dim gradeStr As String = colIdx & "학년"
                    Dim seq As Integer = 0
                    For r As Integer = 1 To TOTAL_ROWS
                        ' If(value, "") turns an empty cell into "". ToGradeStore then drops the
                        ' grade prefix and appends "반", so "3-2" is sent as "2반".
                        Dim cls As String = ToGradeStore(If(apiWs.Cells(r, colIdx).Value, "").ToString())
                        If cls <> "" Then
                            seq += 1 : apiStr += 1
                            items.Add(New Dictionary(Of String, String)() From {{"grade", gradeStr}, {"cls", cls}, {"sort", seq.ToString()}})
                        End If
                    Next
                Next
                Dim seqJ As Integer = 0
                For r As Integer = 1 To TOTAL_ROWS
                    Dim cls As String = ToJeondam(If(apiWs.Cells(r, COL_JEONDAM).Value, "").ToString())
                    If cls <> "" Then
                        seqJ += 1 : apiJd += 1
                        items.Add(New Dictionary(Of String, String)() From {{"grade", "전담"}, {"cls", cls}, {"sort", seqJ.ToString()}})
                    End If
                Next
                Dim seqB As Integer = 0
                For r As Integer = 1 To TOTAL_ROWS
                    Dim cls As String = ToBigyo(If(apiWs.Cells(r, COL_BIGYO).Value, "").ToString())
                    If cls <> "" Then
                        seqB += 1 : apiBy += 1
                        items.Add(New Dictionary(Of String, String)() From {{"grade", "비교과"}, {"cls", cls}, {"sort", seqB.ToString()}})
                    End If
                Next
                ' A Nothing or False result does not end the method. Control falls through to the
                ' direct database path below, which saves again by that route.
                Dim apiSav? As Boolean = EduApiClient.GradeClassSave(city, school, apiUser, apiSaveDt, apiYear, items)
                If apiSav.HasValue AndAlso apiSav.Value Then
                    Try
                        Dim apiBakDir As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "학반설정")
                        IO.Directory.CreateDirectory(apiBakDir)
                        ' The backup file is named down to the minute, so two saves within the
                        ' same minute produce the same file name.
                        fp1.Save(IO.Path.Combine(apiBakDir, "학반설정_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & ".ss9"), False)
                    Catch
                    End Try
                    UpdateClassCountLabel(apiStr, apiJd, apiBy)
                    lblLastSave.Text = "저장 완료 | " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " | " & apiStr & "학급(전담 " & apiJd & "명, 비교과 " & apiBy & "명)"
                    저장이력기록(apiStr, apiJd, apiBy)
                    저장성공 = True
                    Try
                        ' For each term, the stored record is updated only when it loads and its
                        ' Item1 equals that term. Its row keyed 80 then gets the seat text built
                        ' by BigyoRoster from the stored record. Any failure is swallowed, because
                        ' the roster itself is already saved.
                        For Each apiTm In {"1학기", "2학기"}
                            Dim apiCur = EduApiClient.TukTeacher2Load(city, school, apiYear, apiTm)
                            If apiCur Is Nothing OrElse If(apiCur.Item1, "") <> apiTm Then Continue For
                            Dim apiSeats As String() = Modules.Jeondam.BigyoRoster.자리표(city, school, apiCur.Item2)
                            Dim apiRow As New List(Of Dictionary(Of String, String)) From {
                                New Dictionary(Of String, String)() From {{"num", (80).ToString()}, {"sisu", Modules.Jeondam.BigyoRoster.자리표글(apiSeats)}, {"makeName", apiUser}, {"makeTime", apiSaveDt}}}
                            EduApiClient.TukTeacher2UpdateRows(city, school, apiYear, apiTm, apiRow)
                        Next
                    Catch
                    End Try
                    ' Returning here keeps the database path from saving a second time.
                    Return
                End If
            End If
            Dim db = New Connector3.MariaDB()
            db.DBConnect = DB_CONNECT
            If Not db.Connect() Then
                EduMsg.Show("웹 DB 연결 실패", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' The delete and the insert run inside one transaction. When the grid is empty, values
            ' stays empty, no insert runs, and the commit leaves the school with no rows.
            Try
            Dim sqlDel As String = String.Format(
                "DELETE FROM g5_grade_class_info WHERE area='{0}' AND school_name='{1}'",
                EscSql(city), EscSql(school))

            db.Close()
            db.Execute("START TRANSACTION")
            db.Close()
            db.Execute(sqlDel)

            Dim ws As SheetView = fp1.ActiveSheet
            Dim saveDt As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
            Dim mb_id As String = AppSettings.외부아이디()
            Dim year As String = AppSettings.gYear
            Dim strCnt As Integer = 0
            Dim jdCnt As Integer = 0
            Dim values As New List(Of String)

            For colIdx As Integer = 1 To 6
                Dim gradeStr As String = colIdx & "학년"
                Dim seq As Integer = 0
                For r As Integer = 1 To TOTAL_ROWS
                    Dim cls As String = ""
                    If ws.Cells(r, colIdx).Value IsNot Nothing Then
                        cls = ToGradeStore(ws.Cells(r, colIdx).Value.ToString())
                    End If
                    If cls <> "" Then
                        seq += 1
                        strCnt += 1
                        ' The nine values follow the column list of the INSERT statement. saveDt
                        ' fills both insrt_dt and updt_dt, and the sort number is written as a
                        ' quoted literal.
                        values.Add(String.Format(
                            "('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}')",
                            EscSql(city), EscSql(school), EscSql(gradeStr), EscSql(cls), seq,
                            EscSql(mb_id), EscSql(saveDt), EscSql(saveDt), EscSql(year)))
                    End If
                Next
            Next

            Dim jdSeq As Integer = 0
            For r As Integer = 1 To TOTAL_ROWS
                Dim jdCls As String = ""
                If ws.Cells(r, COL_JEONDAM).Value IsNot Nothing Then
                    jdCls = ToJeondam(ws.Cells(r, COL_JEONDAM).Value.ToString())
                End If
                If jdCls <> "" Then
                    jdSeq += 1
                    jdCnt += 1
                    values.Add(String.Format(
                        "('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}')",
                        EscSql(city), EscSql(school), "전담", EscSql(jdCls), jdSeq,
                        EscSql(mb_id), EscSql(saveDt), EscSql(saveDt), EscSql(year)))
                End If
            Next

            Dim byCnt2 As Integer = 0
            Dim byCnt As Integer = 0
            For r As Integer = 1 To TOTAL_ROWS
                Dim byCls As String = ""
                If ws.Cells(r, COL_BIGYO).Value IsNot Nothing Then
                    byCls = ToBigyo(ws.Cells(r, COL_BIGYO).Value.ToString())
                End If
                If byCls <> "" Then
                    ' byCnt is the sort number and byCnt2 is the count for the label. Both rise
                    ' together, so they always match.
                    byCnt += 1
                    byCnt2 += 1
                    values.Add(String.Format(
                        "('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}')",
                        EscSql(city), EscSql(school), "비교과", EscSql(byCls), byCnt,
                        EscSql(mb_id), EscSql(saveDt), EscSql(saveDt), EscSql(year)))
                End If
            Next

            If values.Count > 0 Then
                Dim sqlIns As String = "INSERT INTO g5_grade_class_info " &
                    "(area, school_name, grade, class, sort, mb_id, insrt_dt, updt_dt, year) VALUES " &
                     String.Join(",", values)
                db.Close()
                If Not db.Execute(sqlIns) Then
                    ' The delete is undone, so the rows saved before stay.
                    db.Close() : db.Execute("ROLLBACK") : db.Exit()
                    EduMsg.Show("웹 DB 저장 실패", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
            End If

            db.Close()
            ' Committing only after the insert succeeds means the old rows and the new rows are
            ' never both present.
            db.Execute("COMMIT")
            db.Exit()
            Try
                Dim bakDir As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "학반설정")
                IO.Directory.CreateDirectory(bakDir)
                fp1.Save(IO.Path.Combine(bakDir, "학반설정_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & ".ss9"), False)
            Catch
            End Try
            UpdateClassCountLabel(strCnt, jdCnt, byCnt2)
            lblLastSave.Text = "저장 완료 | " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " | " & strCnt & "학급(전담 " & jdCnt & "명, 비교과 " & byCnt2 & "명)"
            저장이력기록(strCnt, jdCnt, byCnt2)
            저장성공 = True
            Catch
                ' Closes the connection on any error in the save and rethrows, so the outer
                ' handler shows the error dialog.
                db.Close()
                db.Exit()
                Throw
            End Try

        Catch ex As Exception
            EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The 비교과 count defaults to 0 when the caller omits it.
    ''' </summary>
    Private Sub UpdateClassCountLabel(cnt As Integer, cntJ As Integer, Optional cntB As Integer = 0)
        lblClassCount.Text = AppSettings.gYear & " 학년도 학급수: " & cnt & " 학급(전담 " & cntJ & "명, 비교과 " & cntB & "명)"
    End Sub

    ''' <summary>
    ''' Doubles backslashes and single quotes for use inside single-quoted SQL literals: O'Neil
    ''' becomes O''Neil, and a\b becomes a\\b. Nothing becomes "".
    ''' </summary>
    Private Shared Function EscSql(value As String) As String 

        If value Is Nothing Then Return "" 
        Return value.Replace("\", "\\").Replace("'", "''") 

    End Function

    ''' <summary>
    ''' Forces the column's grade as the prefix and keeps only the text after the last dash.
    ''' Examples with gradeNum 3: "2반" gives "3-2", "3-2반" gives "3-2", "1-2" gives "3-2", and "반"
    ''' or "3-" gives "".
    ''' </summary>
    Private Shared Function ToGradeDisplay(gradeNum As Integer, raw As String) As String
        If raw Is Nothing Then Return ""
        Dim s As String = raw.Trim()
        If s = "" Then Return ""
        If s.EndsWith("반") Then s = s.Substring(0, s.Length - 1).Trim()
        Dim dash As Integer = s.LastIndexOf("-"c)

        If dash >= 0 Then s = s.Substring(dash + 1).Trim()
        If s = "" Then Return ""

        Return gradeNum & "-" & s
    End Function

    ''' <summary>
    ''' The reverse of ToGradeDisplay: "3-2" gives "2반", "2" gives "2반", "2반" stays "2반", and "-"
    ''' gives "". Loading then saving therefore round-trips the stored class name.
    ''' </summary>
    Private Shared Function ToGradeStore(display As String) As String
        If display Is Nothing Then Return ""
        Dim s As String = display.Trim()
        If s = "" Then Return ""
        Dim dash As Integer = s.LastIndexOf("-"c)
        If dash >= 0 Then s = s.Substring(dash + 1).Trim()
        If s = "" Then Return ""
        If Not s.EndsWith("반") Then s &= "반"
        Return s
    End Function

    ''' <summary>
    ''' Strips one trailing "반", then every leading "전-", then adds a single "전-". For example,
    ''' "음악반" gives "전-음악", "전-전-영어" gives "전-영어", and "전-" gives "".
    ''' </summary>
    Private Shared Function ToJeondam(raw As String) As String
        If raw Is Nothing Then Return ""
        Dim s As String = raw.Trim()
        If s = "" Then Return ""
        If s.EndsWith("반") Then s = s.Substring(0, s.Length - 1).Trim()
        Do While s.StartsWith("전-")
            s = s.Substring(2).Trim()
        Loop
        If s = "" Then Return ""
        Return "전-" & s
    End Function

    ''' <summary>
    ''' Same rule as ToJeondam with the prefix "비-": "보건" gives "비-보건", "비-비-보건" gives "비-보건", and
    ''' "비-" alone gives "".
    ''' </summary>
    Private Shared Function ToBigyo(raw As String) As String
        If raw Is Nothing Then Return ""
        Dim s As String = raw.Trim()
        If s = "" Then Return ""
        If s.EndsWith("반") Then s = s.Substring(0, s.Length - 1).Trim()
        Do While s.StartsWith("비-")
            s = s.Substring(2).Trim()
        Loop
        If s = "" Then Return ""
        Return "비-" & s
    End Function

    Private Sub btnQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery.Click
        LoadFromWeb()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        ' ValidateData also rewrites every cell into its normalized form, even when validation
        ' then fails.
        If Not ValidateData() Then Return

        Dim r As DialogResult = EduMsg.Show _
        ("학반 자료를 저장하면 우리 학교 전체에 바로 적용됩니다." & vbCrLf & _
         "모든 선생님의 학반 명부·전담 시간표 이름표가 이 내용으로 바뀝니다." & vbCrLf & vbCrLf & _
         "계속할까요?", "전체 적용 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        ' The flag is cleared before the call, so a value left over from an earlier save cannot
        ' trigger a roster sync after a failed save.
        If r = DialogResult.Yes Then
            저장성공 = False
            SaveToWeb()
            If 저장성공 Then SyncJeondamRoster()
        End If
    End Sub

    ''' <summary>
    ''' Runs after a successful save. It collects the 전담 names from the grid in row order, with
    ''' every "전-" prefix removed and blank cells skipped, and passes them to JeondamRosterSync. A
    ''' non-empty result is appended to the last-save label. Any error is swallowed, so the save
    ''' stays reported as done.
    ''' </summary>
    Private Sub SyncJeondamRoster()
        Try
            Dim ws As SheetView = fp1.ActiveSheet
            Dim names As New List(Of String)
            For r As Integer = 1 To TOTAL_ROWS
                Dim jd As String = ""
                Try
                    jd = If(ws.Cells(r, COL_JEONDAM).Value, "").ToString().Trim()
                Catch
                End Try
                If jd = "" Then
                    Continue For
                End If
                Do While jd.StartsWith("전-")
                    jd = jd.Substring(2).Trim()
                Loop
                If jd <> "" Then names.Add(jd)
            Next
            Dim city As String = AppSettings.gCity
            Dim school As String = If(AppSettings.gSchool, "")
            ' The suffix is added only to a non-empty school name, matching the key that SaveToWeb
            ' used.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            Dim msg As String = JeondamRosterSync.SyncNames(city, school, AppSettings.gYear, names)
            If msg <> "" Then lblLastSave.Text = lblLastSave.Text & "  ·  전담 " & msg
        Catch
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes a summary under the "학반" key, the same key that btnHistory_Click shows.
    ''' </summary>
    Private Sub 저장이력기록(학급 As Integer, 전담 As Integer, 비교과 As Integer)
        저장이력.기록("학반", 학급 & "학급(전담 " & 전담 & "명, 비교과 " & 비교과 & "명)")
    End Sub

    Private Sub btnHistory_Click(sender As System.Object, e As System.EventArgs) Handles btnHistory.Click
        저장이력.보기(Me, "학반", "학반 저장 이력")
    End Sub

    Private Sub btnJeondamDetail_Click(sender As System.Object, e As System.EventArgs) Handles btnJeondamDetail.Click
        Try
            ' The dialog is modal and is disposed by Using when it closes. An error opening it is
            ' shown as a warning and does not close this form.
            Using dlg As New JeondamTeacherPoolForm()
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("전담 상세 화면 열기 오류: " & ex.Message, "학반/전담/비교과", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs two passes over columns 1–8. The first pass normalizes each non-empty cell in place and
    ''' then rejects banned characters. The second pass rejects exact duplicates within one column
    ''' after normalization. For example, "1" and "1-1" in column 1 both become "1-1" and are
    ''' reported as duplicates. The same text in different columns is allowed.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim ws As SheetView = fp1.ActiveSheet
        Dim bannedChars() As String = {",", "/", "*", "?", "\"}

        For r As Integer = 1 To TOTAL_ROWS
            For c As Integer = 1 To 8
                Dim val As String = ""
                Try
                    val = If(ws.Cells(r, c).Value IsNot Nothing, ws.Cells(r, c).Value.ToString().Trim(), "")
                Catch
                End Try

                If val = "" Then Continue For
                If c = 8 Then
                    val = ToBigyo(val)
                ElseIf c = 7 Then
                    val = ToJeondam(val)
                Else
                    val = ToGradeDisplay(c, val)
                End If
                ' The normalized text is written back before the character check, so a cell is
                ' rewritten even when it is then rejected.
                ws.Cells(r, c).Value = val
                For Each ch As String In bannedChars
                    If val.Contains(ch) Then
                        EduMsg.Show("'" & ch & "'를 반(학급명) 입력시 사용할 수 없습니다.", "입력 오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Moves the cursor to the rejected cell so the user can fix it right away.
                        ws.SetActiveCell(r, c)
                        Return False
                    End If
                Next
            Next
        Next

        For c As Integer = 1 To 8
            For r As Integer = 1 To TOTAL_ROWS
                Dim val As String = ""
                Try
                    val = If(ws.Cells(r, c).Value IsNot Nothing, ws.Cells(r, c).Value.ToString().Trim(), "")
                Catch
                End Try

                If val = "" Then Continue For

                ' Compares each value only with the rows below it, so every pair is checked once,
                ' and the cursor goes to the later of the two rows.
                For rr As Integer = r + 1 To TOTAL_ROWS
                    Dim nextVal As String = ""
                    Try
                        nextVal = If(ws.Cells(rr, c).Value IsNot Nothing, ws.Cells(rr, c).Value.ToString().Trim(), "")
                    Catch
                    End Try
                    If nextVal = "" Then Continue For

                    If val = nextVal Then
                        Dim colName As String
                        If c = 8 Then
                            colName = "비교과"
                        ElseIf c = 7 Then
                            colName = "전담"
                        Else
                            colName = c & "학년"

                        End If
                        EduMsg.Show("'" & val & "' 반(학급명)이 " & colName & "에서 중복 입력되었습니다.", "중복 오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ws.SetActiveCell(rr, c)
                        Return False
                    End If

                Next
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' The start position comes from EduStartAnchor. The X and Y values that FormClosing writes are
    ''' not read here.
    ''' </summary>
    Private Sub LoadFormPosition()
        EduStartAnchor.Apply(Me)
    End Sub

    Private Sub SchoolClassForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Stores the location as DWORD values. Any registry error is ignored, so closing the
            ' form is never blocked.
            Registry.SetValue(REG_KEY, "X", Me.Location.X, RegistryValueKind.DWord)
            Registry.SetValue(REG_KEY, "Y", Me.Location.Y, RegistryValueKind.DWord)

        Catch
        End Try
    End Sub

End Class
End Namespace
