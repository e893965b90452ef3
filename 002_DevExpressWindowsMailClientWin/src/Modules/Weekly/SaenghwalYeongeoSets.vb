' Supplies the built-in weekly quiz sets as fixed two-column String(,) tables, where column 0
' holds an English sentence and column 1 its Korean meaning. There is one table for each grade
' band, plus 옛기본 as a last fallback. 학년벌 turns a grade number into one of the three grade tables.
' 기본내용전부 gathers the English column of all four tables into one set. The fields are ReadOnly,
' which only stops reassignment of the field, not writes to its cells. Because 학년벌 hands out the
' shared array itself, a caller that edits an element changes it for every later caller.
Namespace Modules.Weekly

''' <summary>
''' 생활영어 주간퀴즈 출제 세트(_bank.json 에 "출제 세트" 없을 때 기본값).
''' 영어 문장을 제시하면 한국어 뜻을 말한다(정답 = 한국어 뜻).
''' 학년별로 다른 문장. 형식: {영어 문장, 한국어 뜻} 둘.
''' 학년별 다른 풀에 없으면 비우지 말고(시행 중 저장되면 그 학년이 통째 날아감) 아래 "옛기본"으로 채운다.
''' </summary>
Public Module SaenghwalYeongeoSets
    ' 저학년(1~2학년) — 짧고 쉬운 생활 표현
    Public ReadOnly 저학년 As String(,) = {
        {"Hello!", "안녕!"},
        {"Hi! I'm Minsu.", "안녕! 나는 민수야."},
        {"Good morning!", "좋은 아침이에요!"},
        {"Good afternoon!", "안녕하세요! (오후 인사)"},
        {"Good night.", "잘 자요."},
        {"Bye!", "잘 가!"},
        {"See you!", "또 만나!"},
        {"Thank you.", "고마워요."},
        {"You're welcome.", "천만에요."},
        {"I'm sorry.", "미안해요."},
        {"That's OK.", "괜찮아요."},
        {"Excuse me.", "실례합니다."},
        {"Yes, please.", "네, 주세요."},
        {"No, thank you.", "아니요, 괜찮아요."},
        {"How are you?", "잘 지내요?"},
        {"I'm fine.", "잘 지내요."},
        {"I'm happy.", "나는 기뻐요."},
        {"I'm sad.", "나는 슬퍼요."},
        {"What's your name?", "이름이 뭐예요?"},
        {"My name is Jina.", "내 이름은 지나예요."},
        {"Nice to meet you.", "만나서 반가워요."},
        {"How old are you?", "몇 살이에요?"},
        {"I'm eight years old.", "여덟 살이에요."},
        {"Let's play!", "같이 놀자!"},
        {"Let's go!", "가자!"},
        {"Come here.", "이리 와."},
        {"Sit down, please.", "앉아 주세요."},
        {"Stand up, please.", "일어서 주세요."},
        {"Look at me.", "나를 보세요."},
        {"Listen carefully.", "잘 들어요."},
        {"Good job!", "잘했어요!"},
        {"Great!", "훌륭해요!"},
        {"I like apples.", "나는 사과를 좋아해요."},
        {"I don't like it.", "나는 그거 안 좋아해요."},
        {"I can swim.", "나는 수영할 수 있어요."},
        {"I can't fly.", "나는 날 수 없어요."},
        {"It's a book.", "그것은 책이에요."},
        {"What is this?", "이것은 뭐예요?"},
        {"What color is it?", "무슨 색이에요?"},
        {"It's blue.", "파란색이에요."},
        {"How many apples?", "사과가 몇 개예요?"},
        {"It's sunny today.", "오늘은 맑아요."},
        {"It's raining.", "비가 와요."},
        {"I'm hungry.", "배고파요."},
        {"I'm thirsty.", "목말라요."},
        {"Wash your hands.", "손을 씻어요."},
        {"Be careful!", "조심해!"},
        {"Help me, please.", "도와주세요."},
        {"Here you are.", "여기 있어요."},
        {"Have a nice day!", "좋은 하루 보내요!"}
    }

    ' 중학년(3~4학년)
    Public ReadOnly 중학년 As String(,) = {
        {"Good morning!", "좋은 아침이에요!"},
        {"Thank you very much.", "정말 고맙습니다."},
        {"Nice to meet you.", "만나서 반가워요."},
        {"How are you today?", "오늘 기분 어때요?"},
        {"See you tomorrow.", "내일 봐요."},
        {"Excuse me.", "실례합니다."},
        {"I'm sorry.", "미안해요."},
        {"You're welcome.", "천만에요."},
        {"Have a nice day!", "좋은 하루 보내세요!"},
        {"Can you help me?", "저를 도와줄 수 있어요?"},
        {"What time is it?", "몇 시예요?"},
        {"Let's play together.", "우리 같이 놀자."},
        {"Be careful.", "조심하세요."},
        {"Good job!", "잘했어요!"},
        {"I like it.", "마음에 들어요."},
        {"Don't worry.", "걱정하지 마세요."},
        {"Take care.", "몸 조심하세요."},
        {"Congratulations!", "축하합니다!"},
        {"That's a good idea.", "좋은 생각이에요."},
        {"See you next week.", "다음 주에 봐요."},
        {"May I come in?", "들어가도 될까요?"},
        {"May I go to the restroom?", "화장실에 가도 될까요?"},
        {"Can I borrow your pencil?", "연필 좀 빌릴 수 있을까?"},
        {"Sure, here you are.", "물론이지, 여기 있어."},
        {"What day is it today?", "오늘 무슨 요일이에요?"},
        {"It's Friday.", "금요일이에요."},
        {"What's your favorite subject?", "가장 좋아하는 과목이 뭐예요?"},
        {"I like P.E.", "나는 체육을 좋아해요."},
        {"How's the weather?", "날씨가 어때요?"},
        {"It's cloudy.", "흐려요."},
        {"Where is my bag?", "내 가방이 어디 있지?"},
        {"It's on the desk.", "책상 위에 있어요."},
        {"Whose book is this?", "이 책은 누구 거예요?"},
        {"It's mine.", "그것은 내 거예요."},
        {"What are you doing?", "뭐 하고 있어요?"},
        {"I'm reading a book.", "책을 읽고 있어요."},
        {"Do you like music?", "음악을 좋아해요?"},
        {"Yes, I do.", "네, 좋아해요."},
        {"Let's clean the classroom.", "교실을 청소하자."},
        {"Line up, please.", "줄을 서 주세요."},
        {"Raise your hand.", "손을 들어요."},
        {"Open your book.", "책을 펴세요."},
        {"Close the door, please.", "문을 닫아 주세요."},
        {"Hurry up!", "서둘러!"},
        {"Watch out!", "조심해!"},
        {"I'm so excited.", "정말 신나요."},
        {"That sounds fun.", "재미있겠다."},
        {"Long time no see.", "오랜만이에요."},
        {"Good luck!", "행운을 빌어요!"},
        {"Cheer up!", "힘내요!"}
    }

    ' 고학년(5~6학년) — 조금 더 긴 표현
    Public ReadOnly 고학년 As String(,) = {
        {"How's it going?", "어떻게 지내?"},
        {"Pretty good. How about you?", "꽤 좋아. 너는 어때?"},
        {"What did you do last weekend?", "지난 주말에 뭐 했어?"},
        {"I went camping with my family.", "가족과 캠핑을 갔어."},
        {"What are you going to do this weekend?", "이번 주말에 뭐 할 거야?"},
        {"I'm going to visit my grandparents.", "조부모님을 뵈러 갈 거야."},
        {"What do you want to be in the future?", "커서 무엇이 되고 싶어?"},
        {"I want to be a scientist.", "과학자가 되고 싶어."},
        {"What's your dream?", "네 꿈은 뭐야?"},
        {"May I take your order?", "주문하시겠어요?"},
        {"I'd like a sandwich, please.", "샌드위치 주세요."},
        {"How much is it?", "얼마예요?"},
        {"It's five dollars.", "5달러예요."},
        {"Can I try it on?", "입어 봐도 될까요?"},
        {"What size do you wear?", "어떤 치수를 입으세요?"},
        {"How can I get to the museum?", "박물관에 어떻게 가나요?"},
        {"Go straight and turn left.", "곧장 가다가 왼쪽으로 도세요."},
        {"It's next to the bank.", "은행 옆에 있어요."},
        {"How long does it take?", "얼마나 걸려요?"},
        {"It takes ten minutes.", "10분 걸려요."},
        {"What's wrong?", "무슨 일이야?"},
        {"I have a headache.", "머리가 아파요."},
        {"You should see a doctor.", "병원에 가 보는 게 좋겠어."},
        {"Get well soon.", "빨리 나아."},
        {"Could you say that again?", "다시 말씀해 주시겠어요?"},
        {"Could you speak more slowly?", "좀 더 천천히 말씀해 주시겠어요?"},
        {"What does this word mean?", "이 단어는 무슨 뜻이에요?"},
        {"How do you spell it?", "철자가 어떻게 되나요?"},
        {"I agree with you.", "네 말에 동의해."},
        {"I don't think so.", "나는 그렇게 생각하지 않아."},
        {"That's a good point.", "좋은 지적이야."},
        {"What do you think?", "너는 어떻게 생각해?"},
        {"In my opinion, it's too early.", "내 생각에는 너무 일러."},
        {"Why don't we ask the teacher?", "선생님께 여쭤보는 게 어때?"},
        {"That's exactly what I mean.", "그게 바로 내 말이야."},
        {"It's up to you.", "네가 결정해."},
        {"It doesn't matter.", "상관없어."},
        {"I can't wait!", "정말 기대돼!"},
        {"It's worth a try.", "시도해 볼 만해."},
        {"Take your time.", "천천히 해."},
        {"I'm proud of you.", "네가 자랑스러워."},
        {"Thanks for your help.", "도와줘서 고마워."},
        {"It was my pleasure.", "천만에, 내가 좋아서 한 걸."},
        {"I'm looking forward to it.", "그것을 기대하고 있어."},
        {"Let me think about it.", "생각 좀 해 볼게."},
        {"Practice makes perfect.", "연습이 완벽을 만든다."},
        {"Better late than never.", "늦더라도 안 하는 것보다 낫다."},
        {"Where there is a will, there is a way.", "뜻이 있는 곳에 길이 있다."},
        {"Don't judge a book by its cover.", "겉만 보고 판단하지 마라."},
        {"Actions speak louder than words.", "행동이 말보다 힘이 세다."}
    }

    ' 옛 형식 기본(최후 대체용) — 전 학년 풀에도 없을 때만 사용
    Public ReadOnly 옛기본 As String(,) = {
        {"Good morning!", ""}, {"Thank you very much.", ""}, {"Nice to meet you.", ""},
        {"How are you today?", ""}, {"See you tomorrow.", ""}, {"Excuse me.", ""},
        {"I'm sorry.", ""}, {"You're welcome.", ""}, {"Have a nice day!", ""},
        {"Can you help me?", ""}, {"What time is it?", ""}, {"Let's play together.", ""},
        {"Be careful.", ""}, {"Good job!", ""}, {"I like it.", ""},
        {"Don't worry.", ""}, {"Take care.", ""}, {"Congratulations!", ""},
        {"That's a good idea.", ""}, {"See you next week.", ""}
    }

    ''' <summary>
    ''' Picks a table by upper bounds only, checked in order. Any value up to 2, including 0 or a
    ''' negative number, gives 저학년; 3 or 4 gives 중학년; anything above 4, such as 5, 6 or even 9,
    ''' gives 고학년. 옛기본 is never returned here.
    ''' </summary>
    Public Function 학년벌(hak As Integer) As String(,)
        ' For example, hak = 2 stops here and returns the lower-grade table; hak = 1 and hak = -3
        ' do the same.
        If hak <= 2 Then Return 저학년
        ' Reached only when hak is above 2, so this test in effect covers 3 and 4; hak = 4 returns
        ' the middle table and hak = 5 falls through.
        If hak <= 4 Then Return 중학년
        Return 고학년
    End Function

    ''' <summary>기본 세트에 내장된 모든 영어 문장(_bank.json 뒷정리용).</summary>
    Public Function 기본내용전부() As HashSet(Of String)
        ' A HashSet keeps each sentence once. "Good morning!" appears in 저학년, 중학년 and 옛기본 but is
        ' stored a single time, and the False that Add returns for a repeat is ignored. The
        ' default string comparer is ordinal and case-sensitive, so sentences differing only in
        ' case or punctuation count as different.
        Dim 집합 As New HashSet(Of String)
        ' 옛기본 is included with the three grade tables so that its sentences also count as built-in
        ' content. The order of the tables does not change the resulting set.
        Dim 세트들 = {저학년, 중학년, 고학년, 옛기본}
        ' Each element of 세트들 is a whole two-dimensional table, so the inner loop walks that
        ' table's rows.
        For Each 세트 In 세트들
            ' GetLength(0) is the row count, and the For bound below is inclusive, so one is
            ' subtracted. For 옛기본's 20 rows this gives 19, and rows 0 through 19 are read. A table
            ' with no rows would give -1, and the loop body would not run.
            Dim 줄수 = 세트.GetLength(0) - 1
            ' Only column 0, the English sentence, is added; the Korean meaning in column 1 is
            ' never part of the set.
            For r As Integer = 0 To 줄수
                집합.Add(세트(r, 0))
            Next
        Next
        ' A new set is built on every call, so a caller may add to it or remove from it without
        ' affecting the tables or later calls.
        Return 집합
    End Function
End Module
End Namespace
