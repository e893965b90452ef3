' Stand-in for the homepage's draft host (haksa_draft.php, 002's HaksaDraftUrl) that HaksaForm's "홈페이지에서 짜기"
' (WebDraft가져오기) reads. act=save takes a posted draft {"year", "dates": {sieop, iphak, svac, sopen, sem2, wvac,
' wopen, jol, jong as yyyy-MM-dd}, "jaedays": [yyyy-MM-dd, ...]} and answers {"ok":true, "code":"<six characters>"};
' act=load&code= answers that draft with "ok":true, or {"ok":false, "msg":...}. A draft is an edu_doc row of kind
' haksadraft whose k is its code.
Imports System.Security.Cryptography
Imports System.Text.Json.Nodes

Module HaksaDraft
    Public Sub Handle(ctx As HttpListenerContext)
        Dim q = ctx.Request.QueryString
        Dim res As JsonObject
        Using cn = OpenDb()
            Select Case q("act")
                Case "save"
                    Dim req = JsonNode.Parse(Encoding.UTF8.GetString(ReadBody(ctx))).AsObject()
                    Dim code As String
                    Do
                        code = RandomNumberGenerator.GetString("ABCDEFGHJKLMNPQRSTUVWXYZ23456789", 6)
                    Loop While Rows(cn, "haksadraft", True, k:=code).Count > 0
                    Insert(cn, "haksadraft", code, 0, New JsonObject From {
                        {"year", S(req, "year")}, {"dates", req("dates")?.DeepClone()}, {"jaedays", req("jaedays")?.DeepClone()}})
                    res = Ok("code", code)
                Case "load"
                    Dim r = Rows(cn, "haksadraft", True, k:=If(q("code"), "")).LastOrDefault()
                    If r Is Nothing Then
                        res = Fail("번호 " & q("code") & "의 일정이 없습니다.")
                    Else
                        res = r.Data
                        res("ok") = True
                    End If
                Case Else
                    Reply(ctx, 404, "unknown act")
                    Return
            End Select
        End Using
        Reply(ctx, 200, res.ToJsonString(Opts), "application/json; charset=utf-8")
    End Sub
End Module
