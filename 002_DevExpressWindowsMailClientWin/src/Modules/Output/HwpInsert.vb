' Drives a running Hangul (HWP) instance over COM to insert fragment files, list fields, export
' the document structure, and rewrite tables. In-process work goes through 열린한글잡기, which scans the
' Running Object Table for a '!HwpObject.' moniker, and 조각넣기, which runs the InsertFile action
' directly. When that insertion fails, and for every other operation, 헬퍼실행 writes an embedded
' PowerShell script plus a UTF-8 arguments file (mode, file, field) to a Temp folder and runs it.
' The script finds its own Hangul instance through the same ROT scan and reports by exit code: 0
' success, 1 insertion failed, 2 no instance, 3 field/heading/table not found, 4 unknown mode, 5
' text export failed. Failures surface through the shared LastError field rather than exceptions.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Modules.Output

    ''' <summary>
    ''' 열려 있는 한글 창에 조각 파일을 직접 넣는다.
    ''' - 열린한글잡기: 실행 중인 한글(ROT) 객체를 잡는다.
    ''' - 형식 있는 호출로 넣지 못하면 PowerShell 헬퍼 경로로 넘어간다.
    ''' </summary>
    Public NotInheritable Class HwpInsert

        ' 별도 PowerShell 프로세스에서 실행 중인 한글(ROT) 객체를 잡아 명령을 실행한다.
        ' 모드: insert, list, replace, text, findins, fillcells, findrep
        Private Const 헬퍼스크립트 As String = "$src = @""
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
public static class RotGet {
    [DllImport(""ole32.dll"")] static extern int GetRunningObjectTable(int r, out IRunningObjectTable t);
    [DllImport(""ole32.dll"")] static extern int CreateBindCtx(int r, out IBindCtx c);
    public static object Get(string prefix) {
        IRunningObjectTable rot; GetRunningObjectTable(0, out rot);
        IEnumMoniker em; rot.EnumRunning(out em);
        var mk = new IMoniker[1];
        while (em.Next(1, mk, IntPtr.Zero) == 0) {
            IBindCtx bc; CreateBindCtx(0, out bc);
            string name; mk[0].GetDisplayName(bc, null, out name);
            if (name.StartsWith(prefix)) { object o; rot.GetObject(mk[0], out o); return o; }
        }
        return null;
    }
}
""@
Add-Type -TypeDefinition $src
[Console]::OutputEncoding = [System.Text.Encoding]::UTF8
$a = Get-Content -LiteralPath $args[0] -Encoding UTF8
$mode = $a[0]; $file = $a[1]; $field = $a[2]
$att = [RotGet]::Get(""!HwpObject."")
if ($null -eq $att) { exit 2 }
function Ins($f) {
    $act = $att.CreateAction(""InsertFile"")
    $set = $act.CreateSet()
    $act.GetDefault($set)
    $set.SetItem(""FileName"", $f)
    $set.SetItem(""KeepSection"", 0)
    $set.SetItem(""KeepCharshape"", 1)
    $set.SetItem(""KeepParashape"", 1)
    $set.SetItem(""KeepStyle"", 1)
    return $act.Execute($set)
}
if ($mode -eq ""insert"") {
    if (Ins $file) { exit 0 } else { exit 1 }
}
if ($mode -eq ""list"") {
    $seen = @{}
    foreach ($opt in 0, 1, 2, 3) {
        try { $s = $att.GetFieldList(0, $opt) } catch { $s = """" }
        if ($s) { foreach ($n in $s.Split([char]2)) { if ($n -and -not $seen[$n]) { $seen[$n] = 1; Write-Output (""FIELD:"" + $n) } } }
    }
    exit 0
}
if ($mode -eq ""replace"") {
    if (-not $att.MoveToField($field, $true, $false, $false)) { exit 3 }
    $att.Run(""SelectCtrlFront"") | Out-Null
    $att.Run(""Delete"") | Out-Null
    if (Ins $file) { exit 0 } else { exit 1 }
}
if ($mode -eq ""text"") {
    try { $x = $att.GetTextFile(""HWPML2X"", """") } catch { exit 5 }
    if (-not $x) { exit 5 }
    [System.IO.File]::WriteAllText($file, $x, (New-Object System.Text.UTF8Encoding($true)))
    exit 0
}
if ($mode -eq ""findins"") {
    $att.Run(""MoveDocBegin"") | Out-Null
    $fa = $att.CreateAction(""RepeatFind"")
    $fs = $fa.CreateSet()
    $fa.GetDefault($fs)
    $fs.SetItem(""FindString"", $field)
    $fs.SetItem(""IgnoreMessage"", 1)
    if (-not $fa.Execute($fs)) { exit 3 }
    $att.Run(""MoveParaEnd"") | Out-Null
    $att.Run(""BreakPara"") | Out-Null
    if (Ins $file) { exit 0 } else { exit 1 }
}
function GotoTbl($t) {
    # 함수 안에서는 새는 반환값이 전부 return 배열에 섞인다 - 모두 Out-Null (2026-08-03 실측)
    $att.Run(""MoveDocBegin"") | Out-Null
    $fa = $att.CreateAction(""RepeatFind"")
    $fs = $fa.CreateSet()
    $fa.GetDefault($fs) | Out-Null
    $fs.SetItem(""FindString"", $t) | Out-Null
    $fs.SetItem(""IgnoreMessage"", 1) | Out-Null
    if (-not $fa.Execute($fs)) { return $null }
    $hp = $att.GetPosBySet().Item(""Para"")
    $c = $att.HeadCtrl
    $n = 0
    while ($null -ne $c -and $n -lt 500) {
        $id = """"
        try { $id = $c.CtrlID } catch {}
        if ($id -eq ""tbl"") {
            $an = $c.GetAnchorPos(0)
            if ($an.Item(""List"") -eq 0 -and $an.Item(""Para"") -gt $hp -and $an.Item(""Para"") -le ($hp + 8)) { return $an }
        }
        $c = $c.Next
        $n++
    }
    return $null
}
if ($mode -eq ""fillcells"") {
    $an = GotoTbl $field
    if ($null -eq $an) { exit 3 }
    $att.SetPosBySet($an) | Out-Null
    $att.Run(""SelectCtrlReverse"") | Out-Null
    $att.Run(""ShapeObjTableSelCell"") | Out-Null
    $att.Run(""Cancel"") | Out-Null
    $cur = 0
    foreach ($ln in (Get-Content -LiteralPath $file -Encoding UTF8)) {
        $ix = $ln.IndexOf(""|"")
        if ($ix -lt 1) { continue }
        $no = [int]$ln.Substring(0, $ix)
        $val = $ln.Substring($ix + 1)
        while ($cur -lt $no) { $att.Run(""TableRightCell"") | Out-Null; $cur++ }
        $att.Run(""MoveParaBegin"") | Out-Null
        $att.Run(""MoveSelParaEnd"") | Out-Null
        $att.Run(""Delete"") | Out-Null
        $ia = $att.CreateAction(""InsertText"")
        $is2 = $ia.CreateSet()
        $ia.GetDefault($is2)
        $is2.SetItem(""Text"", $val)
        $ia.Execute($is2) | Out-Null
    }
    exit 0
}
if ($mode -eq ""findrep"") {
    $att.Run(""MoveDocBegin"") | Out-Null
    $fa = $att.CreateAction(""RepeatFind"")
    $fs = $fa.CreateSet()
    $fa.GetDefault($fs)
    $fs.SetItem(""FindString"", $field)
    $fs.SetItem(""IgnoreMessage"", 1)
    if (-not $fa.Execute($fs)) { exit 3 }
    $hp = $att.GetPosBySet().Item(""Para"")
    $c = $att.HeadCtrl
    $target = $null
    $n = 0
    while ($null -ne $c -and $n -lt 500) {
        $id = """"
        try { $id = $c.CtrlID } catch {}
        if ($id -eq ""tbl"") {
            $an = $c.GetAnchorPos(0)
            if ($an.Item(""List"") -eq 0 -and $an.Item(""Para"") -gt $hp -and $an.Item(""Para"") -le ($hp + 8)) { $target = $an; break }
        }
        $c = $c.Next
        $n++
    }
    if ($null -eq $target) { exit 3 }
    $att.SetPosBySet($target) | Out-Null
    $att.Run(""SelectCtrlReverse"") | Out-Null
    $att.Run(""Delete"") | Out-Null
    if (Ins $file) { exit 0 } else { exit 1 }
}
exit 4
"

        ''' <summary>
        ''' Returns the machine's Running Object Table; 열린한글잡기 treats a nonzero HRESULT or a Nothing
        ''' table as "no Hangul running".
        ''' </summary>
        <DllImport("ole32.dll", EntryPoint:="GetRunningObjectTable")>
        Private Shared Function GetRunningObjectTable(reserved As Integer, <Out()> ByRef prot As System.Runtime.InteropServices.ComTypes.IRunningObjectTable) As Integer
        End Function

        ''' <summary>
        ''' Supplies the bind context that IMoniker.GetDisplayName needs; the caller ignores its
        ''' result code.
        ''' </summary>
        <DllImport("ole32.dll", EntryPoint:="CreateBindCtx")>
        Private Shared Function CreateBindCtx(reserved As Integer, <Out()> ByRef ppbc As System.Runtime.InteropServices.ComTypes.IBindCtx) As Integer
        End Function

        ''' <summary>마지막 실패 사유 (알림 문구에서 표시)</summary>
        Public Shared LastError As String = ""

        ''' <summary>
        ''' Private constructor, so the class is used only through its Shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>실행 중인 첫 번째 한글(ROT) HwpObject를 잡는다.</summary>
        Public Shared Function 열린한글잡기() As Object
            Try
                Dim tbl As System.Runtime.InteropServices.ComTypes.IRunningObjectTable = Nothing
                If GetRunningObjectTable(0, tbl) <> 0 OrElse tbl Is Nothing Then Return Nothing
                Dim enm As System.Runtime.InteropServices.ComTypes.IEnumMoniker = Nothing
                tbl.EnumRunning(enm)
                If enm Is Nothing Then Return Nothing
                ' A one-element buffer is reused by each Next call. Next returns 0 only while it
                ' fetched a moniker, so the loop ends when the table is exhausted.
                Dim mk(0) As System.Runtime.InteropServices.ComTypes.IMoniker
                Do While enm.Next(1, mk, IntPtr.Zero) = 0
                    Dim bc As System.Runtime.InteropServices.ComTypes.IBindCtx = Nothing
                    Call CreateBindCtx(0, bc)
                    Dim nm As String = Nothing
                    ' A moniker whose display name cannot be read counts as a non-match, and the
                    ' scan continues.
                    Try
                        mk(0).GetDisplayName(bc, Nothing, nm)
                    Catch
                        nm = ""
                    End Try
                    ' Unlike the script's RotGet, this prefix test ignores case. The first
                    ' matching entry that yields an object wins, so with several Hangul windows
                    ' open the choice follows ROT enumeration order.
                    If (nm IsNot Nothing) AndAlso nm.StartsWith("!HwpObject.", StringComparison.OrdinalIgnoreCase) Then
                        Dim app As Object = Nothing
                        tbl.GetObject(mk(0), app)
                        If app IsNot Nothing Then Return app
                    End If
                Loop
            Catch
            End Try
            ' Reached when no entry matches, or when any COM call throws inside the outer Try.
            Return Nothing
        End Function

        ''' <summary>열려 있는 문서의 전체 경로 (못 가져오면 빈 문자열)</summary>
        Public Shared Function 열린문서이름(hwp As Object) As String
            If hwp Is Nothing Then Return ""
            Try
                ' This is a late-bound call. A missing XHwpDocuments member or a missing active
                ' document lands in the Catch and returns an empty string.
                Dim doc = hwp.XHwpDocuments.Active_XHwpDocument
                ' If maps a Nothing FullName to an empty string, so callers never receive Nothing.
                Return If(CStr(doc.FullName), "")
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' 현재 캐럿 위치에 조각을 넣는다.
        ''' 성공 True. 실패 시 LastError에 구체 사유(호출부 알림/로그용).
        ''' </summary>
        Public Shared Function 조각넣기(hwp As Object, 조각파일 As String) As Boolean
            LastError = ""
            ' Requires a live object and an existing fragment path; otherwise it fails fast
            ' without touching Hangul.
            If hwp Is Nothing OrElse 조각파일 = "" OrElse Not File.Exists(조각파일) Then
                LastError = "대상 없음"
                Return False
            End If
            Try
                ' Registers a file-path check module before inserting. Any error from registration
                ' is swallowed, so insertion still proceeds.
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                ' Prefers the typed interop interface. If the object does not implement it, the
                ' late-bound block below issues the same InsertFile calls.
                Dim hwpT = TryCast(hwp, HwpObjectLib.IHwpObject)
                If hwpT IsNot Nothing Then
                    Dim act As Object = hwpT.CreateAction("InsertFile")
                    Dim set_ = act.CreateSet()
                    act.GetDefault(set_)
                    set_.SetItem("FileName", 조각파일)
                    ' Uses KeepSection 0 with KeepCharshape, KeepParashape and KeepStyle set to 1.
                    ' The script's Ins function uses the same four values, so both paths insert
                    ' alike.
                    set_.SetItem("KeepSection", 0)
                    set_.SetItem("KeepCharshape", 1)
                    set_.SetItem("KeepParashape", 1)
                    set_.SetItem("KeepStyle", 1)
                    Dim eb = act.Execute(set_)
                    If CBool(eb) Then Return True
                    ' 헬퍼실행 clears LastError on entry, so after this fallback LastError reflects
                    ' only the helper's outcome and this message is lost.
                    LastError = "Execute(형식)=" & eb.ToString
                    ' The helper does not receive hwp; it acts on whichever ROT entry matches
                    ' first in its own process.
                    Return 조각넣기_PS헬퍼(조각파일)
                End If
                Dim actN = hwp.CreateAction("InsertFile")
                Dim setN = actN.CreateSet()
                actN.GetDefault(setN)
                setN.SetItem("FileName", 조각파일)
                setN.SetItem("KeepSection", 0)
                setN.SetItem("KeepCharshape", 1)
                setN.SetItem("KeepParashape", 1)
                setN.SetItem("KeepStyle", 1)
                Dim r = actN.Execute(setN)
                If CBool(r) Then Return True
                LastError = "Execute=" & If(r Is Nothing, "Nothing", r.ToString)
                Return 조각넣기_PS헬퍼(조각파일)
            Catch ex As Exception
                ' An exception skips the PowerShell fallback entirely and returns False with the
                ' exception text.
                LastError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' PowerShell 헬퍼로 현재 캐럿 위치에 조각을 넣는다.
        ''' 인자는 BOM UTF-8 임시 파일로 넘겨 한글 경로·필드명을 안전하게 전달.
        ''' </summary>
        Public Shared Function 조각넣기_PS헬퍼(조각파일 As String) As Boolean
            Dim txt As String = ""
            ' Insert mode sends an empty field line; only the script's exit code decides the
            ' result.
            Return 헬퍼실행("insert", 조각파일, "", txt)
        End Function

        ''' <summary>PS헬퍼로 현재 실행 중인 한글 문서의 누름틀 이름들(EASYEDU_로 시작)을 받아온다.</summary>
        Public Shared Function 필드나열_PS헬퍼() As List(Of String)
            Dim result As New List(Of String)
            Dim txt As String = ""
            If Not 헬퍼실행("list", "", "", txt) Then Return result
            ' The script emits one Write-Output line per field, so splitting on either line ending
            ' recovers them; blank lines are dropped.
            For Each ln In txt.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If ln.StartsWith("FIELD:") Then
                    Dim nm = ln.Substring(6).Trim()
                    ' Keeps only names with the EASYEDU_ prefix. Contains adds a second dedupe on
                    ' top of the script's $seen table, which already merged the four GetFieldList
                    ' option passes (0 to 3) split on char 2.
                    If nm.StartsWith("EASYEDU_") AndAlso Not result.Contains(nm) Then result.Add(nm)
                End If
            Next
            Return result
        End Function

        ''' <summary>PS헬퍼로 '누름틀=이름' 위치에 새 조각을 넣는다 (표 교체 1단계).</summary>
        Public Shared Function 표교체_PS헬퍼(필드이름 As String, 새조각파일 As String) As Boolean
            Dim txt As String = ""
            ' The script moves to the named field, selects the control in front of the caret and
            ' deletes it, then inserts the fragment there; it exits 3 if the field is missing.
            Return 헬퍼실행("replace", 새조각파일, 필드이름, txt)
        End Function

        ''' <summary>PS헬퍼로 현재 문서의 구조를 HWPML2X 파일로 저장한다.</summary>
        Public Shared Function 문서구조_PS헬퍼(outFile As String) As Boolean
            Dim txt As String = ""
            ' Here the file argument is the output path. The script writes the HWPML2X text as
            ' UTF-8 with BOM, and exits 5 if the export throws or comes back empty.
            Return 헬퍼실행("text", outFile, "", txt)
        End Function

        ''' <summary>
        ''' PS헬퍼 범용 실행. mode에 따라 한글 창에서 명령을 실행하고 정상 종료면 True.
        ''' </summary>
        Private Shared Function 헬퍼실행(mode As String, 파일 As String, 필드 As String, ByRef outText As String) As Boolean
            LastError = ""
            Try
                Dim baseDir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp")
                Directory.CreateDirectory(baseDir)
                Dim scriptFile As String = System.IO.Path.Combine(baseDir, "hwpins_helper.ps1")
                ' The script and argument files have fixed names and are rewritten on every call.
                File.WriteAllText(scriptFile, 헬퍼스크립트, System.Text.Encoding.ASCII)
                Dim argsFile As String = System.IO.Path.Combine(baseDir, "hwpins_args.txt")
                ' Appending an empty string turns Nothing into "", so the args file always has
                ' three lines and the script's $a[0], $a[1], $a[2] line up as mode, file, field.
                File.WriteAllLines(argsFile, {mode, 파일 & "", 필드 & ""}, New System.Text.UTF8Encoding(True))
                Using p As New Process()
                p.StartInfo.FileName = "powershell.exe"
                ' With -File, the quoted args-file path arrives in the script as $args[0]; the
                ' quotes let paths contain spaces.
                p.StartInfo.Arguments = "-NoProfile -ExecutionPolicy Bypass -File """ & scriptFile & """ """ & argsFile & """"
                p.StartInfo.UseShellExecute = False
                p.StartInfo.CreateNoWindow = True
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
                p.Start()
                ' ReadToEnd를 WaitForExit 전에 비동기로 시작 (출력 파이프 버퍼 교착 방지)
                Dim readTask = p.StandardOutput.ReadToEndAsync()
                ' Waits up to 60,000 ms (60 s). On timeout the process is killed and its output is
                ' never read.
                If Not p.WaitForExit(60000) Then
                    Try : p.Kill() : Catch : End Try
                    LastError = "헬퍼 시간 초과"
                    Return False
                End If
                ' Read only after exit, when the output pipe has closed, so Result holds the
                ' complete text.
                outText = readTask.Result
                If p.ExitCode = 0 Then Return True
                ' Any nonzero code is reported by number; the script's exit statements define each
                ' meaning.
                LastError = "헬퍼 종료코드 " & p.ExitCode
                Return False
                End Using
            Catch ex As Exception
                LastError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' '제목'을 찾아 그 문단 끝에 새 문단을 만들고 조각을 넣는다.
        ''' </summary>
        Public Shared Function 찾아넣기_PS헬퍼(제목 As String, 조각파일 As String) As Boolean
            Dim txt As String = ""
            ' The script jumps to the document start, finds the heading with RepeatFind
            ' (IgnoreMessage 1), moves to that paragraph's end and breaks a new paragraph, then
            ' inserts there; it exits 3 if the heading is not found.
            Return 헬퍼실행("findins", 조각파일, 제목, txt)
        End Function

        ''' <summary>
        ''' 찾아서 치환.
        ''' '제목'을 찾아 그 아래 첫 표를 잡고, 표를 지운 자리에 조각을 넣는다.
        ''' </summary>
        Public Shared Function 찾아바꾸기_PS헬퍼(제목 As String, 조각파일 As String) As Boolean
            Dim txt As String = ""
            ' The script finds the heading, then walks controls from HeadCtrl, at most 500 of
            ' them, taking the first table anchored in the main text (List 0) within the eight
            ' paragraphs after the heading. With the heading at paragraph 12, a table at 15
            ' qualifies and one at 21 does not. It selects the table, deletes it, and inserts the
            ' fragment in its place.
            Return 헬퍼실행("findrep", 조각파일, 제목, txt)
        End Function

        ''' <summary>
        ''' 누름틀 없이 표 칸들에 직접 입력.
        ''' '제목'을 찾아 그 아래 첫 표에서 칸 번호 순서대로 오른쪽 칸으로 옮겨 가며 첫 문단 글자를 바꾼다.
        ''' 지시: (칸 번호, 입력할 글자) 목록. 칸 번호 순으로 정렬해 넘긴다.
        ''' </summary>
        Public Shared Function 표채우기_PS헬퍼(제목 As String, 지시들 As List(Of Tuple(Of Integer, String))) As Boolean
            LastError = ""
            Try
                ' An empty or Nothing list fails before any file is written or PowerShell is
                ' started.
                If 지시들 Is Nothing OrElse 지시들.Count = 0 Then
                    LastError = "채울 칸 없음"
                    Return False
                End If
                Dim baseDir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp")
                Directory.CreateDirectory(baseDir)
                Dim cellsFile As String = System.IO.Path.Combine(baseDir, "hwpins_cells.txt")
                ' Each instruction becomes a "number|text" line sorted by number, because the
                ' script only moves rightward. Example: (3,"A") and (1,"B") become 1|B then 3|A;
                ' starting at cell 0, the script steps right once to write B, then twice more to
                ' write A. Only the first '|' splits, so text may contain '|'. A repeated number
                ' rewrites the same cell, and a line with no '|' or a '|' at index 0 is skipped.
                File.WriteAllLines(cellsFile, 지시들.OrderBy(Function(t) t.Item1).Select(Function(t) t.Item1 & "|" & t.Item2), New System.Text.UTF8Encoding(True))
                Dim txt As String = ""
                ' The script locates the table with the same heading-and-anchor search as findrep
                ' and enters its first cell. For each line, it selects from paragraph start to
                ' paragraph end, deletes that text, and types the value with InsertText.
                Return 헬퍼실행("fillcells", cellsFile, 제목, txt)
            Catch ex As Exception
                LastError = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
