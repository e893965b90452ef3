Imports System.Drawing
Imports FarPoint.Win.Spread
Imports Microsoft.Win32

' Form_1Start after logging in: my sentences, the samples, sharing, past years, log out.
<Collection("app")>
Public Class MainFormTests

    ''' <summary>
    ''' Logs the member in with password1 and returns the visible main form, or Nothing if the login
    ''' did not open it.
    ''' </summary>
    Private Shared Function MainForm(id As String) As Form_1Start
        Click(Find(Of Button)(Login(id, "password1"), "Button47"))
        Return Open(Of Form_1Start)()
    End Function

    Private Shared Function Texts(sheet As SheetView, column As Integer) As String()
        ' Collects the non-empty texts of one column over all rows of the sheet, in row order.
        ' Empty cells are dropped, so arrays compare only the entered sentences.
        Return Enumerable.Range(0, sheet.RowCount).Select(Function(r) sheet.Cells(r, column).Text).Where(Function(t) t <> "").ToArray()
    End Function

    <Fact>
    Public Sub Samples_CopiedAndTypedSentences_AreSavedAndListedAgain()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            Dim fpe = Find(Of FpSpread)(f, "FpE"), mine = Find(Of FpSpread)(f, "FpMy").ActiveSheet
            ' Button15 loads the samples. The session added two yemun rows for this class and
            ' subject, and column 3 lists them with the run suffix.
            Click(Find(Of Button)(f, "Button15"))
            Assert.Equal({"sang1" & Session.Run, "sang2" & Session.Run}, Texts(fpe.ActiveSheet, 3))
            ' There is no real mouse, so the double-click handler is invoked by reflection with a
            ' hand-made event for row 0, column 3. It copies that sample into row 0 of my sheet.
            Internal(f, "fpe_CellDoubleClick", fpe, New CellClickEventArgs(Nothing, 0, 3, 0, 0, MouseButtons.Left, False, False))
            mine.Cells(1, 3).Text = "typed" & Session.Run
            Click(Find(Of Button)(f, "Button7"))
            ' After Button7, both rows must be stored with the session's settings: 3rd grade from
            ' LoginID 3-1, first semester, subject 국어, and not shared.
            Assert.Equal("2", Db.Scalar("select count(*) from tb_ye where fmail = @p0 and fhak = '3학년' and fhak2 = 'M' and fhaki = '1학기' and fsub = '국어' and fsub2 = '선별' and fshare = '0'", id))
            ' Clearing both cells and then clicking Label7 reloads my sentences from the server.
            ' The reloaded list therefore proves they were saved, not just kept on screen.
            mine.Cells(0, 3).Text = "" : mine.Cells(1, 3).Text = ""
            Click(Find(Of Label)(f, "Label7"))
            Assert.Equal({"sang1" & Session.Run, "typed" & Session.Run}, Texts(mine, 3))
            ' The sample that was copied is now shown in RoyalBlue on the sample sheet.
            Assert.Equal(Color.RoyalBlue, fpe.ActiveSheet.Cells(0, 3).ForeColor)
        End Sub)
    End Sub

    <Fact>
    Public Sub Save_ThatFailsOnALaterRow_KeepsTheSentencesSavedBefore()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            Dim mine = Find(Of FpSpread)(f, "FpMy").ActiveSheet
            mine.Cells(0, 3).Text = "old"
            Click(Find(Of Button)(f, "Button7"))
            ' The second save changes row 0 and adds a row with a 300-character value in column 1.
            ' Afterwards the table must still hold exactly the one sentence "old" from the first
            ' save.
            mine.Cells(0, 3).Text = "new" : mine.Cells(1, 1).Text = New String("가"c, 300) : mine.Cells(1, 3).Text = "too long an area"
            Click(Find(Of Button)(f, "Button7"))
            Assert.Equal("old", Db.Scalar("select group_concat(fye) from tb_ye where fmail = @p0", id))
        End Sub)
    End Sub

    <Fact>
    Public Sub ShippedSamples_OfTheEditionsSubject_AreListedAndSearched()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            Click(Find(Of Button)(f, "Button15"))
            ' Link k4 switches to the shipped sample set, whose title Label15 shows, and three
            ' sentences are listed. Typing a word into Serch and pressing Button15 again narrows
            ' the list to the one matching sentence.
            Follow(Find(Of LinkLabel)(f, "k4"))
            Assert.Equal("이지에듀샘플예문 3학년 1학기_수학(예시출판)", Find(Of Label)(f, "Label15").Text)
            Assert.Equal(3, Texts(Find(Of FpSpread)(f, "FpE").ActiveSheet, 3).Length)
            Find(Of TextBox)(f, "Serch").Text = "나눗셈"
            Click(Find(Of Button)(f, "Button15"))
            Assert.Equal({"똑같이 나누는 상황을 나눗셈식으로 나타내고 곱셈과의 관계를 설명함."}, Texts(Find(Of FpSpread)(f, "FpE").ActiveSheet, 3))
        End Sub)
    End Sub

    <Fact>
    Public Sub Rows_AreInsertedDeletedAndSorted()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            Dim mine = Find(Of FpSpread)(f, "FpMy").ActiveSheet
            mine.Cells(0, 3).Text = "b" : mine.Cells(1, 3).Text = "a"
            ' Rrow1 is a field of Module_Main set by reflection to mark row 0 as selected.
            ' Button21 then inserts an empty row above it, and Button22 removes that row again.
            MainModule.GetField("Rrow1").SetValue(Nothing, 0)
            Click(Find(Of Button)(f, "Button21"))
            Assert.Equal({"", "b", "a"}, {mine.Cells(0, 3).Text, mine.Cells(1, 3).Text, mine.Cells(2, 3).Text})
            Click(Find(Of Button)(f, "Button22"))
            Assert.Equal({"b", "a"}, {mine.Cells(0, 3).Text, mine.Cells(1, 3).Text})
            ' Choosing this option in ComboBox3 sorts my sheet by sentence text, so "a" comes
            ' before "b".
            Find(Of ComboBox)(f, "ComboBox3").Text = "예문순"
            Assert.Equal({"a", "b"}, Texts(mine, 3))
        End Sub)
    End Sub

    <Fact>
    Public Sub Categories_SwitchTheListAndAreKept()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            ' Each category button or link changes Label7's heading. J11 also stores its group in
            ' the registry value 내예문대분류, and Button1 returns to the subject list.
            Click(Find(Of Button)(f, "Button3"))
            Assert.Equal("나의 선별예문 (자율(자치))", Find(Of Label)(f, "Label7").Text)
            Click(Find(Of Button)(f, "Button5"))
            Assert.Equal("나의 선별예문 (교과(국어))", Find(Of Label)(f, "Label7").Text)
            Follow(Find(Of LinkLabel)(f, "J11"))
            Assert.Equal("나의 선별예문 (학습태도)", Find(Of Label)(f, "Label7").Text)
            Using k = Registry.CurrentUser.OpenSubKey(Session.Key)
                Assert.Equal("행동종합", k.GetValue("내예문대분류"))
            End Using
            Click(Find(Of Button)(f, "Button1"))
            Assert.Equal("나의 선별예문 (국어)", Find(Of Label)(f, "Label7").Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub Sharing_On_SavesSharedRows_ThatTheSharedListShows()
        Try
            WithMember(Sub(id, d)
                Dim f = MainForm(id)
                ' Turning sharing on writes True and a cancel date sixty days ahead in yyyyMMdd
                ' form. A sentence saved afterwards is stored with fhak2 'E' and fshare '1'.
                Click(Find(Of CheckBox)(f, "CheckBox1"))
                Using k = Registry.CurrentUser.OpenSubKey(Session.Key)
                    Assert.Equal("True", k.GetValue("내예문공유여부"))
                    Assert.Equal(Format(Now.AddDays(60), "yyyyMMdd"), k.GetValue("내예문공유취소가능날짜"))
                End Using
                Find(Of FpSpread)(f, "FpMy").ActiveSheet.Cells(0, 3).Text = "shared" & Session.Run
                Click(Find(Of Button)(f, "Button7"))
                Assert.Equal("1", Db.Scalar("select count(*) from tb_ye where fmail = @p0 and fhak2 = 'E' and fshare = '1'", id))
                ' S10 is a Friend member read through Internal and then clicked. It opens the
                ' shared list, which must contain the sentence just saved.
                Click(Internal(f, "S10"))
                Assert.Contains("shared" & Session.Run, Texts(Find(Of FpSpread)(f, "FpE").ActiveSheet, 3))
            End Sub)
        Finally
            ' Sharing is set back off in the registry even on failure, so later tests start with
            ' it off.
            Using k = Registry.CurrentUser.CreateSubKey(Session.Key)
                k.SetValue("내예문공유여부", "False")
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub Sharing_Box_ShowsADeclinedAnswer_AndTurnsOffOnceTheCancelDateHasPassed()
        Try
            WithMember(Sub(id, d)
                Using k = Registry.CurrentUser.CreateSubKey(Session.Key)
                    k.SetValue("내예문공유여부", "True")
                    ' Sharing is preset on with a cancel date of yesterday, so the box loads
                    ' checked and enabled. One click turns it off and writes False.
                    k.SetValue("내예문공유취소가능날짜", Format(Now.AddDays(-1), "yyyyMMdd"))
                End Using
                Dim box = Find(Of CheckBox)(MainForm(id), "CheckBox1")
                Assert.True(box.Checked)
                Assert.True(box.Enabled)
                Click(box)
                Assert.False(box.Checked)
                Using k = Registry.CurrentUser.OpenSubKey(Session.Key)
                    Assert.Equal("False", k.GetValue("내예문공유여부"))
                End Using
                ' With Answer set to False, the next dialog is declined, and the box stays
                ' unchecked after the second click.
                d.Answer = False
                Click(box)
                Assert.False(box.Checked)
            End Sub)
        Finally
            Using k = Registry.CurrentUser.CreateSubKey(Session.Key)
                k.SetValue("내예문공유여부", "False")
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub SharedList_WithoutConsent_StaysClosed()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            ' Declining the consent question before the shared list leaves Label15 on the sample
            ' set and sharing off in the registry.
            d.Answer = False
            Click(Internal(f, "S10"))
            Assert.StartsWith("공유예문을 다운 받으면 내 예문도", d.Last)
            Assert.StartsWith("이지에듀샘플예문", Find(Of Label)(f, "Label15").Text)
            Using k = Registry.CurrentUser.OpenSubKey(Session.Key)
                Assert.Equal("False", k.GetValue("내예문공유여부"))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub PastYear_ListsMySentencesOfThatYear()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            ' Button6 shows Panel8 with the past years. The first four characters of B_12's text
            ' are a year, and the row is inserted for that year so that clicking B_12 lists only
            ' it.
            Click(Find(Of Button)(f, "Button6"))
            Assert.True(Find(Of Panel)(f, "Panel8").Visible)
            Dim past = Find(Of Button)(f, "B_12")
            Db.Exec("insert into tb_ye set fmail = @p0, fyear = @p1, fhak = '2학년', fhaki = '1학기', fsub = '국어', fsub2 = '선별', fye = @p2", id, Mid(past.Text, 1, 4), "past" & Session.Run)
            Click(past)
            Assert.Equal({"past" & Session.Run}, Texts(Find(Of FpSpread)(f, "FpE").ActiveSheet, 3))
            Assert.StartsWith(Mid(past.Text, 1, 4) & "학년도 2학년", Find(Of Label)(f, "Label15").Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub LogOut_ClosesTheMainFormAndShowsTheLogin()
        WithMember(Sub(id, d)
            Dim f = MainForm(id)
            ' Clicking Label6 logs out: the main form is disposed and a login form is visible
            ' again.
            Click(Find(Of Label)(f, "Label6"))
            Assert.True(f.IsDisposed)
            Assert.NotNull(Open(Of Form_Login)())
        End Sub)
    End Sub
End Class
