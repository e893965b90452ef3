' Builds and upgrades the local SQLite schema behind school scheduling and curriculum data:
' holidays, academic and grade events, basic, yearly and specialist timetables, curriculum rows
' and publisher choices, weekly-plan headers and notes, settings, undo snapshots and class
' registrations. CreateTables takes an already-open connection and first runs one batch of CREATE
' TABLE and CREATE INDEX statements guarded by IF NOT EXISTS. It then applies column migrations so
' that tables lacking newer columns gain them. Each step can be repeated: existing tables and
' indexes are left alone, column additions on a column that already exists fail and are swallowed,
' and the 학반등록 block checks the existing columns before altering anything.
Imports System.Data.SQLite

Namespace Data
    Partial Public Class EasyEduDb

        ''' <summary>
        ''' Runs on a connection the caller has already opened. Every statement is repeatable, so
        ''' calling it on each open leaves an existing database's data untouched. Tables must exist
        ''' before the ALTER statements below, which is why the batch runs first.
        ''' </summary>
        Private Shared Sub CreateTables(conn As SQLiteConnection)
            ' One multi-statement batch. IF NOT EXISTS skips tables that already exist, but it
            ' never adds columns to them, so new columns also need an ALTER migration further
            ' down. Each 수정일 default is filled in only on INSERT; an UPDATE leaves it unchanged
            ' unless the statement sets it. The UNIQUE constraints and indexes fix one row per
            ' key: for example, 기본시간표 holds one 과목명 per (학년, 반, 학기, 요일, 교시, 연도), and inserting a
            ' second such row fails with a constraint error. The doubled quotes inside the SQL
            ' comments are VB string escapes and reach SQLite as single quotes.
            Dim sql As String = "
                -- 공휴일
                CREATE TABLE IF NOT EXISTS 공휴일 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    날짜 TEXT NOT NULL,
                    요일 TEXT,
                    휴일명 TEXT,
                    비고 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 학사일정 (시업식~종업식 주요 일정)
                CREATE TABLE IF NOT EXISTS 학사일정 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    연도 TEXT,
                    학기 TEXT,
                    항목명 TEXT NOT NULL,
                    날짜 TEXT,
                    요일 TEXT,
                    비고 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 학교행사 (전교 공통)
                CREATE TABLE IF NOT EXISTS 학교행사 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    순번 INTEGER,
                    날짜 TEXT NOT NULL,
                    요일 TEXT,
                    행사명 TEXT NOT NULL,
                    적용학년 TEXT,
                    학년1 TEXT,
                    학년2 TEXT,
                    학년3 TEXT,
                    학년4 TEXT,
                    학년5 TEXT,
                    학년6 TEXT,
                    시작시간 TEXT,
                    종료시간 TEXT,
                    적용과목 TEXT,
                    영역 TEXT,
                    학습주제 TEXT,
                    관련영역1 TEXT,
                    관련영역2 TEXT,
                    관련영역3 TEXT,
                    상세 TEXT,
                    업무부서 TEXT,
                    비고 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 학년행사 (학년별 - VB6 HANGSA 월1~월25 대응)
                CREATE TABLE IF NOT EXISTS 학년행사 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    순번 INTEGER,
                    날짜 TEXT NOT NULL,
                    요일 TEXT,
                    행사명 TEXT NOT NULL,
                    시작시간 TEXT,
                    종료시간 TEXT,
                    적용과목 TEXT,
                    영역 TEXT,
                    학습주제 TEXT,
                    관련영역1 TEXT,
                    관련영역2 TEXT,
                    관련영역3 TEXT,
                    창체세부 TEXT,
                    차시 TEXT,
                    담당 TEXT,
                    대상학년 TEXT,
                    장소 TEXT,
                    참석자 TEXT,
                    쪽수 TEXT,
                    평가계획 TEXT,
                    점수 TEXT,
                    기타1 TEXT,
                    기타2 TEXT,
                    기타3 TEXT,
                    기타과목 TEXT,
                    적용과목제외 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 비교과행사 (보건·급식 등 비교과 신분 행사, 학교 공유. 소유=학반아이디 '비-이름')
                CREATE TABLE IF NOT EXISTS 비교과행사 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학반아이디 TEXT,
                    담당 TEXT,
                    순번 INTEGER,
                    날짜 TEXT NOT NULL,
                    요일 TEXT,
                    대상학년 INTEGER,
                    대상반 INTEGER,
                    행사명 TEXT NOT NULL,
                    적용과목 TEXT,
                    시작시간 TEXT,
                    종료시간 TEXT,
                    학습주제 TEXT,
                    관련영역1 TEXT,
                    관련영역2 TEXT,
                    관련영역3 TEXT,
                    시수 TEXT,
                    비고 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 되살리기 (Undo 스냅샷)
                CREATE TABLE IF NOT EXISTS 되살리기 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    테이블명 TEXT NOT NULL,
                    학년 INTEGER DEFAULT 0,
                    번호 INTEGER NOT NULL,
                    스냅샷 TEXT NOT NULL,
                    생성일시 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 설정
                CREATE TABLE IF NOT EXISTS 설정 (
                    키 TEXT PRIMARY KEY,
                    값 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 학반등록 (다중 학반: 학년/반/교사/비번사용/비번)
                -- 아이디(TEXT) = 유니크 식별자. 담임 ""학년-반"", 전담 ""전-이름"", 교직원 ""이름[그룹]"".
                -- 구분 = 담임/전담/비교과(교직원). 담임 학년1~6, 전담 학년7, 비교과 학년8. 반=신분 안 양수 일련(아이디 UNIQUE로 식별).
                CREATE TABLE IF NOT EXISTS 학반등록 (
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    교사명 TEXT,
                    비번사용 INTEGER DEFAULT 0,
                    비번 TEXT,
                    정렬 INTEGER,
                    아이디 TEXT,
                    구분 TEXT DEFAULT '담임',
                    반이름 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    PRIMARY KEY(학년, 반)
                );

                -- 전담로컬 (115 담임이 '이 시간=전담' 로컬 지정 — 표시만, 서버 088 정본 안 건드림. 2026-09-11 지시)
                --   과목만 지정(교사 없음). 창체분리 우선(적용 시 창체 자리면 건너뜀). 학기=1학기/2학기, 요일 0=월…4=금.
                CREATE TABLE IF NOT EXISTS 전담로컬 (
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    요일 INTEGER NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    PRIMARY KEY(학년, 반, 학기, 요일, 교시)
                );

                -- 시수조정
                CREATE TABLE IF NOT EXISTS 시수조정 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기구분 TEXT NOT NULL,
                    교과명 TEXT NOT NULL,
                    기준시수 INTEGER DEFAULT 0,
                    증감시수 INTEGER DEFAULT 0,
                    편성시수 INTEGER DEFAULT 0,
                    일학기시수 INTEGER DEFAULT 0,
                    이학기시수 INTEGER DEFAULT 0,
                    비례모드 TEXT DEFAULT '52:48',
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                CREATE UNIQUE INDEX IF NOT EXISTS idx_시수조정
                    ON 시수조정(학년, 학기구분, 교과명, 연도);

                -- 관련영역 (우리학교)
                CREATE TABLE IF NOT EXISTS 관련영역 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    순번 INTEGER NOT NULL,
                    부호 TEXT,
                    영역명 TEXT NOT NULL,
                    시수 TEXT,
                    비고 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                -- 관련영역_참조 (다른학교)
                CREATE TABLE IF NOT EXISTS 관련영역_참조 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    시도 TEXT,
                    학교 TEXT,
                    학급 TEXT,
                    순번 INTEGER,
                    부호 TEXT,
                    영역명 TEXT,
                    시수 TEXT,
                    비고 TEXT
                );

                -- 기본시간표 (주간 시간표 템플릿)
                CREATE TABLE IF NOT EXISTS 기본시간표 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목명 TEXT DEFAULT '',
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                CREATE UNIQUE INDEX IF NOT EXISTS idx_기본시간표
                    ON 기본시간표(학년, 반, 학기, 요일, 교시, 연도);

                -- 연간시간표 (주차별 교시 데이터)
                CREATE TABLE IF NOT EXISTS 연간시간표 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    주차 INTEGER NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목명 TEXT DEFAULT '',
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                CREATE UNIQUE INDEX IF NOT EXISTS idx_연간시간표
                    ON 연간시간표(학년, 반, 학기, 주차, 요일, 교시, 연도);

                -- 교육과정 (교과/창체 전 항목 - VB6 tb_kyo1 대응)
                CREATE TABLE IF NOT EXISTS 교육과정 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    교과코드 TEXT NOT NULL,
                    교과명 TEXT NOT NULL,
                    순번 INTEGER NOT NULL,
                    단원명 TEXT,
                    차시 TEXT,
                    학습주제 TEXT,
                    쪽수 TEXT,
                    교과서활용 TEXT,
                    실험실습활용 TEXT,
                    평가활용 TEXT,
                    핵심역량 TEXT,
                    준비물 TEXT,
                    관련영역1 TEXT,
                    관련영역2 TEXT,
                    관련영역3 TEXT,
                    관련영역전체 TEXT,
                    시수 TEXT,
                    교사명 TEXT,
                    활동내용 TEXT,
                    활동유형 TEXT,
                    사이트1 TEXT,
                    사이트2 TEXT,
                    사이트3 TEXT,
                    비고 TEXT,
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                CREATE UNIQUE INDEX IF NOT EXISTS idx_교육과정
                    ON 교육과정(학년, 학기, 교과코드, 순번, 연도);

                -- 고정시간 (특정 요일/교시에 과목 고정 배치)
                CREATE TABLE IF NOT EXISTS 고정시간 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목코드 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime'))
                );

                CREATE UNIQUE INDEX IF NOT EXISTS idx_고정시간
                    ON 고정시간(학년, 반, 학기, 요일, 교시, 연도);

                -- 연간시간표2 (JSON 일괄 저장 방식)
                CREATE TABLE IF NOT EXISTS 연간시간표2 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    교사명 TEXT,
                    데이터 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 학기, 연도)
                );

                -- 교과고정시간 (교육과정 편집에서 특정 차시를 특정 날짜/교시에 고정)
                -- 반 0 = 학년 공통(교육과정편집 130 등에서 저장). 반 N = 그 반 전용(주간학습 반별 수정).
                -- 조회 시 공통+자기 반을 겹쳐 자기 반이 우선 — 같은 학년 다른 반끼리 수정이 섞이지 않게.
                CREATE TABLE IF NOT EXISTS 교과고정시간 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL DEFAULT 0,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    날짜 TEXT NOT NULL,
                    요일 TEXT,
                    교시 INTEGER NOT NULL,
                    과목 TEXT NOT NULL,
                    과목코드 TEXT,
                    단원명 TEXT,
                    학습내용 TEXT,
                    순번 INTEGER,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 학기, 날짜, 교시, 연도)
                );

                -- 주간override (VB6 '기존형태' 주간학습: 한차시이동 등 주차별 수정분.
                --  연간시간표는 건드리지 않고 이 표에만 그 주차의 변경을 저장 → 불러올 때 덮어씀.
                --  VB6의 주차별 .SSA 파일에 대응. 반·주차 단위로 분리(학년 공유 아님).)
                CREATE TABLE IF NOT EXISTS 주간override (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    주차 INTEGER NOT NULL,
                    요일 TEXT,
                    교시 INTEGER NOT NULL,
                    과목 TEXT,
                    과목코드 TEXT,
                    단원명 TEXT,
                    학습내용 TEXT,
                    차시 TEXT,
                    쪽수 TEXT,
                    준비물 TEXT,
                    비고 TEXT,
                    비움 INTEGER DEFAULT 0,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 학기, 연도, 주차, 요일, 교시)
                );

                -- 교육과정원본 (검인정 출판사별 원본 교육과정 데이터)
                CREATE TABLE IF NOT EXISTS 교육과정원본 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    교과코드 TEXT NOT NULL,
                    교과명 TEXT NOT NULL,
                    출판사 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    데이터 TEXT,
                    출처 TEXT DEFAULT 'local',
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 학기, 교과코드, 출판사, 연도)
                );

                -- 교육과정2 (Spread 전체를 JSON으로 일괄 저장)
                CREATE TABLE IF NOT EXISTS 교육과정2 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    교과코드 TEXT NOT NULL,
                    교과명 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    데이터 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 학기, 교과코드, 연도)
                );

                -- 학교검인정선택 (VB6 gum 테이블 대응)
                -- 학교가 학년/학기/과목별로 선택한 검인정 출판사 1개
                CREATE TABLE IF NOT EXISTS 학교검인정선택 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    교과코드 TEXT NOT NULL,
                    출판사 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    메모 TEXT DEFAULT '',
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 학기, 교과코드, 연도)
                );

                -- 검인정마스터 (VB6 gumbasic{년도} 대응)
                -- 학년/학기/교과별 사용 가능한 모든 검인정 출판사 마스터 목록.
                -- 매년 운영자가 웹 서버에서 갱신, 클라이언트는 동기화로 받음.
                -- 출판사명에 저자/구분이 이미 포함됨 (예: 천재홍길동, YBM김영희)
                CREATE TABLE IF NOT EXISTS 검인정마스터 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    교과코드 TEXT NOT NULL,
                    출판사 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    표시순서 INTEGER DEFAULT 0,
                    홈페이지 TEXT DEFAULT '',
                    메모 TEXT DEFAULT '',
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 학기, 교과코드, 출판사, 연도)
                );

                -- 주간정보 (주간학습 폼의 푸터: 가정통신/속담/한자/비고/나의다짐)
                CREATE TABLE IF NOT EXISTS 주간정보 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    주차 INTEGER NOT NULL,
                    가정통신 TEXT,
                    속담 TEXT,
                    한자 TEXT,
                    비고 TEXT,
                    나의다짐 TEXT,
                    퀴즈 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 학기, 연도, 주차)
                );

                -- 주안머리글 (주간학습 폼 상단의 학교명/담임/결재형식)
                CREATE TABLE IF NOT EXISTS 주안머리글 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    연도 TEXT NOT NULL,
                    학교명 TEXT,
                    담임이름 TEXT,
                    결재형식 TEXT,
                    머리그림 TEXT,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 연도)
                );

                -- 전담시간표 (학반별 전담 배정 — VB6 jSIGANPYO fp9 매트릭스 정규화)
                CREATE TABLE IF NOT EXISTS 전담시간표 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    전담과목 TEXT DEFAULT '',
                    전담교사 TEXT DEFAULT '',
                    특별실 TEXT DEFAULT '',
                    연도 TEXT NOT NULL,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(학년, 반, 학기, 요일, 교시, 연도)
                );

                -- 전담교사기본시간표 (전담교사 개인 기본시간표 — VB6 jSIGANPYO fp1)
                CREATE TABLE IF NOT EXISTS 전담교사기본시간표 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    교사명 TEXT NOT NULL,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목 TEXT DEFAULT '',
                    대상학년 INTEGER DEFAULT 0,
                    대상반 INTEGER DEFAULT 0,
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(교사명, 학기, 연도, 요일, 교시)
                );

                -- 학교특별실 (체육관/운동장/음악실 등 — Tuk TB_CLASS 승계: xTName=이름, xCount=동시사용, xDesc=비고)
                CREATE TABLE IF NOT EXISTS 학교특별실 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    순번 INTEGER NOT NULL,
                    이름 TEXT NOT NULL,
                    동시사용 INTEGER DEFAULT 1,
                    비고 TEXT DEFAULT '',
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(순번)
                );

                -- 전담연간시간표 (학반×주차×요일×교시 1년치 — VB6 jSIGANPYO2 fp1 정규화)
                CREATE TABLE IF NOT EXISTS 전담연간시간표 (
                    id INTEGER PRIMARY KEY AUTOINCREMENT,
                    교사명 TEXT NOT NULL,
                    학년 INTEGER NOT NULL,
                    반 INTEGER NOT NULL,
                    학기 TEXT NOT NULL,
                    연도 TEXT NOT NULL,
                    주차 INTEGER NOT NULL,
                    요일 TEXT NOT NULL,
                    교시 INTEGER NOT NULL,
                    과목 TEXT DEFAULT '',
                    구분 TEXT DEFAULT '기',
                    행사명 TEXT DEFAULT '',
                    날짜 TEXT DEFAULT '',
                    수정일 TEXT DEFAULT (datetime('now','localtime')),
                    UNIQUE(교사명, 학년, 반, 학기, 연도, 주차, 요일, 교시)
                );

                -- (주간부록 특별콘텐츠는 마스터 DB(EasyEduMaster.db)로 분리 — InitMasterDb 참고)
            "


            ' ExecuteNonQuery runs every statement in the batch in order. If one statement throws,
            ' the statements after it do not run, and the exception leaves this method because
            ' this call has no Try.
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.ExecuteNonQuery()
            End Using

            ' 마이그레이션: 기존 테이블에 새 컬럼 추가 (이미 존재하면 무시)
            Try
                ' SQLite has no ADD COLUMN IF NOT EXISTS, so each migration simply attempts the
                ' ALTER. When the column is already there, the resulting error is caught and
                ' ignored. The empty Catch also hides any other failure, so a missing column would
                ' only show up later as a query error. On a freshly created database this column
                ' comes from the CREATE batch, and this ALTER always lands in the Catch.
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 시수조정 ADD COLUMN 일학기시수 INTEGER DEFAULT 0", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' 마이그레이션: 주간정보 퀴즈 컬럼 추가 (이미 존재하면 무시)
            Try
                ' The CREATE batch declares 퀴즈 with no default, while this ALTER adds it with
                ' DEFAULT ''. Rows that never set 퀴즈 can therefore read back as NULL or as an
                ' empty string depending on how the table got the column, so readers should treat
                ' both alike.
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 주간정보 ADD COLUMN 퀴즈 TEXT DEFAULT ''", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' Kept in its own Try, separate from the 일학기시수 step, so one column already existing
            ' does not stop the other from being added. SQLite fills existing rows with the
            ' DEFAULT 0 when the column is added.
            Try
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 시수조정 ADD COLUMN 이학기시수 INTEGER DEFAULT 0", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' 마이그레이션: 교육과정 신규 컬럼 추가 (이미 존재하면 무시)
            Dim newCols() As String = {"교과서활용", "실험실습활용", "평가활용", "핵심역량",
                "준비물", "관련영역1", "관련영역2", "관련영역3", "관련영역전체",
                "시수", "교사명", "활동내용", "활동유형", "사이트1", "사이트2", "사이트3"}
            ' Each column gets its own Try inside the loop. If one column already exists, its
            ' failure is skipped and the next column is still attempted, so a table missing only
            ' some of these columns still ends up with all of them. The names are all declared in
            ' the CREATE batch, so a fresh database fails every iteration harmlessly.
            For Each col As String In newCols
                Try
                    ' Column names are concatenated straight into the SQL because identifiers
                    ' cannot be passed as parameters. The values come only from the fixed array
                    ' above. Added without a default, so existing rows hold NULL in the new
                    ' column.
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 교육과정 ADD COLUMN " & col & " TEXT", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                Catch

                End Try
            Next

            ' 마이그레이션: 교과고정시간에 편집 필드 추가 (차시/쪽수/준비물/평가계획 + 관련영역 1~3 + 비고, 이미 존재하면 무시).
            Dim addCols() As String = {"차시", "쪽수", "준비물", "평가계획",
                "관련영역1", "관련영역2", "관련영역3", "비고"}
            ' These columns are absent from the 교과고정시간 CREATE statement, so this loop is where
            ' every database gets them. On the first run each ALTER succeeds; on later runs each
            ' one fails and is ignored. Code that reads 차시, 쪽수 and the other listed fields depends
            ' on this loop having run.
            For Each ac As String In addCols
                Try
                    ' Added as plain TEXT with no default, so rows that existed before the column
                    ' was added read back NULL for it.
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 교과고정시간 ADD COLUMN " & ac & " TEXT", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                Catch

                End Try
            Next

            ' 마이그레이션: 교과고정시간에 반(클래스) 스코프 추가.
            Migrate교과고정시간반스코프(conn)

            ' 마이그레이션: 전담교사기본시간표에 특별실 컬럼 추가 (이미 존재하면 무시)
            Try
                ' 특별실 is not in the 전담교사기본시간표 CREATE statement, so this ALTER supplies it on every
                ' database. Because it has DEFAULT '', existing and newly inserted rows that omit
                ' it read back an empty string rather than NULL.
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 전담교사기본시간표 ADD COLUMN 특별실 TEXT DEFAULT ''", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' 마이그레이션: 학교특별실에 동시사용 컬럼 추가 (이미 존재하면 무시)
            Try
                ' 동시사용 is already declared in the CREATE batch with the same default of 1, so this
                ' only changes tables that lack the column. Existing rows then receive 1.
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 학교특별실 ADD COLUMN 동시사용 INTEGER DEFAULT 1", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' 마이그레이션: 주안머리글에 머리그림 컬럼 추가 (이미 존재하면 무시)
            Try
                ' 머리그림 is already in the CREATE batch. This only adds it to tables without it, as
                ' TEXT with no default, so older rows hold NULL.
                Using migrateCmd As New SQLiteCommand("ALTER TABLE 주안머리글 ADD COLUMN 머리그림 TEXT", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

            ' 마이그레이션: 학반등록에 아이디/구분/반이름/본인등록+UNIQUE — 신분 식별 체계.
            ' 아이디: 담임 "학년-반" / 전담 "전-이름" / 교직원 "이름[그룹]". 구분: 담임·전담·비교과(교직원).
            ' 기존 데이터 소급.
            Try
                ' Unlike the migrations above, this block reads the current columns first and
                ' alters only what is missing. The whole block shares one Try, so a failure at any
                ' step skips every later step here, including the 아이디 backfill and the unique
                ' index.
                Dim hasCol As Boolean = False, hasKind As Boolean = False, hasName As Boolean = False
                Using pragmaCmd As New SQLiteCommand("PRAGMA table_info(학반등록)", conn)
                    Using pragmaRdr As SQLiteDataReader = pragmaCmd.ExecuteReader()
                        Do While pragmaRdr.Read()
                            Dim pc = Convert.ToString(pragmaRdr("name"))
                            If pc = "아이디" Then hasCol = True
                            If pc = "구분" Then hasKind = True
                            If pc = "반이름" Then hasName = True
                        Loop
                    End Using
                End Using
                ' On a freshly created database all three columns come from the CREATE batch, so
                ' none of these three ALTERs runs.
                If Not hasName Then
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 학반등록 ADD COLUMN 반이름 TEXT", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                End If
                ' 아이디 is added with no default, so every existing row gets NULL here. The UPDATE
                ' further down then fills these rows from 학년 and 반.
                If Not hasCol Then
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 학반등록 ADD COLUMN 아이디 TEXT", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                End If
                ' Adding 구분 with DEFAULT '담임' gives every existing row the value '담임' immediately.
                If Not hasKind Then
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 학반등록 ADD COLUMN 구분 TEXT DEFAULT '담임'", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                End If
                ' 본인등록: 0=기본 등록 / 1=본인이 등록.
                Dim hasSelf As Boolean = False
                ' 본인등록 is not in the CREATE batch, so it is checked in a second pass after the
                ' ALTERs above. It is therefore added to fresh databases too.
                Using pragmaCmd As New SQLiteCommand("PRAGMA table_info(학반등록)", conn)
                    Using pragmaRdr As SQLiteDataReader = pragmaCmd.ExecuteReader()
                        Do While pragmaRdr.Read()
                            If Convert.ToString(pragmaRdr("name")) = "본인등록" Then hasSelf = True
                        Loop
                    End Using
                End Using
                ' The backfill UPDATE runs only in the same call that adds the column. After that,
                ' the stored values are left to the rest of the program.
                If Not hasSelf Then
                    Using migrateCmd As New SQLiteCommand("ALTER TABLE 학반등록 ADD COLUMN 본인등록 INTEGER DEFAULT 0", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                    ' A row counts as default-registered (0) only if its 구분 is '담임', NULL or empty
                    ' and it has no 교사명; every other row counts as self-registered (1). Example:
                    ' 구분 NULL with 교사명 '' becomes COALESCE(NULLIF(NULL,''),'담임') = '담임', giving 0.
                    ' 구분 '담임' with a teacher name gives 1, and 구분 '전담' gives 1 whatever the name.
                    ' NULLIF and COALESCE are needed because this runs before the 구분 backfill
                    ' below.
                    Using migrateCmd As New SQLiteCommand("UPDATE 학반등록 SET 본인등록 = CASE WHEN COALESCE(NULLIF(구분,''),'담임')='담임' AND COALESCE(교사명,'')='' THEN 0 ELSE 1 END", conn)
                        migrateCmd.ExecuteNonQuery()
                    End Using
                End If
                ' Runs on every call but touches only rows whose 아이디 is NULL or empty. SQLite's ||
                ' turns the integers into text, so 학년 3 and 반 2 give '3-2'. Since (학년, 반) is the
                ' primary key, the values filled in here are distinct from each other.
                Using migrateCmd As New SQLiteCommand("UPDATE 학반등록 SET 아이디 = 학년 || '-' || 반 WHERE 아이디 IS NULL OR 아이디=''", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
                ' Catches rows inserted later with an explicit NULL or empty 구분, which the column
                ' default does not cover.
                Using migrateCmd As New SQLiteCommand("UPDATE 학반등록 SET 구분 = '담임' WHERE 구분 IS NULL OR 구분=''", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
                ' Created last, after the backfill, because every row needs an 아이디 first. If
                ' duplicate 아이디 values exist, creating the index fails, the Catch swallows the
                ' error, and the table is left without the unique index. SQLite would also allow
                ' several NULLs in a unique index, but the backfill above leaves none.
                Using migrateCmd As New SQLiteCommand("CREATE UNIQUE INDEX IF NOT EXISTS ux_학반등록_아이디 ON 학반등록(아이디)", conn)
                    migrateCmd.ExecuteNonQuery()
                End Using
            Catch

            End Try

        End Sub

    End Class
End Namespace
