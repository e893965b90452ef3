' Class_YeApi (my sentences on the web API) and the SMS report of Form_Exception through Class_Sms.
<Collection("app")>
Public Class ServiceTests

    <Fact>
    Public Sub YeApi_SavedRows_AreCountedListedAndDeleted()
        ' The run suffix keeps these rows apart from all other data. The Finally block deletes
        ' them even when an assertion fails.
        Dim mail = "api" & Session.Run & "@test.example"
        Dim ye As New Class_YeApi()
        Try
            For i = 0 To 1
                ' Execute sends raw SQL through the API and returns True when it succeeds. The
                ' sentence contains a doubled quote, so reading it back as "it's" shows the quote
                ' survived the round trip.
                Assert.True(ye.Execute("Insert into tb_ye (fmail, fyear, fsido, fschool, fhak, fhak2, fhaki, fsun, fsub, fsub2, fsub3, fyoung, fdan, fye, fye2, fshare, lastdate ) Values " &
                    "('" & mail & "', '2026', '경기', '투게더', '3학년', 'M', '1학기', " & i & ", '국어', '선별', '교과', '듣기', '1단원', 'it''s " & i & "', '', '0', '2026-03-02')"))
            Next
            Dim where = " From tb_ye Where fmail = '" & mail & "' And fyear = '2026' And fhaki = '1학기' And fhak2 <> 'D' And fsub = '국어' And fsub2 = '선별'"
            Assert.Equal(2, ye.ExecuteCount("Select Count(fsun)" & where))
            ' ExecuteRead runs the query, ReadNext advances one row at a time, and Read(4) gives
            ' the fifth selected column, fye. Ordering by fsun yields row 0 before row 1.
            Assert.True(ye.ExecuteRead("Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate" & where & " order by fsun"))
            Dim rows As New List(Of String)
            Do While ye.ReadNext() : rows.Add(ye.Read(4)) : Loop
            Assert.Equal({"it's 0", "it's 1"}, rows)
            Assert.True(ye.Execute("Delete" & where))
            Assert.Equal(0, ye.ExecuteCount("Select Count(fsun)" & where))
        Finally
            Db.Exec("delete from tb_ye where fmail = @p0", mail)
        End Try
    End Sub

    <Fact>
    Public Sub YeApi_CountAndDeleteById_KeepTheSentenceCondition()
        Dim mail = "api" & Session.Run & "@test.example"
        Dim ye As New Class_YeApi()
        Try
            ' The row is inserted directly into the database. Counting and deleting with a
            ' different fye must match nothing, and the row is only deleted once both the sentence
            ' and the id match.
            Db.Exec("insert into tb_ye set fmail = @p0, fye = 'kept sentence', fshare = '1'", mail)
            Dim id = Db.Scalar("select id from tb_ye where fmail = @p0", mail)
            Assert.Equal(0, ye.ExecuteCount("Select Count(id) From tb_ye Where fye = 'other sentence' And id = " & id))
            Assert.Equal(1, ye.ExecuteCount("Select Count(id) From tb_ye Where fye = 'kept sentence' And id = " & id))
            Assert.True(ye.Execute("Delete From tb_ye Where fye = 'other sentence' And id = " & id))
            Assert.Equal("1", Db.Scalar("select count(*) from tb_ye where id = @p0", id))
            Assert.True(ye.Execute("Delete From tb_ye Where fye = 'kept sentence' And id = " & id))
            Assert.Equal("0", Db.Scalar("select count(*) from tb_ye where id = @p0", id))
        Finally
            Db.Exec("delete from tb_ye where fmail = @p0", mail)
        End Try
    End Sub

    <Fact>
    Public Sub YeApi_WithAWrongKey_ReadsNothing()
        ' ApiKey is shared static state, so the Finally block restores it for the other tests.
        ' With a wrong key, ExecuteRead returns False and LastError is not empty.
        Dim key = Class_YeApi.ApiKey
        Try
            Class_YeApi.ApiKey = "wrong"
            Dim ye As New Class_YeApi()
            Assert.False(ye.ExecuteRead("Select id From tb_ye Where fmail = 'x'"))
            Assert.NotEqual("", Class_YeApi.LastError)
        Finally
            Class_YeApi.ApiKey = key
        End Try
    End Sub

    <Fact>
    Public Sub ExceptionWindow_CloseButton_SendsTheReportBySms()
        Dim f As New Form_Exception()
        ' Reading Handle creates the window without showing it, so its controls can be filled.
        ' Clicking the close picture box must log an SMS whose text has the prefix, the phone
        ' number and the report, with result "00".
        Dim h = f.Handle
        Find(Of TextBox)(f, "TextBox1").Text = "010-" & Session.Run
        Find(Of RichTextBox)(f, "RichTextBox").Text = "System.Exception: test report"
        Try
            Click(Find(Of PictureBox)(f, "PictureBox_Close"))
            Assert.Equal("00", Db.Scalar("select result from sms_log where msg like @p0", "알리미_010-" & Session.Run & "%System.Exception: test report"))
        Finally
            Db.Exec("delete from sms_log where msg like @p0", "%" & Session.Run & "%")
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Sms_ResultCodes_AreReported()
        Dim results As New List(Of String)
        Dim sms As New Class_Sms()
        ' xResult reports each send's result text. The first send with the default settings
        ' succeeds; after ServerPortSms is set to "1" the second send fails, so both results
        ' appear in that order.
        AddHandler sms.xResult, Sub(r) results.Add(r)
        Try
            sms.SendSocket("", "", "sms " & Session.Run, " ", "title")
            sms.ServerPortSms = "1"
            sms.SendSocket("", "", "sms " & Session.Run, " ", "title")
            Assert.Equal({"발송성공", "발송 실패"}, results)
        Finally
            Db.Exec("delete from sms_log where msg like @p0", "%" & Session.Run & "%")
        End Try
    End Sub
End Class
