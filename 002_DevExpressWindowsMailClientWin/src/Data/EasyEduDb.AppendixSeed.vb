Imports System.Data.SQLite
Imports System.IO

Namespace Data

    Partial Public Class EasyEduDb

        ''' <summary>
        ''' Stores saved forms in a local SQLite table 양식함 and keeps the grade-dependent weekly
        ''' appendix rows in 주간부록 in line with built-in content sets; it also declares delegate
        ''' signatures that carry grade, class or subject values. Each public 양식함 method opens its
        ''' own connection through GetConnection and calls Ensure양식함 before its query, so the table
        ''' and its 서버번호 column exist by the time the query runs. Ensure주간부록보강 picks each category's
        ''' set by AppSettings.gHaknyun and makes two passes. First, Migrate주간부록벌 removes built-in
        ''' rows that do not belong to the current grade and renumbers the rest. Then Seed카테고리
        ''' appends whatever target content is still missing after the highest existing 순서. Every
        ''' Migrate call runs before the first Seed call.
        ''' </summary>
        Public Delegate Sub HangsaChangedEventHandler(ByVal 학년 As Integer)
        Public Delegate Sub 교육과정ChangedEventHandler(ByVal 학년 As Integer)
        Public Delegate Sub 교육과정과목ChangedEventHandler(ByVal 학년 As Integer, ByVal 과목명 As String)
        Public Delegate Sub 비교과ChangedEventHandler()
        Public Delegate Sub 시수조정ChangedEventHandler(ByVal 학년 As Integer)
        Public Delegate Sub 연간시간표ChangedEventHandler(ByVal 학년 As Integer, ByVal 반 As Integer)
        Public Delegate Sub 연간시간표LiveEventHandler(ByVal 학년 As Integer, ByVal 반 As Integer, ByVal 과목명 As String, ByVal entries As List(Of DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridEntry))
        Public Delegate Sub 전담ChangedEventHandler(ByVal 학년 As Integer, ByVal 반 As Integer)
        Public Delegate Sub 학사공휴ChangedEventHandler()

        ' ========================================================================
        ' 양식함 테이블: 양식과 서버에 등록해 받은 서버 번호를 기억한다.
        ' ========================================================================
        Private Shared Sub Ensure양식함(ByVal conn As SQLiteConnection)
            ' IF NOT EXISTS lets this run on every call. A freshly created table has no 서버번호
            ' column, so the ALTER below adds it.
            Using cmd = New SQLiteCommand("CREATE TABLE IF NOT EXISTS 양식함 ( id INTEGER PRIMARY KEY AUTOINCREMENT, 이름 TEXT NOT NULL, 갈래 TEXT, 모델 TEXT NOT NULL, 만든날 TEXT)", conn)
                cmd.ExecuteNonQuery()
            End Using
            ' 기존 테이블에 서버번호 열이 없으면 추가
            Try
                ' SQLite raises an error when the column already exists, and the empty Catch
                ' absorbs it. Repeated calls therefore leave an existing table as it is, and on a
                ' new database the ALTER succeeds once.
                Using cmd = New SQLiteCommand("ALTER TABLE 양식함 ADD COLUMN 서버번호 INTEGER DEFAULT 0", conn)
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                ' 이미 있으면 무시
            End Try
        End Sub

        ''' <summary>양식 저장(서버번호 포함). 새로 만든 id를 돌려준다.</summary>
        Public Shared Function Save양식함(ByVal 이름 As String, ByVal 갈래 As String, ByVal 모델 As String, Optional ByVal 서버번호 As Integer = 0) As Integer
            ' Opening a connection and running Ensure양식함 first means the INSERT below can name
            ' 서버번호 even on a database created before that column existed.
            Using conn = GetConnection()
                Ensure양식함(conn)
                ' The INSERT and SELECT last_insert_rowid() run as one command on the same
                ' connection, so the scalar read back is the rowid of this insert. 만든날 is stored
                ' as SQLite local-time text.
                Using cmd = New SQLiteCommand("INSERT INTO 양식함 (이름, 갈래, 모델, 만든날, 서버번호) VALUES (@n, @k, @m, datetime('now','localtime'), @s);SELECT last_insert_rowid()", conn)
                    ' If(x, default) replaces only Nothing. A Nothing name becomes "이름 없는 양식", but
                    ' an empty string is stored as empty.
                    cmd.Parameters.AddWithValue("@n", If(이름, "이름 없는 양식"))
                    cmd.Parameters.AddWithValue("@k", If(갈래, "자유"))
                    cmd.Parameters.AddWithValue("@m", If(모델, ""))
                    ' The optional argument defaults to 0, the same value as the column default,
                    ' for a form that has no server number yet.
                    cmd.Parameters.AddWithValue("@s", 서버번호)
                    ' last_insert_rowid comes back as a 64-bit value. Convert.ToInt32 narrows it,
                    ' and it would throw once ids pass Int32.MaxValue.
                    Return Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        End Function

        ''' <summary>기존 양식의 서버 번호를 갱신(서버에 재등록 시).</summary>
        Public Shared Sub Set양식함서버번호(ByVal id As Integer, ByVal 서버번호 As Integer)
            Using conn = GetConnection()
                Ensure양식함(conn)
                ' An id with no row makes this update zero rows and raises nothing.
                Using cmd = New SQLiteCommand("UPDATE 양식함 SET 서버번호=@s WHERE id=@i", conn)
                    cmd.Parameters.AddWithValue("@s", 서버번호)
                    cmd.Parameters.AddWithValue("@i", id)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>양식함 목록(최신순).</summary>
        Public Shared Function List양식함() As DataTable
            Using conn = GetConnection()
                Ensure양식함(conn)
                ' AUTOINCREMENT ids only grow, so id DESC lists the newest form first. 모델 is left
                ' out here and read one row at a time by Get양식함.
                Using cmd = New SQLiteCommand("SELECT id, 이름, 갈래, 만든날, 서버번호 FROM 양식함 ORDER BY id DESC", conn)
                    Dim dt As New DataTable()
                    Using ad = New SQLiteDataAdapter(cmd)
                        ad.Fill(dt)
                    End Using
                    ' The adapter has already copied the rows into memory, so the DataTable stays
                    ' usable after the connection is disposed.
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>양식 1건의 모델 (JSON 문자열).</summary>
        Public Shared Function Get양식함(ByVal id As Integer) As String
            Using conn = GetConnection()
                Ensure양식함(conn)
                Using cmd = New SQLiteCommand("SELECT 모델 FROM 양식함 WHERE id=@i", conn)
                    cmd.Parameters.AddWithValue("@i", id)
                    Dim r = cmd.ExecuteScalar()
                    ' A missing id gives Nothing and a NULL 모델 gives DBNull, and both come back as
                    ' "". Callers cannot tell "no such form" from "empty model".
                    Return If(r Is Nothing OrElse r Is DBNull.Value, "", r.ToString())
                End Using
            End Using
        End Function

        ''' <summary>양식 1건 삭제.</summary>
        Public Shared Sub Delete양식함(ByVal id As Integer)
            Using conn = GetConnection()
                Ensure양식함(conn)
                ' Deleting an id that is not there is a silent no-op.
                Using cmd = New SQLiteCommand("DELETE FROM 양식함 WHERE id=@i", conn)
                    cmd.Parameters.AddWithValue("@i", id)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub


        ' ------------------------------------------------------------------------
        ' 주간부록 보강 마이그레이션.
        '   카테고리마다 학년 벌 기본 세트에 맞춰 기존 항목을 정리한 뒤,
        '   카테고리 단위로 없는 내용을 시드한다.
        Private Shared Sub Ensure주간부록보강(ByVal conn As SQLiteConnection)
            ' 학년 벌 기본 세트
            Dim 한자세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.HanjaSets.학년벌(AppSettings.gHaknyun)
            ' 기본내용전부 holds the built-in content for every grade, and 학년벌 holds the set for the
            ' configured grade. Migrate uses both to decide which existing rows to drop.
            Migrate주간부록벌(conn, "한자", DevExpress.WindowsMailClient.Win.Modules.Weekly.HanjaSets.기본내용전부(), 한자세트)
            Dim 속담세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SokdamSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "속담", DevExpress.WindowsMailClient.Win.Modules.Weekly.SokdamSets.기본내용전부(), 속담세트)
            Dim 명언세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.MyeongeonSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "명언", DevExpress.WindowsMailClient.Win.Modules.Weekly.MyeongeonSets.기본내용전부(), 명언세트)
            Dim 수수께끼세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SusuKkekkiSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "수수께끼", DevExpress.WindowsMailClient.Win.Modules.Weekly.SusuKkekkiSets.기본내용전부(), 수수께끼세트)
            Dim 사자세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SajaSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "사자성어", DevExpress.WindowsMailClient.Win.Modules.Weekly.SajaSets.기본내용전부(), 사자세트)
            Dim 생활영어세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SaenghwalYeongeoSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "생활영어", DevExpress.WindowsMailClient.Win.Modules.Weekly.SaenghwalYeongeoSets.기본내용전부(), 생활영어세트)

            ' 국가기념일 시드 — (내용, 날짜).
            Dim 국가기념일세트(,) As String = New String(,) {
                {"3·1절 — 독립운동의 정신을 기립니다", "3.1"},
                {"식목일 — 나무를 심고 가꿉니다", "4.5"},
                {"과학의 날 — 생활 속 과학에 관심을 가져요", "4.21"},
                {"지구의 날 — 환경을 생각하며 실천해요", "4.22"},
                {"장애인의 날 — 서로 배려하는 마음을 가져요", "4.20"},
                {"근로자의 날", "5.1"},
                {"어린이날 — 모든 어린이가 행복한 날", "5.5"},
                {"어버이날 — 부모님께 감사의 마음을 전해요", "5.8"},
                {"스승의 날 — 선생님께 고마운 마음을 전해요", "5.15"},
                {"성년의 날", "5.19"},
                {"바다의 날", "5.31"},
                {"세계 환경의 날 — 깨끗한 지구를 위해 노력해요", "6.5"},
                {"현충일 — 나라를 위해 희생하신 분들을 기립니다", "6.6"},
                {"6·25 한국전쟁 — 평화의 소중함을 생각해요", "6.25"},
                {"제헌절 — 헌법이 제정된 날", "7.17"},
                {"광복절 — 나라를 되찾은 날", "8.15"},
                {"칠석", "8.29"},
                {"국군의 날", "10.1"},
                {"개천절 — 단군왕검이 나라를 세운 날", "10.3"},
                {"한글날 — 한글의 우수성을 기념해요", "10.9"},
                {"독도의 날 — 우리 땅 독도를 생각해요", "10.25"},
                {"학생독립운동기념일", "11.3"},
                {"세계 인권의 날 — 서로의 권리를 존중해요", "12.10"},
                {"성탄절 — 사랑과 나눔의 날", "12.25"},
                {"새해 첫날 — 새 마음으로 한 해를 시작해요", "1.1"},
                {"세계 여성의 날 — 모두의 평등을 생각해요", "3.8"},
                {"세계 물의 날 — 물을 아껴 써요", "3.22"},
                {"4·19혁명 기념일 — 민주주의를 지킨 날", "4.19"},
                {"세계 책의 날 — 책과 가까워지는 날", "4.23"},
                {"법의 날 — 법을 지키는 마음을 가져요", "4.25"},
                {"충무공 이순신 탄신일", "4.28"},
                {"바다식목일 — 바닷속 숲을 가꿔요", "5.10"},
                {"세종대왕 나신 날 — 한글을 만드신 분", "5.15"},
                {"5·18민주화운동 기념일", "5.18"},
                {"부부의 날 — 가정의 소중함을 생각해요", "5.21"},
                {"의병의 날 — 나라를 지킨 의병을 기려요", "6.1"},
                {"6·10민주항쟁 기념일", "6.10"},
                {"세계 인구의 날", "7.11"},
                {"일본군 위안부 피해자 기림의 날", "8.14"},
                {"사회복지의 날 — 더불어 사는 삶", "9.7"},
                {"오존층 보호의 날 — 지구의 우산을 지켜요", "9.16"},
                {"노인의 날 — 어르신을 공경해요", "10.2"},
                {"체육의 날 — 몸을 튼튼하게 길러요", "10.15"},
                {"경찰의 날 — 우리를 지켜 주셔서 감사해요", "10.21"},
                {"국제연합일(유엔의 날) — 세계 평화를 생각해요", "10.24"},
                {"소방의 날 — 소방관께 감사하는 날", "11.9"},
                {"농업인의 날 — 농부님의 수고에 감사해요", "11.11"},
                {"순국선열의 날 — 나라 위해 목숨 바친 분들을 기려요", "11.17"},
                {"세계 장애인의 날 — 함께 사는 세상", "12.3"},
                {"자원봉사자의 날 — 나눔을 실천하는 사람들", "12.5"}
            }
            ' 국가기념일 above gets no Migrate call, so it is only seeded below and none of its rows
            ' are removed here.
            Dim 안전인성세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.AnjeonInseongSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "안전인성", DevExpress.WindowsMailClient.Win.Modules.Weekly.AnjeonInseongSets.기본내용전부(), 안전인성세트)

            ' 상식 시드 — 학년 벌.
            Dim 상식세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SangsikSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "상식", DevExpress.WindowsMailClient.Win.Modules.Weekly.SangsikSets.기본내용전부(), 상식세트)

            ' 다국어 안녕 시드 — 인사말을 세계 각국 언어로 표기한 예시.
            '   형식: 원어 (발음), 언어명 — 의미.
            Dim 안녕표현(,) As String = New String(,) {
                {"Hello (헬로)", "영어 — 안녕하세요"},
                {"Bonjour (봉주르)", "프랑스어 — 안녕하세요"},
                {"Hola (올라)", "스페인어 — 안녕하세요"},
                {"Ciao (차오)", "이탈리아어 — 안녕"},
                {"こんにちは (곤니치와)", "일본어 — 안녕하세요"},
                {"你好 (니하오)", "중국어 — 안녕하세요"},
                {"Guten Tag (구텐 탁)", "독일어 — 안녕하세요"},
                {"Привет (프리비엣)", "러시아어 — 안녕"},
                {"Xin chào (씬 짜오)", "베트남어 — 안녕하세요"},
                {"สวัสดี (사왓디)", "태국어 — 안녕하세요"},
                {"Namaste (나마스테)", "힌디어 — 안녕하세요"},
                {"Hej (헤이)", "스웨덴어 — 안녕"},
                {"Olá (올라)", "포르투갈어 — 안녕하세요"},
                {"ありがとう (아리가또)", "일본어 — 고맙습니다"},
                {"Merci (메르시)", "프랑스어 — 고맙습니다"},
                {"Gracias (그라시아스)", "스페인어 — 고맙습니다"},
                {"Danke (당케)", "독일어 — 고맙습니다"},
                {"Grazie (그라치에)", "이탈리아어 — 고맙습니다"},
                {"Спасибо (스파시바)", "러시아어 — 고맙습니다"},
                {"谢谢 (셰셰)", "중국어 — 고맙습니다"},
                {"Cảm ơn (깜언)", "베트남어 — 고맙습니다"},
                {"ขอบคุณ (컵쿤)", "태국어 — 고맙습니다"},
                {"Dhanyavad (단야바드)", "힌디어 — 고맙습니다"},
                {"Obrigado (오브리가두)", "포르투갈어 — 고맙습니다"},
                {"Terima kasih (트리마 카시)", "인도네시아어 — 고맙습니다"},
                {"Salamat (살라맛)", "필리핀어 — 고맙습니다"},
                {"Asante (아산테)", "스와힐리어 — 고맙습니다"},
                {"Shukran (슈크란)", "아랍어 — 고맙습니다"},
                {"Selamat pagi (슬라맛 파기)", "인도네시아어 — 좋은 아침"},
                {"Kamusta (카무스타)", "필리핀어 — 안녕하세요"},
                {"Jambo (잠보)", "스와힐리어 — 안녕하세요"},
                {"Aloha (알로하)", "하와이어 — 안녕하세요·사랑을 담은 인사"},
                {"Kia ora (키아 오라)", "마오리어 — 안녕하세요"},
                {"Merhaba (메르하바)", "터키어 — 안녕하세요"},
                {"Γεια σας (야 사스)", "그리스어 — 안녕하세요"},
                {"Cześć (체시치)", "폴란드어 — 안녕"},
                {"Ahoj (아호이)", "체코어 — 안녕"},
                {"Szia (시아)", "헝가리어 — 안녕"},
                {"Hallo (할로)", "네덜란드어 — 안녕하세요"},
                {"שלום (샬롬)", "히브리어 — 안녕하세요·평화"},
                {"مرحبا (마르하바)", "아랍어 — 안녕하세요"},
                {"Сайн байна уу (샌 밴 오)", "몽골어 — 안녕하세요"},
                {"おはよう (오하요)", "일본어 — 좋은 아침"},
                {"さようなら (사요나라)", "일본어 — 안녕히 가세요"},
                {"再见 (짜이지엔)", "중국어 — 안녕히 가세요"},
                {"Au revoir (오 르부아르)", "프랑스어 — 안녕히 가세요"},
                {"Adiós (아디오스)", "스페인어 — 안녕히 가세요"},
                {"Goodbye (굿바이)", "영어 — 안녕히 가세요"},
                {"Bonsoir (봉수아르)", "프랑스어 — 안녕하세요 (저녁 인사)"},
                {"Tack (탁)", "스웨덴어 — 고맙습니다"}
            }

            ' 오늘의 미션 시드 — 학년 벌로 분기.
            Dim 미션세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.OneulMissionSets.학년벌(AppSettings.gHaknyun)
            ' Same pattern as the earlier categories: drop this category's built-in rows that
            ' belong to other grades, before seeding.
            Migrate주간부록벌(conn, "오늘의미션", DevExpress.WindowsMailClient.Win.Modules.Weekly.OneulMissionSets.기본내용전부(), 미션세트)

            ' 사자성어 퀴즈 시드 — 학년 벌로 분기.
            Dim 사자퀴즈세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SajaQuizSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "사자성어퀴즈", DevExpress.WindowsMailClient.Win.Modules.Weekly.SajaQuizSets.기본내용전부(), 사자퀴즈세트)

            ' 지혜의 글 시드 — 학년 벌.
            Dim 지혜세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.WisdomProverbs.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "지혜의글", DevExpress.WindowsMailClient.Win.Modules.Weekly.WisdomProverbs.기본내용전부(), 지혜세트)

            ' 순우리말 시드 — 학년 벌.
            Dim 순우리말세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.SunUrimalSets.학년벌(AppSettings.gHaknyun)
            Migrate주간부록벌(conn, "순우리말", DevExpress.WindowsMailClient.Win.Modules.Weekly.SunUrimalSets.기본내용전부(), 순우리말세트)

            ' 바른말 고운말 시드 — 학년 벌로 분기.
            Dim 바른말세트 = DevExpress.WindowsMailClient.Win.Modules.Weekly.BareunMalSets.학년벌(AppSettings.gHaknyun)
            ' This is the last Migrate call, so every category is pruned before any Seed call
            ' appends new content.
            Migrate주간부록벌(conn, "바른말고운말", DevExpress.WindowsMailClient.Win.Modules.Weekly.BareunMalSets.기본내용전부(), 바른말세트)

            ' 틀린글자찾기 시드 — 한자 50자.
            Dim 한자1N(,) As String = New String(,) {
                {"一 (한 일)", ""}, {"二 (두 이)", ""}, {"三 (석 삼)", ""}, {"四 (넉 사)", ""},
                {"五 (다섯 오)", ""}, {"六 (여섯 륙)", ""}, {"七 (일곱 칠)", ""}, {"八 (여덟 팔)", ""},
                {"九 (아홉 구)", ""}, {"十 (열 십)", ""}, {"日 (날 일)", ""}, {"月 (달 월)", ""},
                {"火 (불 화)", ""}, {"水 (물 수)", ""}, {"木 (나무 목)", ""}, {"金 (쇠 금)", ""},
                {"土 (흙 토)", ""}, {"山 (메 산)", ""}, {"靑 (푸를 청)", ""}, {"白 (흰 백)", ""},
                {"父 (아비 부)", ""}, {"母 (어미 모)", ""}, {"兄 (형 형)", ""}, {"弟 (아우 제)", ""},
                {"女 (여자 녀)", ""}, {"人 (사람 인)", ""}, {"王 (임금 왕)", ""}, {"民 (백성 민)", ""},
                {"軍 (군사 군)", ""}, {"國 (나라 국)", ""}, {"韓 (한국 한)", ""}, {"學 (배울 학)", ""},
                {"校 (학교 교)", ""}, {"敎 (가르칠 교)", ""}, {"先 (먼저 선)", ""}, {"生 (날 생)", ""},
                {"門 (문 문)", ""}, {"室 (집 실)", ""}, {"年 (해 년)", ""}, {"萬 (일만 만)", ""},
                {"東 (동녘 동)", ""}, {"西 (서녘 서)", ""}, {"南 (남녘 남)", ""}, {"北 (북녘 북)", ""},
                {"大 (큰 대)", ""}, {"小 (작을 소)", ""}, {"中 (가운데 중)", ""}, {"長 (긴 장)", ""},
                {"外 (바깥 외)", ""}, {"寸 (마디 촌)", ""}
            }

            ' 틀린글자2 시드 — 일반 한자용.
            Dim 한자2N(,) As String = New String(,) {
                {"家 (집 가)", ""}, {"間 (사이 간)", ""}, {"江 (강 강)", ""}, {"車 (수레 차)", ""},
                {"工 (장인 공)", ""}, {"空 (빌 공)", ""}, {"氣 (기운 기)", ""}, {"記 (기록할 기)", ""},
                {"男 (사내 남)", ""}, {"內 (안 내)", ""}, {"農 (농사 농)", ""}, {"答 (대답 답)", ""},
                {"道 (길 도)", ""}, {"動 (움직일 동)", ""}, {"力 (힘 력)", ""}, {"立 (설 립)", ""},
                {"每 (매양 매)", ""}, {"名 (이름 명)", ""}, {"物 (물건 물)", ""}, {"方 (모 방)", ""},
                {"不 (아닐 불)", ""}, {"事 (일 사)", ""}, {"上 (윗 상)", ""}, {"姓 (성 성)", ""},
                {"世 (세상 세)", ""}, {"手 (손 수)", ""}, {"市 (저자 시)", ""}, {"時 (때 시)", ""},
                {"食 (먹을 식)", ""}, {"安 (편안 안)", ""}, {"午 (낮 오)", ""}, {"右 (오른 우)", ""},
                {"自 (스스로 자)", ""}, {"子 (아들 자)", ""}, {"場 (마당 장)", ""}, {"電 (번개 전)", ""},
                {"前 (앞 전)", ""}, {"全 (온전 전)", ""}, {"正 (바를 정)", ""}, {"足 (발 족)", ""},
                {"左 (왼 좌)", ""}, {"直 (곧을 직)", ""}, {"平 (평평할 평)", ""}, {"下 (아래 하)", ""},
                {"漢 (한수 한)", ""}, {"海 (바다 해)", ""}, {"話 (말씀 화)", ""}, {"活 (살 활)", ""},
                {"孝 (효도 효)", ""}, {"後 (뒤 후)", ""}, {"歌 (노래 가)", ""}, {"口 (입 구)", ""},
                {"旗 (기 기)", ""}, {"冬 (겨울 동)", ""}, {"同 (한가지 동)", ""}, {"洞 (마을 동)", ""},
                {"登 (오를 등)", ""}, {"來 (올 래)", ""}, {"老 (늙을 로)", ""}, {"里 (마을 리)", ""},
                {"林 (수풀 림)", ""}, {"面 (낯 면)", ""}, {"命 (목숨 명)", ""}, {"問 (물을 문)", ""},
                {"文 (글월 문)", ""}, {"百 (일백 백)", ""}, {"夫 (지아비 부)", ""}, {"算 (셈 산)", ""},
                {"色 (빛 색)", ""}, {"夕 (저녁 석)", ""}, {"少 (적을 소)", ""}, {"所 (곳 소)", ""},
                {"數 (셈 수)", ""}, {"植 (심을 식)", ""}, {"心 (마음 심)", ""}, {"語 (말씀 어)", ""},
                {"然 (그럴 연)", ""}, {"有 (있을 유)", ""}, {"育 (기를 육)", ""}, {"邑 (고을 읍)", ""},
                {"入 (들 입)", ""}, {"字 (글자 자)", ""}, {"祖 (할아비 조)", ""}, {"住 (살 주)", ""},
                {"主 (주인 주)", ""}, {"重 (무거울 중)", ""}, {"紙 (종이 지)", ""}, {"地 (땅 지)", ""},
                {"千 (일천 천)", ""}, {"天 (하늘 천)", ""}, {"川 (내 천)", ""}, {"草 (풀 초)", ""},
                {"村 (마을 촌)", ""}, {"秋 (가을 추)", ""}, {"春 (봄 춘)", ""}, {"出 (날 출)", ""},
                {"便 (편할 편)", ""}, {"夏 (여름 하)", ""}, {"花 (꽃 화)", ""}, {"休 (쉴 휴)", ""}
            }

            ' 카테고리 단위 시드 — 없는 내용만 끝에 추가.
            Seed카테고리(conn, "한자", 한자세트)
            ' The 틀린글자찾기, 틀린글자2 and 다국어안녕 arrays are not passed through Migrate, so their rows are
            ' never pruned. Their second column is "" for the two character lists and a
            ' language–meaning text for 다국어안녕, and it is stored as 출처.
            Seed카테고리(conn, "틀린글자찾기", 한자1N)
            Seed카테고리(conn, "틀린글자2", 한자2N)
            Seed카테고리(conn, "속담", 속담세트)
            Seed카테고리(conn, "명언", 명언세트)
            Seed카테고리(conn, "수수께끼", 수수께끼세트)
            Seed카테고리(conn, "사자성어", 사자세트)
            Seed카테고리(conn, "생활영어", 생활영어세트)
            ' For this set, column 1 is a month.day string such as "3.1", and it becomes the row's
            ' 출처.
            Seed카테고리(conn, "국가기념일", 국가기념일세트)
            Seed카테고리(conn, "안전인성", 안전인성세트)
            Seed카테고리(conn, "상식", 상식세트)
            Seed카테고리(conn, "다국어안녕", 안녕표현)
            Seed카테고리(conn, "오늘의미션", 미션세트)
            Seed카테고리(conn, "사자성어퀴즈", 사자퀴즈세트)
            Seed카테고리(conn, "지혜의글", 지혜세트)
            Seed카테고리(conn, "순우리말", 순우리말세트)
            Seed카테고리(conn, "바른말고운말", 바른말세트)
        End Sub

        ' 학년 벌 정리: 기본 세트에는 있지만 현재 벌에 없는 항목은 지우고,
        '   남은 항목(현재 벌 + 사용자 항목)은 기존 순서대로 순서 번호를 다시 매긴다.
        '   실패하면 wisdom_migrate.log 에 기록하고 넘어간다.
        Private Shared Sub Migrate주간부록벌(ByVal conn As SQLiteConnection, ByVal 카테고리 As String, ByVal 기본전부 As HashSet(Of String), ByVal 현재벌 As String(,))
            ' Every failure, whether during the read or before Commit, lands in the Catch. An
            ' uncommitted transaction is rolled back when its Using ends, so the category is left
            ' as it was and the next category still runs.
            Try
                Dim 현재내용 As New HashSet(Of String)()
                ' Only column 0, the content text, is used to match rows. Column 1 plays no part
                ' in the migration.
                For i = 0 To 현재벌.GetLength(0) - 1
                    현재내용.Add(현재벌(i, 0))
                Next
                Dim 삭제id As New List(Of Long)()
                Dim 유지id As New List(Of Long)()
                ' Reading in 순서, then id order, keeps 유지id in the current display order, so
                ' renumbering preserves it. Ties on 순서 are settled by id.
                Using cmd = New SQLiteCommand("SELECT id, 내용 FROM 주간부록 WHERE 카테고리=@c ORDER BY 순서, id", conn)
                    cmd.Parameters.AddWithValue("@c", 카테고리)
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            Dim 내용 As String = Convert.ToString(r("내용"))
                            ' A row is dropped only when its text is built-in content and not in
                            ' the current grade's set. Text found in no built-in set, such as a
                            ' user's own entry, is kept. Example: current set {A,B}, all defaults
                            ' {A,B,C}, rows C,A,X in order: C is deleted, and A and X are kept and
                            ' renumbered 1 and 2.
                            If 기본전부.Contains(내용) AndAlso Not 현재내용.Contains(내용) Then
                                삭제id.Add(Convert.ToInt64(r("id")))
                            Else
                                유지id.Add(Convert.ToInt64(r("id")))
                            End If
                        End While
                    End Using
                End Using
                ' When nothing is deleted, the early return also skips renumbering, so any gaps in
                ' 순서 stay as they are.
                If 삭제id.Count = 0 Then Return
                ' The deletes and the renumbering commit together, so a failure cannot leave rows
                ' deleted with the old numbering.
                Using tx = conn.BeginTransaction()
                    For Each id As Long In 삭제id
                        Using del = New SQLiteCommand("DELETE FROM 주간부록 WHERE id=@id", conn, tx)
                            del.Parameters.AddWithValue("@id", id)
                            del.ExecuteNonQuery()
                        End Using
                    Next
                    ' Numbering restarts at 1 and is contiguous over the kept rows. Seed카테고리 then
                    ' continues after the highest value.
                    Dim 순서 As Integer = 0
                    For Each id As Long In 유지id
                        순서 += 1
                        Using upd = New SQLiteCommand("UPDATE 주간부록 SET 순서=@o WHERE id=@id", conn, tx)
                            upd.Parameters.AddWithValue("@o", 순서)
                            upd.Parameters.AddWithValue("@id", id)
                            upd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            Catch ex As Exception
                Try
                    ' The log goes to wisdom_migrate.log in the application base folder, stamped
                    ' with the time of day only. The inner Try keeps a logging failure from
                    ' escaping.
                    File.AppendAllText(Path.Combine(AppContext.BaseDirectory, "wisdom_migrate.log"), DateTime.Now.ToString("HH:mm:ss") & " " & ex.ToString() & Environment.NewLine)
                Catch
                End Try
            End Try
        End Sub

        ' 카테고리 단위 시드.
        '   기존 항목의 max(순서) 뒤에 없는 내용만 추가한다. 같은 내용이 있으면 건너뛴다.
        Private Shared Sub Seed카테고리(ByVal conn As SQLiteConnection, ByVal 카테고리 As String, ByVal 목표 As String(,))
            Dim 기존내용 As New HashSet(Of String)()
            ' Starting at 0 means an empty category gets 순서 values 1..n.
            Dim max순서 As Integer = 0
            Using cmd = New SQLiteCommand("SELECT 내용, 순서 FROM 주간부록 WHERE 카테고리=@c", conn)
                cmd.Parameters.AddWithValue("@c", 카테고리)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        기존내용.Add(Convert.ToString(r("내용")))
                        Dim 순 As Integer = Convert.ToInt32(r("순서"))
                        ' Only the largest 순서 matters, so new rows go after everything already
                        ' there, including any gaps. Example: existing values 1, 2, 7 with two
                        ' missing items give those items 8 and 9.
                        If 순 > max순서 Then max순서 = 순
                    End While
                End Using
            End Using
            ' 타입 is always 'A' for seeded rows. 출처 comes from column 1 of the target array.
            Dim sql As String = "INSERT INTO 주간부록 (카테고리, 타입, 순서, 내용, 출처) VALUES (@카테고리, 'A', @순서, @내용, @출처)"
            ' Unlike Migrate주간부록벌, this has no Try. An exception leaves the transaction
            ' uncommitted, so it rolls back, and the error propagates out of Ensure주간부록보강.
            Using trIns = conn.BeginTransaction()
                For k = 0 To 목표.GetLength(0) - 1
                    Dim s As String = 목표(k, 0)
                    ' Matching is on exact content text. An item already present keeps its row and
                    ' 순서 and is not inserted again.
                    If 기존내용.Contains(s) Then Continue For
                    ' max순서 grows only for items that are actually inserted, so the new rows get
                    ' consecutive numbers with no gaps.
                    max순서 += 1
                    Using ins = New SQLiteCommand(sql, conn, trIns)
                        ins.Parameters.AddWithValue("@카테고리", 카테고리)
                        ins.Parameters.AddWithValue("@순서", max순서)
                        ins.Parameters.AddWithValue("@내용", s)
                        ins.Parameters.AddWithValue("@출처", 목표(k, 1))
                        ins.ExecuteNonQuery()
                    End Using
                    기존내용.Add(s)
                Next
                ' Commit runs even when nothing was inserted, which ends the empty transaction
                ' normally.
                trIns.Commit()
            End Using
        End Sub

    End Class

End Namespace
