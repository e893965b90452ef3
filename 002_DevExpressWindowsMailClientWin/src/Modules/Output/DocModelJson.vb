' Converts a document model of page setup, paragraphs and tables into a fill-in JSON template, and
' builds a new document from such a template plus a source document. Export writes every
' paragraph, but each table structure only once, keyed by 얼개키, with its header rows and at most
' two body rows. Import takes page settings from the source and lets the JSON override them. It
' groups the source tables by the same 얼개키, and for each table slot in the template it builds one
' table per matching source table: headers and column ratios come from the template, body rows
' from the source. Both directions must compute identical keys for slots to match, and both return
' an empty result on any exception.
Imports System.Globalization
Imports System.Text
Imports System.Text.Json

Namespace Modules.Output
''' <summary>
''' 문서 모델(Hwpx문서)을 칸채우기 JSON 틀로 내보내고, 그 틀을 읽어 문서를 다시 만듭니다.
''' Hwpx문서·Hwpx문단·Hwpx표 만을 다룹니다.
''' </summary>
Public NotInheritable Class DocModelJson

    ''' <summary>내보낼 때 표마다 적는 본문 줄 수.</summary>
    Private Const 본보기줄 As Integer = 2

    ''' <summary>
    ''' The private constructor blocks instantiation; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>문서를 칸채우기 JSON 으로 내보냅니다.</summary>
    Public Shared Function 내보내기(문서 As Hwpx문서, 이름 As String) As String
        ' A null document or one with no blocks gives the same empty string as a failure inside
        ' the Try, so callers cannot tell the two apart.
        If 문서 Is Nothing OrElse 문서.블록들 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""

        Try
            Dim sb As New StringBuilder(4096)
            sb.Append("{"c)
            ' A null name is written as an empty JSON string.
            sb.Append(J("이름")).Append(":"c).Append(J(If(이름, "")))

            sb.Append(",""용지"":{")
            sb.Append(J("가로")).Append(":"c).Append(If(문서.용지가로, "true", "false"))
            sb.Append(","c).Append(J("폭")).Append(":"c).Append(문서.용지폭)
            sb.Append(","c).Append(J("높이")).Append(":"c).Append(문서.용지높이)
            sb.Append(","c).Append(J("여백왼")).Append(":"c).Append(문서.여백왼)
            sb.Append(","c).Append(J("여백오른")).Append(":"c).Append(문서.여백오른)
            sb.Append(","c).Append(J("여백위")).Append(":"c).Append(문서.여백위)
            sb.Append(","c).Append(J("여백아래")).Append(":"c).Append(문서.여백아래)
            sb.Append("}"c)

            sb.Append(",""블록들"":[")
            ' Tables whose structure key was already written are skipped entirely, so the template
            ' holds one slot per distinct structure.
            Dim 적은얼개 As New HashSet(Of String)(StringComparer.Ordinal)
            ' Commas are decided by this flag rather than the loop index, because skipped tables
            ' must not leave stray separators.
            Dim 첫번째 As Boolean = True
            For Each b In 문서.블록들
                ' Blocks that are neither paragraphs nor tables are left out of the template.
                If TypeOf b Is Hwpx문단 Then
                    If Not 첫번째 Then sb.Append(","c)
                    첫번째 = False
                    문단쓰기(sb, DirectCast(b, Hwpx문단))
                ElseIf TypeOf b Is Hwpx표 Then
                    Dim 표 = DirectCast(b, Hwpx표)
                    Dim 키 As String = 얼개키(표)
                    If 적은얼개.Contains(키) Then Continue For
                    적은얼개.Add(키)
                    If Not 첫번째 Then sb.Append(","c)
                    첫번째 = False
                    표쓰기(sb, 표, 키)
                End If
            Next
            sb.Append("]}")
            Return sb.ToString()
        Catch ex As Exception
            ' Any exception discards the partial output.
            Return ""
        End Try
    End Function

    ' ──────────────────────── 내보내기 (문서→JSON) ────────────────────────

    Private Shared Sub 문단쓰기(sb As StringBuilder, p As Hwpx문단)
        sb.Append("{""종류"":""문단""")
        sb.Append(","c).Append(J("글")).Append(":"c).Append(J(If(p.Text, "")))
        ' The size goes through 수, so a whole number such as 12 is written without a decimal part.
        sb.Append(","c).Append(J("크기")).Append(":"c).Append(수(p.SizePt))
        If p.Bold Then sb.Append(",""굵게"":true")
        If p.Underline Then sb.Append(",""밑줄"":true")
        ' Black is omitted; on import a missing colour falls back to "#000000", so the round trip
        ' keeps it.
        If Not String.IsNullOrEmpty(p.Color) AndAlso p.Color <> "#000000" Then
            sb.Append(","c).Append(J("색")).Append(":"c).Append(J(p.Color))
        End If
        ' A null alignment is written as LEFT; on import only an empty or unknown alignment would
        ' become CENTER.
        sb.Append(","c).Append(J("정렬")).Append(":"c).Append(J(If(p.Align, "LEFT")))
        If p.PageBreak Then sb.Append(",""쪽나눔"":true")
        sb.Append("}"c)
    End Sub

    Private Shared Sub 표쓰기(sb As StringBuilder, t As Hwpx표, key As String)
        sb.Append("{""종류"":""표""")
        ' The structure key is stored as 자료자리, so import can find the source tables that share
        ' this structure.
        sb.Append(","c).Append(J("자료자리")).Append(":"c).Append(J(key))
        If Not String.IsNullOrEmpty(t.바깥테두리색) Then
            sb.Append(","c).Append(J("테두리")).Append(":"c).Append(J(t.바깥테두리색))
        End If
        ' 열폭비: 전체 1000 기준 비율
        sb.Append(",""열폭비"":[")
        ' Null column widths give an empty ratio array.
        Dim 열 = If(t.열폭, New Integer() {})
        ' The Max(1, …) guard avoids dividing by zero when there are no widths or they all sum to
        ' zero.
        Dim 총폭 As Integer = Math.Max(1, 열.Sum())
        For c As Integer = 0 To 열.Length - 1
            If c > 0 Then sb.Append(","c)
            ' Widths are written as parts of 1000; for example widths 3000 and 1000 (sum 4000) are
            ' written as 750 and 250.
            sb.Append(수(CSng(Math.Round(열(c) * 1000.0 / 총폭))))
        Next
        sb.Append("]")

        sb.Append(",""줄들"":[")
        Dim 본수 As Integer = 0
        Dim 몸줄수 As Integer = 0
        For r As Integer = 0 To t.줄들.Count - 1
            Dim 줄 As Hwpx표줄 = t.줄들(r)
            ' Header rows are always written, while body rows are counted. The loop stops at the
            ' third body row, so any header rows after it are dropped too; rows header, body,
            ' body, body, header write only the first three.
            If Not 줄.머리행 Then
                몸줄수 += 1
                If 몸줄수 > 본보기줄 Then Exit For
            End If
            If 본수 > 0 Then sb.Append(","c)
            본수 += 1
            줄쓰기(sb, 줄)
        Next
        sb.Append("]}")
    End Sub

    Private Shared Sub 줄쓰기(sb As StringBuilder, r As Hwpx표줄)
        sb.Append("{"c)
        sb.Append(J("높이")).Append(":"c).Append(r.높이)
        If r.머리행 Then sb.Append(",""머리행"":true")
        sb.Append(",""칸들"":[")
        For c As Integer = 0 To r.칸들.Count - 1
            If c > 0 Then sb.Append(","c)
            칸쓰기(sb, r.칸들(c))
        Next
        sb.Append("]}")
    End Sub

    Private Shared Sub 칸쓰기(sb As StringBuilder, c As Hwpx표칸)
        sb.Append("{"c)
        ' A null alignment is written as CENTER, which is also the import default.
        sb.Append(J("정렬")).Append(":"c).Append(J(If(c.가로정렬, "CENTER")))
        If Not String.IsNullOrEmpty(c.배경) Then sb.Append(","c).Append(J("배경")).Append(":"c).Append(J(c.배경))
        If Not String.IsNullOrEmpty(c.테두리색) Then sb.Append(","c).Append(J("테두리")).Append(":"c).Append(J(c.테두리색))
        ' Spans are written only when above 1; import reads a missing span as 1.
        If c.ColSpan > 1 Then sb.Append(",""가로합침"":").Append(c.ColSpan)
        If c.RowSpan > 1 Then sb.Append(",""세로합침"":").Append(c.RowSpan)
        If c.테두리없음 Then sb.Append(",""테두리없음"":true")
        If Not String.IsNullOrEmpty(c.굵은변) Then
            sb.Append(","c).Append(J("굵은변")).Append(":"c).Append(J(c.굵은변))
        End If
        sb.Append(",""글"":[")
        For i As Integer = 0 To c.줄들.Count - 1
            Dim cj As Hwpx칸줄 = c.줄들(i)
            If i > 0 Then sb.Append(","c)
            sb.Append("{"c)
            sb.Append(J("글")).Append(":"c).Append(J(If(cj.Text, "")))
            sb.Append(","c).Append(J("크기")).Append(":"c).Append(수(cj.SizePt))
            If cj.Bold Then sb.Append(",""굵게"":true")
            If cj.Underline Then sb.Append(",""밑줄"":true")
            If Not String.IsNullOrEmpty(cj.Color) AndAlso cj.Color <> "#000000" Then
                sb.Append(","c).Append(J("색")).Append(":"c).Append(J(cj.Color))
            End If
            sb.Append("}"c)
        Next
        sb.Append("]}")
    End Sub

    ''' <summary>표의 얼개를 한눈에 가늠하는 키.</summary>
    Public Shared Function 얼개키(t As Hwpx표) As String
        ' Null or row-less tables all share the key "표".
        If t Is Nothing OrElse t.줄들.Count = 0 Then Return "표"
        Dim 머리 As List(Of Hwpx표줄) = t.줄들.Where(Function(r) r.머리행).ToList()
        ' A table with no flagged header rows uses its first row for the key.
        If 머리.Count = 0 Then 머리.Add(t.줄들(0))
        Dim sb As New StringBuilder()
        ' The key is the column count, then each header cell's text followed by "¦", then "‖"
        ' after each row; 3 columns with header cells "A","B","" give "3|A¦B¦¦‖".
        sb.Append(If(t.열폭 Is Nothing, 0, t.열폭.Length)).Append("|"c)
        For Each r In 머리
            For Each c In r.칸들
                ' A cell's lines are joined with no separator, so one line "AB" and two lines
                ' "A","B" yield the same key.
                sb.Append(String.Join("", c.줄들.Select(Function(ch) If(ch.Text, "")))).Append("¦"c)
            Next
            sb.Append("‖"c)
        Next
        Return sb.ToString()
    End Function

    ' ──────────────────────── 읽어들이기 (JSON→문서) ────────────────────────

    ''' <summary>JSON 틀을 읽어 원본 문서의 표 자료를 틀의 모양대로 옮긴 새 문서를 만듭니다.</summary>
    Public Shared Function 읽기(modelJson As String, 원본 As Hwpx문서) As Hwpx문서
        If String.IsNullOrEmpty(modelJson) Then Return Nothing

        Try
            Using 문서 = JsonDocument.Parse(modelJson)
                Dim root = 문서.RootElement
                Dim 블록배열 As JsonElement = Nothing
                ' A missing or non-array 블록들 makes the whole template unusable.
                If Not root.TryGetProperty("블록들", 블록배열) OrElse 블록배열.ValueKind <> JsonValueKind.Array Then
                    Return Nothing
                End If

                ' Page settings are copied from the source first, so any field absent from the
                ' JSON 용지 object keeps the source value.
                Dim 바탕 As New Hwpx문서()
                If 원본 IsNot Nothing Then
                    바탕.용지가로 = 원본.용지가로
                    바탕.용지폭 = 원본.용지폭
                    바탕.용지높이 = 원본.용지높이
                    바탕.여백왼 = 원본.여백왼
                    바탕.여백오른 = 원본.여백오른
                    바탕.여백위 = 원본.여백위
                    바탕.여백아래 = 원본.여백아래
                End If
                Dim 용지 As JsonElement = Nothing
                ' N returns a Double and CInt rounds it to the nearest integer.
                If root.TryGetProperty("용지", 용지) AndAlso 용지.ValueKind = JsonValueKind.Object Then
                    바탕.용지가로 = 참(용지, "가로", 바탕.용지가로)
                    바탕.용지폭 = CInt(N(용지, "폭", 바탕.용지폭))
                    바탕.용지높이 = CInt(N(용지, "높이", 바탕.용지높이))
                    바탕.여백왼 = CInt(N(용지, "여백왼", 바탕.여백왼))
                    바탕.여백오른 = CInt(N(용지, "여백오른", 바탕.여백오른))
                    바탕.여백위 = CInt(N(용지, "여백위", 바탕.여백위))
                    바탕.여백아래 = CInt(N(용지, "여백아래", 바탕.여백아래))
                End If

                ' Source tables are grouped by structure key, and 순서 records each key's first-seen
                ' order for positional fallback.
                Dim 얼개별 As New Dictionary(Of String, List(Of Hwpx표))(StringComparer.Ordinal)
                Dim 순서 As New List(Of String)()
                If 원본 IsNot Nothing Then
                    For Each b In 원본.블록들
                        If Not TypeOf b Is Hwpx표 Then Continue For
                        Dim t = DirectCast(b, Hwpx표)
                        Dim 키 As String = 얼개키(t)
                        If Not 얼개별.ContainsKey(키) Then
                            얼개별(키) = New List(Of Hwpx표)()
                            순서.Add(키)
                        End If
                        얼개별(키).Add(t)
                    Next
                End If

                ' 틀표 keeps the first template block for each slot, and 문단들 holds paragraphs and
                ' slot-key strings in template order.
                Dim 틀표 As New Dictionary(Of String, JsonElement)(StringComparer.Ordinal)
                Dim 문단들 As New List(Of Object)()
                Dim 표순번 As Integer = 0
                For Each 블록 In 블록배열.EnumerateArray()
                    ' Blocks with any other 종류 value are ignored.
                    Select Case 문자(블록, "종류")
                        Case "문단"
                            문단들.Add(New Hwpx문단() With {
                                .Text = 문자(블록, "글"),
                                .SizePt = CSng(N(블록, "크기", 10)),
                                .Bold = 참(블록, "굵게", False),
                                .Underline = 참(블록, "밑줄", False),
                                .Color = 색(문자(블록, "색"), "#000000"),
                                .Align = 정렬(문자(블록, "정렬")),
                                .PageBreak = 참(블록, "쪽나눔", False)})
                        Case "표"
                            Dim 자료자리 As String = 문자(블록, "자료자리")
                            ' When the slot key is empty or unknown to the source, the source key
                            ' at the same table position is used instead. Past the end of 순서, an
                            ' empty key becomes "표#" plus the position, while a non-empty unknown
                            ' key stays as written.
                            If String.IsNullOrEmpty(자료자리) OrElse Not 얼개별.ContainsKey(자료자리) Then
                                If 표순번 < 순서.Count Then 자료자리 = 순서(표순번) Else If String.IsNullOrEmpty(자료자리) Then 자료자리 = "표#" & 표순번
                            End If
                            표순번 += 1
                            ' If several template blocks resolve to the same slot, the first one
                            ' is the template used.
                            If Not 틀표.ContainsKey(자료자리) Then 틀표(자료자리) = 블록
                            문단들.Add(자료자리)
                    End Select
                Next

                ' Each slot is built once, at the position of its first reference; later
                ' references to it add nothing.
                Dim 지음 As New HashSet(Of String)(StringComparer.Ordinal)
                For Each 블록모양 In 문단들
                    If TypeOf 블록모양 Is Hwpx문단 Then
                        바탕.블록들.Add(DirectCast(블록모양, Hwpx문단))
                        Continue For
                    End If
                    Dim 키 As String = CStr(블록모양)
                    If 지음.Contains(키) Then Continue For
                    지음.Add(키)
                    Dim 틀블록 As JsonElement = 틀표(키)
                    If 얼개별.ContainsKey(키) Then
                        ' Every source table with this key is rebuilt here, so all of them appear
                        ' together where the slot first occurs.
                        For Each 원래표 In 얼개별(키)
                            Dim 만든표 = 표만들기(틀블록, 원래표)
                            If 만든표 IsNot Nothing Then 바탕.블록들.Add(만든표)
                        Next
                    Else
                        ' A slot with no matching source tables is built from the template rows
                        ' alone.
                        Dim 만든표 = 표만들기(틀블록, Nothing)
                        If 만든표 IsNot Nothing Then 바탕.블록들.Add(만든표)
                    End If
                Next
                ' An empty result is reported as Nothing rather than as an empty document.
                Return If(바탕.블록들.Count > 0, 바탕, Nothing)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The outer border colour comes from the template if valid, otherwise from the source,
    ''' otherwise black; the field name comes only from the source.
    ''' </summary>
    Private Shared Function 표만들기(b As JsonElement, 원 As Hwpx표) As Hwpx표
        Dim t As New Hwpx표() With {
            .바깥테두리색 = 색(문자(b, "테두리"), If(원 IsNot Nothing, 원.바깥테두리색, "#000000")),
            .필드이름 = If(원 IsNot Nothing, 원.필드이름, "")}
        Dim 열 As JsonElement = Nothing
        Dim 비율 As New List(Of Double)()
        If b.TryGetProperty("열폭비", 열) AndAlso 열.ValueKind = JsonValueKind.Array Then
            For Each p In 열.EnumerateArray()
                ' Non-numeric or non-positive ratio entries are dropped, which also reduces the
                ' column count.
                If p.ValueKind = JsonValueKind.Number AndAlso p.GetDouble() > 0 Then 비율.Add(p.GetDouble())
            Next
        End If
        Dim 총폭 As Integer = 42520
        ' Without source widths the fixed default total of 42520 is used; otherwise the new
        ' columns share the source's total width.
        If 원 IsNot Nothing AndAlso 원.열폭 IsNot Nothing AndAlso 원.열폭.Length > 0 Then 총폭 = 원.열폭.Sum()
        If 비율.Count = 0 Then
            ' With no usable ratios, the source widths are reused unchanged; with no source widths
            ' either, no table can be built.
            If 원 Is Nothing OrElse 원.열폭 Is Nothing Then Return Nothing
            t.열폭 = 원.열폭
        Else
            ' Each width is its share of the total truncated by CInt, and the last column absorbs
            ' the remainder; ratios 1,1,1 over 42520 give 14173, 14173, 14174.
            Dim 합 As Double = 비율.Sum()
            Dim 열폭 = New Integer(비율.Count - 1) {}, 다 As Integer = 0
            For c As Integer = 0 To 비율.Count - 1
                열폭(c) = CInt(총폭 * 비율(c) / 합)
                다 += 열폭(c)
            Next
            열폭(비율.Count - 1) += 총폭 - 다
            t.열폭 = 열폭
        End If

        Dim 총열수 As Integer = t.열폭.Length
        Dim b줄 As JsonElement = Nothing
        Dim 만든줄수 As Integer = 0
        Dim 머리수 As Integer = If(원 IsNot Nothing, 원.줄들.Where(Function(r) r.머리행).Count(), 0)
        If b.TryGetProperty("줄들", b줄) AndAlso b줄.ValueKind = JsonValueKind.Array Then
            ' If any template row is flagged as a header, exactly the flagged rows are used.
            ' Otherwise the first 머리수 template rows are used, and 머리수 is zero when there is no
            ' source.
            Dim 머리표지 As Boolean = b줄.EnumerateArray().Any(Function(r) 참(r, "머리행", False))
            Dim idx As Integer = 0
            For Each r In b줄.EnumerateArray()
                Dim 채움 As Boolean = If(머리표지, 참(r, "머리행", False), idx < 머리수)
                idx += 1
                If Not 채움 Then Continue For
                Dim 줄 = 줄만들기(r)
                If 줄 IsNot Nothing Then
                    줄.머리행 = True
                    t.줄들.Add(줄)
                    만든줄수 += 1
                End If
            Next
        End If

        If 원 Is Nothing Then
            ' When 줄들 was missing, b줄 keeps its default value whose ValueKind is Undefined, so
            ' this loop is skipped.
            If b줄.ValueKind = JsonValueKind.Array Then
                For Each r In b줄.EnumerateArray()
                    If 참(r, "머리행", False) Then Continue For
                    Dim 줄 = 줄만들기(r)
                    If 줄 IsNot Nothing Then t.줄들.Add(줄)
                Next
            End If
            Return If(t.줄들.Count > 0, t, Nothing)
        End If

        ' If the template supplied no header rows, the source's header row objects are reused as
        ' they are.
        If 만든줄수 = 0 Then
            For Each r In 원.줄들
                If r.머리행 Then t.줄들.Add(r)
            Next
        End If
        Dim 원열수 As Integer = If(원.열폭 Is Nothing, 총열수, 원.열폭.Length)
        Dim 자리옮김 As Boolean = (원열수 <> 총열수)
        For Each r In 원.줄들
            If r.머리행 Then Continue For
            ' Body rows always come from the source. When the column count changed, each row's
            ' width is shifted by the difference, with a floor of 1; for example a 4-wide row
            ' becomes 3 wide when the columns go from 4 to 3. Unchanged rows are added as the same
            ' objects.
            t.줄들.Add(If(자리옮김, 줄맞춤(r, Math.Max(1, 줄폭(r) + (총열수 - 원열수))), r))
        Next
        Return If(t.줄들.Count > 0, t, Nothing)
    End Function

    Private Shared Function 줄폭(r As Hwpx표줄) As Integer
        ' A ColSpan below 1 counts as one column.
        Return r.칸들.Sum(Function(c) Math.Max(1, c.ColSpan))
    End Function

    ''' <summary>
    ''' Trims or pads a row to the target width, and returns the same row when it already fits.
    ''' </summary>
    Private Shared Function 줄맞춤(r As Hwpx표줄, 열수 As Integer) As Hwpx표줄
        Dim 버틴폭 As Integer = 줄폭(r)
        If 버틴폭 = 열수 Then Return r
        Dim 결과 As New Hwpx표줄() With {.높이 = r.높이, .머리행 = r.머리행}
        Dim 버틴열수 As Integer = 0
        For Each c In r.칸들
            Dim cs As Integer = Math.Max(1, c.ColSpan)
            If 버틴열수 >= 열수 Then Exit For
            ' The cell that would cross the target width is copied with a reduced span so the
            ' source cell stays unchanged. With target 3 and spans 2 and 2, the second cell is
            ' copied with span 1.
            If 버틴열수 + cs > 열수 Then
                Dim ck = 칸복사(c)
                ck.ColSpan = 열수 - 버틴열수
                결과.칸들.Add(ck)
                버틴열수 = 열수
                Exit For
            End If
            결과.칸들.Add(c)
            버틴열수 += cs
        Next
        ' Padding adds one-column empty cells with a 10-point blank line, taking their border
        ' colour from the row's last original cell.
        Dim 끝칸 As Hwpx표칸 = If(r.칸들.Count > 0, r.칸들(r.칸들.Count - 1), Nothing)
        While 버틴열수 < 열수
            Dim 빈칸 As New Hwpx표칸()
            If 끝칸 IsNot Nothing Then 빈칸.테두리색 = 끝칸.테두리색
            빈칸.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 10.0F})
            결과.칸들.Add(빈칸)
            버틴열수 += 1
        End While
        Return 결과
    End Function

    ''' <summary>
    ''' Copies the cell and each of its lines into new objects, so changing the copy's span does not
    ''' touch the source row.
    ''' </summary>
    Private Shared Function 칸복사(c As Hwpx표칸) As Hwpx표칸
        Dim ck As New Hwpx표칸() With {
            .배경 = c.배경, .테두리색 = c.테두리색, .테두리없음 = c.테두리없음,
            .ColSpan = c.ColSpan, .RowSpan = c.RowSpan, .가로정렬 = c.가로정렬, .굵은변 = c.굵은변}
        For Each cj In c.줄들
            ck.줄들.Add(New Hwpx칸줄() With {.Text = cj.Text, .SizePt = cj.SizePt, .Bold = cj.Bold, .Underline = cj.Underline, .Color = cj.Color})
        Next
        Return ck
    End Function

    Private Shared Function 줄만들기(r As JsonElement) As Hwpx표줄
        Dim ret As New Hwpx표줄()
        ret.높이 = CInt(N(r, "높이", 0))
        ret.머리행 = 참(r, "머리행", False)
        Dim b칸 As JsonElement = Nothing
        ' A row without a 칸들 array yields Nothing, and callers skip it.
        If Not r.TryGetProperty("칸들", b칸) OrElse b칸.ValueKind <> JsonValueKind.Array Then Return Nothing
        For Each c In b칸.EnumerateArray()
            Dim cj As New Hwpx표칸()
            ' An invalid background becomes empty, and an invalid border becomes black.
            cj.배경 = 색(문자(c, "배경"), "")
            cj.테두리색 = 색(문자(c, "테두리"), "#000000")
            cj.테두리없음 = 참(c, "테두리없음", False)
            cj.가로정렬 = 정렬(문자(c, "정렬"))
            cj.굵은변 = 문자(c, "굵은변")
            ' Spans are clamped to at least 1.
            cj.ColSpan = Math.Max(1, CInt(N(c, "가로합침", 1)))
            cj.RowSpan = Math.Max(1, CInt(N(c, "세로합침", 1)))
            Dim b글 As JsonElement = Nothing
            If c.TryGetProperty("글", b글) AndAlso b글.ValueKind = JsonValueKind.Array Then
                For Each cj2 In b글.EnumerateArray()
                    cj.줄들.Add(New Hwpx칸줄() With {
                        .Text = 문자(cj2, "글"),
                        .SizePt = CSng(N(cj2, "크기", 10)),
                        .Bold = 참(cj2, "굵게", False),
                        .Underline = 참(cj2, "밑줄", False),
                        .Color = 색(문자(cj2, "색"), "#000000")})
                Next
            End If
            ' Every cell is given at least one line, even when 글 is missing or empty.
            If cj.줄들.Count = 0 Then cj.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 10.0F})
            ret.칸들.Add(cj)
        Next
        ' A row whose 칸들 array is empty also yields Nothing.
        Return If(ret.칸들.Count > 0, ret, Nothing)
    End Function

    Private Shared Function J(s As String) As String
        Dim b As New StringBuilder((If(s, "")).Length + 8)
        b.Append(""""c)
        For Each ch As Char In If(s, "")
            Select Case ch
                Case """"c : b.Append("\""")
                Case "\"c : b.Append("\\")
                Case ChrW(10) : b.Append("\n")
                Case ChrW(13) : b.Append("\r")
                Case ChrW(9) : b.Append("\t")
                Case Else
                    If AscW(ch) < 32 Then
                        b.Append("\u").Append(CInt(AscW(ch)).ToString("x4"))
                    Else
                        b.Append(ch)
                    End If
            End Select
        Next
        b.Append(""""c)
        Return b.ToString()
    End Function

    Private Shared Function 수(v As Single) As String
        ' Values within 0.001 of a whole number are written as integers, for example 10.0004 gives
        ' "10"; others keep up to two decimals, so 10.456 gives "10.46", with invariant culture.
        If Math.Abs(v - Math.Round(v)) < 0.001F Then Return CInt(v).ToString(CultureInfo.InvariantCulture)
        Return v.ToString("0.##", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function 문자(e As JsonElement, name As String) As String
        Dim v As JsonElement = Nothing
        ' A missing or non-string property, or a non-object element, gives "".
        If e.ValueKind = JsonValueKind.Object AndAlso e.TryGetProperty(name, v) AndAlso v.ValueKind = JsonValueKind.String Then
            Return If(v.GetString(), "")
        End If
        Return ""
    End Function

    Private Shared Function N(e As JsonElement, name As String, 기본 As Double) As Double
        Dim v As JsonElement = Nothing
        ' Only JSON numbers count; a number written as a string falls back to the default.
        If e.ValueKind = JsonValueKind.Object AndAlso e.TryGetProperty(name, v) AndAlso v.ValueKind = JsonValueKind.Number Then
            Return v.GetDouble()
        End If
        Return 기본
    End Function

    Private Shared Function 참(e As JsonElement, name As String, 기본 As Boolean) As Boolean
        Dim v As JsonElement = Nothing
        ' Only the literals true and false are read; any other value, such as the string "true",
        ' gives the default.
        If e.ValueKind = JsonValueKind.Object AndAlso e.TryGetProperty(name, v) Then
            If v.ValueKind = JsonValueKind.True Then Return True
            If v.ValueKind = JsonValueKind.False Then Return False
        End If
        Return 기본
    End Function

    Private Shared Function 색(s As String, 기본 As String) As String
        Dim t = (If(s, "")).Trim()
        ' Only length and the '#' position are checked: "#rrggbb" and six characters without '#'
        ' are both uppercased, and anything else returns the default.
        If t.Length = 7 AndAlso t(0) = "#"c Then Return t.ToUpperInvariant()
        If t.Length = 6 AndAlso Not t.Contains("#") Then Return "#" & t.ToUpperInvariant()
        Return 기본
    End Function

    Private Shared Function 정렬(s As String) As String
        ' English or Korean words are matched case-insensitively after trimming; anything else,
        ' including an empty string, becomes CENTER.
        Select Case (If(s, "")).Trim().ToUpperInvariant()
            Case "CENTER", "가운데" : Return "CENTER"
            Case "RIGHT", "오른쪽" : Return "RIGHT"
            Case "LEFT", "왼쪽" : Return "LEFT"
            Case Else : Return "CENTER"
        End Select
    End Function

End Class
End Namespace
