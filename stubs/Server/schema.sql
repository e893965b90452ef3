-- Stand-in schema for the outside servers 001_My reaches: the tables its SQL names (as far as the SQL shows),
-- plus sms_log where the SMS stand-in records what it receives. Applied by the server at start; every
-- statement only creates what is missing.

-- members: column 1 of "SELECT *" is read as the ID (Form_Registry, Form_FindId), so mb_no, mb_id lead.
-- mb_email_certify2 / mb_lost_certify keep the keys of the verification and password-reset links.
CREATE TABLE IF NOT EXISTS g5_member_Lanlenix (
  mb_no INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  mb_id VARCHAR(255) NOT NULL DEFAULT '',
  mb_password VARCHAR(255) NOT NULL DEFAULT '',
  mb_name VARCHAR(255) NOT NULL DEFAULT '',
  mb_nick VARCHAR(255) NOT NULL DEFAULT '',
  mb_email VARCHAR(255) NOT NULL DEFAULT '',
  mb_level TINYINT NOT NULL DEFAULT 1,
  mb_email_certify DATETIME NOT NULL DEFAULT '0000-00-00 00:00:00',
  mb_today_login DATETIME NOT NULL DEFAULT '0000-00-00 00:00:00',
  area VARCHAR(255) NOT NULL DEFAULT '',
  school_name VARCHAR(255) NOT NULL DEFAULT '',
  together_id VARCHAR(255) NOT NULL DEFAULT '',
  target_mb_id VARCHAR(255) NOT NULL DEFAULT '',
  target_server VARCHAR(255) NOT NULL DEFAULT '',
  mb_id2 VARCHAR(255) NOT NULL DEFAULT '',
  mb_addr1 VARCHAR(255) NOT NULL DEFAULT '',
  mb_datetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  mb_email_certify2 VARCHAR(255) NOT NULL DEFAULT '',
  mb_lost_certify VARCHAR(255) NOT NULL DEFAULT '',
  UNIQUE KEY (mb_id)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS member_change_hist (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  req_member VARCHAR(255) NOT NULL DEFAULT '',
  change_info VARCHAR(255) NOT NULL DEFAULT '',
  change_datetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- the textbook edition (검인정) of a school/grade/subject key
CREATE TABLE IF NOT EXISTS gum (
  myid VARCHAR(255) NOT NULL DEFAULT '',
  gum VARCHAR(255) NOT NULL DEFAULT '',
  KEY (myid)
) DEFAULT CHARSET=utf8mb4;

-- sample sentences, listed "order by num"
CREATE TABLE IF NOT EXISTS yemun (
  num INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  myid VARCHAR(255) NOT NULL DEFAULT '',
  young VARCHAR(255) NOT NULL DEFAULT '',
  dan VARCHAR(255) NOT NULL DEFAULT '',
  sang TEXT,
  jung TEXT,
  ha TEXT,
  KEY (myid)
) DEFAULT CHARSET=utf8mb4;

-- invented sample rows (README: "Sample sentences"), under the keys Form_1Start's 이지에듀조회 builds for the
-- default school 경기/투게더: 3학년 1학기 수학 with edition 예시출판, 창체 자율(자치), 행동종합 교과(국어)
INSERT INTO gum (myid, gum) SELECT '경기투게더3수', '예시출판' FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM gum WHERE myid = '경기투게더3수');
INSERT IGNORE INTO yemun (num, myid, young, dan, sang, jung, ha) VALUES
  (1, '경기사랑해요31수학예시출판', '수와 연산', '1. 덧셈과 뺄셈', '세 자리 수의 덧셈과 뺄셈을 정확히 계산하고 그 방법을 말로 설명함.', '세 자리 수의 덧셈과 뺄셈을 계산함.', '도움을 받아 세 자리 수의 덧셈을 함.'),
  (2, '경기사랑해요31수학예시출판', '도형', '2. 평면도형', '선분, 직선, 반직선을 구별하고 주변에서 직각을 찾아 설명함.', '선분과 직선을 구별함.', '도움을 받아 직각을 찾음.'),
  (3, '경기사랑해요31수학예시출판', '수와 연산', '3. 나눗셈', '똑같이 나누는 상황을 나눗셈식으로 나타내고 곱셈과의 관계를 설명함.', '나눗셈식을 쓰고 읽음.', '도움을 받아 물건을 똑같이 나눔.'),
  (4, '경기사랑해요창체자율(자치)', '자치', '', '학급 회의에서 자기 생각을 분명히 말하고 친구의 의견을 존중함.', '학급 회의에 참여하여 의견을 냄.', ''),
  (5, '경기사랑해요창체자율(자치)', '자치', '', '맡은 1인 1역을 책임감 있게 해내어 학급에 도움을 줌.', '맡은 1인 1역을 꾸준히 함.', ''),
  (6, '경기사랑해요행동종합교과(국어)', '국어', '', '글을 끝까지 집중하여 읽고 중심 생각을 자신의 말로 정리함.', '글을 읽고 중심 생각을 찾음.', ''),
  (7, '경기사랑해요행동종합교과(국어)', '국어', '', '겪은 일을 차례대로 자세하게 써서 생각을 잘 전함.', '겪은 일을 차례대로 씀.', '');

CREATE TABLE IF NOT EXISTS TB_CDATA (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  xName VARCHAR(255) NOT NULL DEFAULT '',
  xApply VARCHAR(10) NOT NULL DEFAULT '',
  xWrite VARCHAR(50) NOT NULL DEFAULT '',
  xSido VARCHAR(255) NOT NULL DEFAULT '',
  xSchool VARCHAR(255) NOT NULL DEFAULT '',
  xGrade VARCHAR(255) NOT NULL DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

-- my sentences (Class_YeApi's /api/ye/*); fhak2 'D'/'E'/'M', fsub2 '선별'/'완성', fshare '0'/'1'
CREATE TABLE IF NOT EXISTS tb_ye (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  fmail VARCHAR(255) NOT NULL DEFAULT '',
  fyear VARCHAR(10) NOT NULL DEFAULT '',
  fsido VARCHAR(255) NOT NULL DEFAULT '',
  fschool VARCHAR(255) NOT NULL DEFAULT '',
  fhak VARCHAR(50) NOT NULL DEFAULT '',
  fhak2 VARCHAR(10) NOT NULL DEFAULT '',
  fhaki VARCHAR(50) NOT NULL DEFAULT '',
  fsun INT NOT NULL DEFAULT 0,
  fsub VARCHAR(255) NOT NULL DEFAULT '',
  fsub2 VARCHAR(50) NOT NULL DEFAULT '',
  fsub3 VARCHAR(50) NOT NULL DEFAULT '',
  fyoung VARCHAR(255) NOT NULL DEFAULT '',
  fdan VARCHAR(255) NOT NULL DEFAULT '',
  fye TEXT,
  fye2 TEXT,
  fshare VARCHAR(1) NOT NULL DEFAULT '0',
  lastdate VARCHAR(20) NOT NULL DEFAULT '',
  KEY (fmail, fyear, fhaki, fsub, fsub2)
) DEFAULT CHARSET=utf8mb4;

-- lesson guides shared between schools (reached directly through MySqlConnect, database lanlenix)
CREATE TABLE IF NOT EXISTS tb_tc_data (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  fsido VARCHAR(255) NOT NULL DEFAULT '',
  fschool VARCHAR(255) NOT NULL DEFAULT '',
  fup_name VARCHAR(255) NOT NULL DEFAULT '',
  fup_date VARCHAR(50) NOT NULL DEFAULT '',
  fcham1 TEXT,
  fjun2 TEXT,
  fhit INT NOT NULL DEFAULT 0,
  fgrade VARCHAR(50) NOT NULL DEFAULT '',
  fsub VARCHAR(255) NOT NULL DEFAULT '',
  fso VARCHAR(255) NOT NULL DEFAULT '',
  fjok VARCHAR(50) NOT NULL DEFAULT '',
  ffirst VARCHAR(1) NOT NULL DEFAULT '',
  fonly VARCHAR(1) NOT NULL DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS sms_log (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  received DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  tel VARCHAR(50) NOT NULL DEFAULT '',
  cb VARCHAR(50) NOT NULL DEFAULT '',
  title VARCHAR(255) NOT NULL DEFAULT '',
  msg TEXT,
  rdate VARCHAR(50) NOT NULL DEFAULT '',
  result CHAR(2) NOT NULL DEFAULT '',
  raw TEXT
) DEFAULT CHARSET=utf8mb4;

-- 002's web API (EduApi*.vb): each save as a head row (seq 0, the request's plain fields) and its list's items
-- (seq 1..), JSON in data; k = the key a save replaces; stamp = the share stamp of the save; hits = downloads/views.
CREATE TABLE IF NOT EXISTS edu_doc (
  id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  kind VARCHAR(64) NOT NULL,
  k VARCHAR(600) NOT NULL DEFAULT '',
  seq INT NOT NULL DEFAULT 0,
  data LONGTEXT NOT NULL,
  stamp VARCHAR(255) NOT NULL DEFAULT '',
  hits INT NOT NULL DEFAULT 0,
  updated DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (kind, k(190), seq)
) DEFAULT CHARSET=utf8mb4;

-- class passwords of 002's older screens, through queryvb.php (KPASS as the client writes it)
CREATE TABLE IF NOT EXISTS N_PASS_NEW (
  KSIDO VARCHAR(255) NOT NULL DEFAULT '',
  KSCHOOL VARCHAR(255) NOT NULL DEFAULT '',
  KID VARCHAR(255) NOT NULL DEFAULT '',
  KYEAR VARCHAR(10) NOT NULL DEFAULT '',
  KPASS VARCHAR(255) NOT NULL DEFAULT '',
  KGROUP VARCHAR(255) NOT NULL DEFAULT '',
  KBIGO VARCHAR(255) NOT NULL DEFAULT '',
  KCHANGE VARCHAR(255) NOT NULL DEFAULT '',
  KEY (KSCHOOL(100), KID(100))
) DEFAULT CHARSET=utf8mb4;

-- purchases (licences) of a school and year; empty here: no school has paid
CREATE TABLE IF NOT EXISTS g4_item_order (
  od_id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  regi_number VARCHAR(255) NOT NULL DEFAULT '',
  item_type VARCHAR(255) NOT NULL DEFAULT '',
  sc_type VARCHAR(255) NOT NULL DEFAULT '',
  item_ip VARCHAR(255) NOT NULL DEFAULT '',
  item_serial VARCHAR(255) NOT NULL DEFAULT '',
  school_name VARCHAR(255) NOT NULL DEFAULT '',
  school_area VARCHAR(255) NOT NULL DEFAULT '',
  item_version VARCHAR(10) NOT NULL DEFAULT '',
  KEY (school_area, school_name, item_version)
) DEFAULT CHARSET=utf8mb4;

-- 002 chat (ChatApi.vb): messages per room and scope (sido|school, '' for national rooms), files, pins, reactions,
-- votes, read marks, groups and members, subscriptions to grade/work rooms, reports of messages
CREATE TABLE IF NOT EXISTS chat_msg (
  num BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  scope VARCHAR(255) NOT NULL DEFAULT '',
  room VARCHAR(190) NOT NULL,
  sender_key VARCHAR(255) NOT NULL DEFAULT '',
  sender VARCHAR(255) NOT NULL DEFAULT '',
  content LONGTEXT NOT NULL,
  time DATETIME NOT NULL,
  file_id BIGINT NOT NULL DEFAULT 0,
  file_name VARCHAR(255) NOT NULL DEFAULT '',
  reply_to BIGINT NOT NULL DEFAULT 0,
  reply_sender VARCHAR(255) NOT NULL DEFAULT '',
  reply_text TEXT NOT NULL,
  dept VARCHAR(64) NOT NULL DEFAULT '',
  ver BIGINT NOT NULL DEFAULT 0,
  deleted INT NOT NULL DEFAULT 0,
  deleted_by VARCHAR(255) NOT NULL DEFAULT '',
  edited INT NOT NULL DEFAULT 0,
  updated DATETIME NOT NULL,
  KEY (room, scope, num),
  KEY (sender_key)
) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_file (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255) NOT NULL DEFAULT '', data LONGBLOB NOT NULL) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_pin (scope VARCHAR(255) NOT NULL, room VARCHAR(190) NOT NULL, num BIGINT NOT NULL DEFAULT 0, text TEXT NOT NULL,
  sender VARCHAR(255) NOT NULL DEFAULT '', owner_key VARCHAR(255) NOT NULL DEFAULT '', PRIMARY KEY (scope(190), room)) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_react (num BIGINT NOT NULL, sender_key VARCHAR(255) NOT NULL, emoji VARCHAR(64) NOT NULL, PRIMARY KEY (num, sender_key(190), emoji)) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_vote (num BIGINT NOT NULL, sender_key VARCHAR(255) NOT NULL, opt INT NOT NULL DEFAULT 0, PRIMARY KEY (num, sender_key(190))) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_read (scope VARCHAR(255) NOT NULL, room VARCHAR(190) NOT NULL, sender_key VARCHAR(255) NOT NULL, last_num BIGINT NOT NULL DEFAULT 0,
  PRIMARY KEY (scope(100), room(100), sender_key(100))) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_group (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, scope VARCHAR(255) NOT NULL DEFAULT '', cross_room INT NOT NULL DEFAULT 0,
  title VARCHAR(255) NOT NULL DEFAULT '') DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_member (room VARCHAR(190) NOT NULL, id VARCHAR(255) NOT NULL, PRIMARY KEY (room, id(190))) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_sub (user_key VARCHAR(255) NOT NULL, room VARCHAR(190) NOT NULL, anchor BIGINT NOT NULL DEFAULT 0, PRIMARY KEY (user_key(190), room)) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS chat_report (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, msg_num BIGINT NOT NULL, reason TEXT NOT NULL, reporter_key VARCHAR(255) NOT NULL DEFAULT '',
  note TEXT NOT NULL, status VARCHAR(32) NOT NULL DEFAULT '') DEFAULT CHARSET=utf8mb4;
