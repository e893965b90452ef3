Option Explicit On
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Web
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters
Imports System.Drawing
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Reflection.Emit
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Data.SqlClient
Imports UxEditor
Imports System.Web.Script.Serialization
Imports System.Net.Mail

Module Module_Main
#Region "↓ Transparent 설정관련 API"
	''' <summary>
	''' Win32 power-broadcast message number and three of its event codes, for comparison against a
	''' window message and its wParam.
	''' </summary>
	Public Const WM_POWERBROADCAST As Integer = &H218
	Public Const PBT_APMRESUMESUSPEND As Integer = &H7
	Public Const PBT_APMSUSPEND As Integer = &H4
	Public Const PBT_APMQUERYSUSPEND As Integer = &H0

	''' <summary>
	''' Takes one of the PROCESS_DPI_AWARENESS values declared further down, passed through
	''' unchanged.
	''' </summary>
	Declare Function SetProcessDpiAwareness Lib "shcore.dll" (ByVal Value As PROCESS_DPI_AWARENESS) As Integer
	''' <summary>
	''' ANSI variant with a string lpvParam; DisplayWallPaper calls it with action 20 and a
	''' wallpaper path.
	''' </summary>
	Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
	Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
	Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
	Declare Function FlashWindow Lib "user32" (ByVal Hwnd As Integer, ByVal bInvert As Integer) As Integer

	''' <summary>
	''' Used by ControlDrag and ControlResize to send a synthetic non-client mouse-down to a window.
	''' </summary>
	Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
	Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
	''' <summary>
	''' Passing -1 for both sizes asks Windows to trim the process working set; see ReduceMemory.
	''' </summary>
	Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean
#End Region

	'↓키보드 누르는 것 체크 (GetAsyncKeyState 를 사용한 함수 ) 기능: 키보드 동작 확인하는 API
	Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
	'↓창이동 (ReleaseCapture 를 사용한 함수 ) 기능: 마우스를 잡고 창을 이동시키는 API
	Declare Function ReleaseCapture Lib "user32" () As Integer

	Public IsConnect As Boolean = False
	Public Totalcount As Integer = 0
	''' <summary>
	''' Read from the assembly version once, when the module first initializes.
	''' </summary>
	Public MessengerVersion As String = My.Application.Info.Version.ToString()
	Public MySqlConnect As String = ""
	Public CompanyWebSite As String = "www.eduportal.example"
	Public Myver As String = "250527"
	Public Myverdate As String = " 업데이트일자 : 2025-05-27"
	Public MyverdateT As String = " 업데이트일자 : 2025-05-27"

	''' <summary>
	''' Four-digit year taken when the module first initializes; it is not refreshed while the
	''' program keeps running.
	''' </summary>
	Public 적용년도 As String = Format(Now, "yyyy")
	Public 적용학기 As String = ""
	Public 적용과목교 As String = ""
	Public 적용과목창 As String = ""
	Public 적용과목행 As String = ""
	Public 적용과목 As String = ""
	Public 적용과목2 As String = ""
	Public 샘플예문종류 As String = "quarivio"
	Public 과거학년 As String = ""
	Public 과거년도 As String
	Public 대분류 As String = "교과"
	Public 중분류행동 As String = ""
	Public 중분류창체 As String = ""

	Public 시도명 As String = ""
	Public 학교명 As String = ""
	Public 일정관리그룹명 As String = ""
	Public 내아이디 As String = ""
	Public 내학년 As String = ""
	Public 이지에듀아이디 As String = ""
	Public 내메일 As String = ""
	Public 내그룹 As String = ""
	Public 우리학년 As String = ""
	Public 알리미등록학교 As String = ""
	Public 알리미아이디존재 As Boolean = False

	Public 확장자 As String = ""
	Public Database As New Class_Database


	Public xData As New Class_Data
	Public xDataMdb As New Class_Mdb
	Public xData_Safe As New Class_Data_Safe
	Public sqlUrl As String
	Public sql As String
	''' <summary>
	''' Built once at module initialization, so the 서버 registry override applies as it stood at that
	''' moment; a later registry change does not move this address until the program restarts.
	''' </summary>
	Public sqlLoginUrl As String = 서버("https://eduportal.example/inf_api/")

	' Every server address the code names goes through 서버: the registry value 서버주소 (for example
	' "http://127.0.0.1:8099") takes the place of the address's scheme, host and port; empty keeps it as written.
	Public Function 서버(ByVal url As String) As String
		' A missing value yields "" through the third argument, and the next line then returns url
		' untouched.
		Dim s As String = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "서버주소", "")
		If s = "" Then Return url
		' Uri.GetLeftPart(Authority) gives the scheme, host and any port of url; cutting that many
		' characters leaves only the path and query, which are appended to the registry value with
		' its trailing slashes removed, so exactly one slash remains at the join. A relative url
		' makes New Uri throw.
		Return s.TrimEnd("/"c) & url.Substring(New Uri(url).GetLeftPart(UriPartial.Authority).Length)
	End Function
	Public wurl As String = ""


	''' <summary>
	''' String table with 1001 rows (0 to 1000) and 6 columns (0 to 5).
	''' </summary>
	Public HwpDict(1000, 5) As String
	Public 사용권한 As String = ""
	Public 메모파일다운 As Boolean = False
	Public 메인에서출발 As Boolean = False
	Public 업다운폼 As String = ""
	Public 한글문서폼 As String = ""
	Public 최근문서변경 As Boolean = False
	Public 투클시작점 As String = ""
	Public 내예문시작점 As String = ""
	Public 등록단체명 As String
	Public 이지에듀설치경로 As String = ""
	Public 시간표경로 As String = ""
	Public 시수표경로 As String = ""
	Public 교육과정구분 As String = ""
	Public 교육과정구분임시 As String = ""
	Public 가정통신파일열기 As Boolean = True
	Public 스타트폼 As String = ""
	Public 프로그램스타트 As String = ""
	Public 알림장쪽윤곽 As Boolean = False
	Public 실행중인폼 As String = ""
	Public 이전주소 As String = ""
	Public 엣지사용여부 As Boolean = True
	Public 투클적용시간표 As String = ""
	Public 투클알림장데이터 As String = ""
	Public 투클수업동학년만 As Boolean = False

	Public Rrow2 As Integer = 0
	Public Ccol2 As Integer = 0
	Public Rrow1 As Integer = 0
	Public Ccol1 As Integer = 0

	Public eRrow2 As Integer = 0
	Public eCcol2 As Integer = 0
	Public eRrow1 As Integer = 0
	Public eCcol1 As Integer = 0

	Public eRrow As Integer = 0
	Public eCcol As Integer = 0

	Public Linkclicked As Boolean = False

	Public 로그인여부 As Boolean = False
	Public 투글로그인여부 As Boolean = False
	Public 공유저장방법 As String = ""
	Public 투클준비물보이기 As Boolean = True
	Public 투클수업안내보이기 As Boolean = True
	Public 투클커맨드라인 As String = ""
	Public 알리미로그인여부 As Boolean = False
	Public 알리미로그인아이디 As String = ""
	Public 알리미로그인서버아이디 As String = ""
	Public 알리미로그인서버비밀번호 As String = ""
	Public 내예문공유취소가능날짜 As String = ""
	Public 공행기유형 As String
	Public Hwp양식 As String
	Public Hwp처음요일머지 As String
	Public 휴가시작일 As Date
	Public 휴가종료일 As Date
	Public 전직원출근일 As Date
	Public 일학기종료일 As String
	Public 경영알리미적용 As String

#Region "↓여기서부터 이지에듀투게더 원본 변수 및 함수"
	Public AdminGroupColor As Color = Color.FromArgb(64, 167, 156)
	Public IsAdmin As Boolean = False
	Public MaxDialogUser As Integer = 30 '다이알로그 박스 최대 수용 유저숫자(서버가 지움..)

	''' <summary>
	''' Keyed by "U" followed by the user's ID, as GetUserInfo looks it up; each node's Tag holds
	''' that user's UserInfoType.
	''' </summary>
	Public CompanyTreeNodeList As New Dictionary(Of String, TreeNode)
	Public PrivateTreeNodeList As New ArrayList
	Public FavoriteTreeNodeList As New ArrayList
	Public TreeViewUserType As Boolean '트리뷰의 유저 타입을 설정 한다. ( False 이면 아이디 Ture 이면 이름을 보여준다. )

	Public MemoSendList As New ArrayList
	Public MemoReceiveList As New ArrayList
	''' <summary>
	''' BindingList raises ListChanged on each add or remove, so controls bound to these lists
	''' refresh without extra calls.
	''' </summary>
	Public ReceiveMemoList As New BindingList(Of MemoInfoType)
	Public SendMemoList As New BindingList(Of MemoInfoType)
	Public ReserveMemoList As New BindingList(Of MemoInfoType)
	Public DialogList As New BindingList(Of DialogBoxType)
	Public LinkList As New BindingList(Of LinkInfoType)
	Public TempLinkList As New BindingList(Of LinkInfoType)
	Public MyInfo As MyInfoType
	Public EnvironmentInfo As EnvironmentInfoType
	''' <summary>
	''' Declared without bounds; ReadEnvironmentInfo writes elements (0,0) and (0,1), so the array
	''' must be dimensioned with ReDim before that call or those writes throw.
	''' </summary>
	Public MiniDialogBoxList(,) As Integer
	Public LogoutProcessFlag As Boolean
	''' <summary>
	''' Each of these parallel arrays has 151 slots, indices 0 to 150.
	''' </summary>
	Public MemoSendUserName(150) As String
	Public MemoSendUserId(150) As String
	Public MemoSendUserIdName(150) As String
	Public MemoSendUserPoName(150) As String
	Public MemoSendUserList As String
	Public UpdateFlag As Boolean = True

	''' <summary>
	''' Last cursor position seen by MouseCheck; both start at 0.
	''' </summary>
	Public PrevMouseX As Long
	Public PrevMouseY As Long

	Public TimerWaitFlag As Boolean
	Public LoginCancelFlag As Boolean
	Public ReLoginFlag As Boolean
	Public UserListCloseFlag As Boolean
	Public ExtraServicePortNo As Integer
	Public SearchIndex As Integer
	Public SearchData As String
	Public WallPaper As String
	Public RegistPort As Boolean
	Public ServerSchoolName As String
	Public FullSchoolName As String

	Public MessengerServerIP As String
	Public MessengerServerPortNo As Integer
	Public MessengerServerPortNoWeb As Integer
	Public MessengerServerIPSch As String
	Public MessengerServerIPWeb As String

	Public UserinGroup As String
	Public IsExtendDestinationID As String
	Public IsExtendGuID As String


	''' <summary>
	''' Shared by EncryptData and DecryptData; its Key and IV are assigned in ReadEnvironmentInfo,
	''' which must therefore run before stored values are encrypted or decrypted.
	''' </summary>
	Public DES As New DESCryptoServiceProvider
	''' <summary>
	''' These eight bytes are used for both the key and the IV; DES takes exactly 8 bytes for each.
	''' </summary>
	Public DESKey() As Byte = System.Text.Encoding.ASCII.GetBytes("ABCDEFGH")
	Public DisplayFont As New Font("굴림", 9)
	Public DisplayColor As System.Drawing.Color = Color.FromArgb(0, 0, 0)

	Public 인증될서버 As String
	Public 임시서버 As String
	Public 학교등록번호 As String
	''' <summary>
	''' Lock object for GetPortNo, so that two threads never scan the port tables at the same time.
	''' </summary>
	Public PortLock As New Object
	Public IsVideoAudio As Boolean = False '비디오오디오창의 열림 상태
	Public IsRemoteControl As Boolean = False '원격지원창의 열림 상태

	Public Structure CalendarType
		Public Sunday As String
		Public Monday As String
		Public Tueday As String
		Public Wedday As String
		Public Thuday As String
		Public Friday As String
		Public Satday As String
		Public SundayData As Integer
		Public MondayData As Integer
		Public TuedayData As Integer
		Public WeddayData As Integer
		Public ThudayData As Integer
		Public FridayData As Integer
		Public SatdayData As Integer
	End Structure

	Public Structure DialogBoxType
		Public DialogID As String
		Public DialogUserID As String
		Public DialogUser As String
		Public DialogTitle As String
		Public DialogDate As String
		Public DialogData As String
	End Structure

	Public Structure EnvironmentInfoType
		Public TogetherView As Boolean
		Public LoginIDSaveFlag As Boolean
		Public AutoStart As Boolean
		Public AutoOrgnExpandAll As Boolean
		Public AutoLogin As Boolean
		Public DoubleClickProcess As Integer
		Public UserViewType As Integer
		Public ToolTipViewType_UserPart As Boolean
		Public ToolTipViewType_UserID As Boolean
		Public ToolTipViewType_UserName As Boolean
		Public ToolTipViewType_UserTel As Boolean
		Public ToolTipViewType_UserHP As Boolean
		Public MemoReceiveCheck As Boolean
		Public FileReceivePath As String
		Public MemoReceiveType As Integer
		Public MemoReceiveHideFlag As Boolean
		Public MemoReceiveHideSecond As Integer
		Public AlarmWindowHideFlag As Boolean
		Public AlarmWindowHideSecond As Integer
		Public UserLoginAlarm As Boolean
		Public DialogAlarm As Boolean
		Public WaitFlag As Boolean
		Public WaitFlagMinute As Integer
		Public AlarmWaveEffect As Boolean
		Public DialogEndProcess As Integer
		Public CompanyGroupNicknameView As Boolean
		Public PrivateGroupNicknameView As Boolean
		Public FontInfo As String
		Public FontColor As Integer
		Public AlwaysOnTopFlag As Boolean
		Public VideoCaptureDevice As String
		Public AudioCaptureDevice As String
		Public AudioOutputDevice As String
		Public Resolution As String
		Public WeekendFlag As Boolean
		Public WebServerUsing As Boolean
		Public SidoName As String
		Public SchoolName As String
		Public SchoolResiNumber As String
		Public FullSchoolName As String
	End Structure

	Public Structure ProcessInfoType
		Dim ProcessClass As Object
		Dim ProcessBuffer As String
	End Structure

	'Memo Structure
	Public Structure MemoInfoType
		Public MemoID As String
		Public Sender As String
		Public SenderID As String
		Public FileName As String
		Public ReceiveTime As String
		Public MemoTitle As String
		Public MemoData As String
		Public FontInfo As System.Drawing.Font
		Public FontColor As System.Drawing.Color
		Public ReadCheck As Integer
		Public ReceiveList As String
	End Structure

	Public Structure FileOpenInfoType
		Public IsUse As Boolean
		Public FileName As String
		Public OpenIndex As Integer
	End Structure


	Public Structure MyInfoType
		Public LoginID As String
		Public LoginPassword As String
		Public LoginName As String
		Public Position As String
		Public NickName As String
		Public PhotoImage As String
		Public Phone As String
		Public HP As String
		Public Part As String
		Public LoginFlag As Boolean
		Public LoginState As Integer
	End Structure

	Public Structure LinkInfoType
		Public ID As String
		Public Name As String
		Public URL As String
	End Structure

	Public Structure PlanType
		Public ID As String
		Public Year As String
		Public Month As String
		Public Day As String
		Public UserID As String
		Public UserName As String
		Public UserPart As String
		Public DeData As String
		Public Data As String
		Public wData As String
		Public ChumFile As String
		Public Type As String
		Public 요일 As String
	End Structure

	''' <summary>
	''' Values of this type sit in TreeNode.Tag and are read back with CType in GetUserInfo and
	''' GetLastUserIndex.
	''' </summary>
	Public Structure UserInfoType
		Public LoginID As String
		Public LoginName As String
		Public Position As String
		Public NickName As String
		Public Phone As String
		Public HP As String
		Public Part As String
		Public LoginState As Integer '0 Not Login 1 Login 2...
		Public LoginCount As Integer
		Public TotalCount As Integer
		Public CompanyGroupNode As TreeNode
		Public PrivateGroupNode As TreeNode
		Public PrivateUserIP As String
		Public PrivateUserPort As Integer
	End Structure

	''' <summary>
	''' Numeric values match those of the Windows shcore enumeration, because they are passed as-is
	''' to SetProcessDpiAwareness.
	''' </summary>
	Public Enum PROCESS_DPI_AWARENESS
		Process_DPI_Unaware = 0
		Process_System_DPI_Aware = 1
		Process_Per_Monitor_DPI_Aware = 2
	End Enum

	''' <summary>
	''' Lets a borderless form be dragged: after the mouse capture is released, it sends
	''' WM_NCLBUTTONDOWN (&amp;HA1) with hit-test 2, the caption, so Windows runs its own move loop
	''' as if the title bar had been grabbed. Call it from a MouseDown handler while the button is
	''' still held; any error is swallowed.
	''' </summary>
	Public Sub ControlDrag(ByVal Handle As Integer)
		Try
			Call ReleaseCapture()
			Call SendMessage(Handle, &HA1, 2, 0)
		Catch
		End Try
	End Sub

	''' <summary>
	''' Same technique as ControlDrag, but hit-test 17 is the bottom-right sizing corner, so Windows
	''' starts an interactive resize from that corner.
	''' </summary>
	Public Sub ControlResize(ByVal Handle As Integer)
		Try
			Call ReleaseCapture()
			Call SendMessage(Handle, &HA1, 17, 0)
		Catch
		End Try
	End Sub

	''' <summary>
	''' Shows a modal Form_MessageBox. Prompt is split on the literal two characters backslash and
	''' n, not on a line break, and only the first two pieces are shown: "A\nB\nC" puts A on the
	''' first label and B on the second, and C is not shown. Color1 "1" turns the title bar green;
	''' any other value leaves the form's default colour.
	''' </summary>
	Public Sub ShowMessageBox(ByVal Title As String, ByVal Prompt As String, Optional ByVal CloseFlag As Boolean = True, Optional ByVal Color1 As String = "")
		Dim MessageBoxForm As Form_MessageBox = New Form_MessageBox
		Dim DescriptionData As String()

		With MessageBoxForm
			.AutoCloseFlag = CloseFlag
			.Text = Title
			.Label_Title.Text = Title
			DescriptionData = Split(Prompt, "\n")
			If DescriptionData.Length = 1 Then
				.Description_Label1.Text = DescriptionData(0)
				.Description_Label2.Text = ""
			Else
				.Description_Label1.Text = DescriptionData(0)
				.Description_Label2.Text = DescriptionData(1)
			End If

			If Color1 = "1" Then
				.PictureBox_Title.BackColor = Color.Green
			End If

			.ShowDialog()
		End With
	End Sub

	''' <summary>
	''' Like ShowMessageBox, but the whole prompt goes unsplit into a rich text box, so real line
	''' breaks display as typed; CloseFlag defaults to False here instead of True.
	''' </summary>
	Public Sub ShowMsgBox(ByVal Title As String, ByVal Prompt As String, Optional ByVal CloseFlag As Boolean = False, Optional ByVal Color1 As String = "")
		Dim MessageBoxForm As Form_MsgBox = New Form_MsgBox

		With MessageBoxForm
			.AutoCloseFlag = CloseFlag
			.Text = Title
			.Label_Title.Text = Title
			.RichTextBox1.Text = Prompt

			If Color1 = "1" Then
				.PictureBox_Title.BackColor = Color.Green
			End If

			.ShowDialog()
		End With
	End Sub

	''' <summary>
	''' Modal question dialog with no declared return type, so it returns Object: whatever the
	''' form's Result holds once ShowDialog returns. ExFlag relabels the two buttons as save and
	''' don't-save. Prompt splitting follows the same two-piece rule as ShowMessageBox.
	''' </summary>
	Public Function ShowQuestionBox(ByVal Title As String, ByVal Prompt As String, Optional ByVal ExFlag As Boolean = False)
		Dim QuestionBoxForm As Form_QuetionBox = New Form_QuetionBox
		Dim DescriptionData As String()

		With QuestionBoxForm
			.Text = Title
			.Label_Title.Text = Title
			DescriptionData = Split(Prompt, "\n")
			If DescriptionData.Length = 1 Then
				.Description_Label1.Text = DescriptionData(0)
				.Description_Label2.Text = ""
			Else
				.Description_Label1.Text = DescriptionData(0)
				.Description_Label2.Text = DescriptionData(1)
			End If
			If ExFlag Then
				.Ok_Button.Text = "저장"
				.Close_Button.Text = "저장안함"
			Else
				.Ok_Button.Text = "예"
				.Close_Button.Text = "취소"
			End If
			.ShowDialog()
			Return .Result
		End With
	End Function

	''' <summary>
	''' Same button labelling and Result return as ShowQuestionBox, but the prompt is shown whole in
	''' a rich text box.
	''' </summary>
	Public Function ShowConfirmBox(ByVal Title As String, ByVal Prompt As String, Optional ByVal ExFlag As Boolean = False)
		Dim MessageBoxForm As Form_ConfirmBox = New Form_ConfirmBox()

		With MessageBoxForm
			.Text = Title
			.Label_Title.Text = Title
			.RichTextBox1.Text = Prompt
			If ExFlag Then
				.Ok_Button.Text = "저장"
				.Close_Button.Text = "저장안함"
			Else
				.Ok_Button.Text = "예"
				.Close_Button.Text = "취소"
			End If

			.ShowDialog()
			Return .Result
		End With
	End Function

	Public Function GetUserInfo(ByVal UserID As String) As UserInfoType
		Dim UserInfo As New UserInfoType

		' ContainsKey comes before the indexer so that an unknown ID returns the placeholder below
		' instead of raising KeyNotFoundException.
		If CompanyTreeNodeList.ContainsKey("U" & UserID) Then
			Return CType(CompanyTreeNodeList("U" & UserID).Tag, UserInfoType)
		Else
			' The other fields of this placeholder keep their defaults (Nothing, 0, False).
			UserInfo.LoginName = "ID없음"
			UserInfo.Position = "없음"
			Return UserInfo
		End If
	End Function

	Public Sub SetAlwaysOnTop(ByVal Flag As Boolean)
	End Sub

	''' <summary>
	''' Builds a window Region from a bitmap by treating one colour as transparent: magenta
	''' (255,0,255) by default, white when IsWhite is True. Each row is scanned left to right, and
	''' every run of other pixels becomes a rectangle one pixel tall that is unioned into the
	''' region. Returns Nothing for a null image and an empty region when every pixel has the key
	''' colour.
	''' </summary>
	Public Function GetRegion(ByVal Image As Bitmap, Optional ByVal IsWhite As Boolean = False) As Region
		Dim MyRegion As New Region
		Dim Pixel As Color
		Dim Rect As New Rectangle(0, 0, 0, 0)
		Dim InRegion As Boolean = False

		Dim X As Integer = 0
		Dim Y As Integer = 0

		If Image Is Nothing Then
			Return Nothing
		End If

		If IsWhite Then
			Pixel = Color.FromArgb(255, 255, 255)
		Else
			Pixel = Color.FromArgb(255, 0, 255)
		End If

		MyRegion.MakeEmpty()

		' Example on a 5-pixel row key,A,A,key,A: a run opens at X=1 and closes at X=3 with width
		' 3-1=2; a new run opens at X=4 and is closed after the row with width 5-4=1.
		While Y <> Image.Height
			X = 0
			While Not X = Image.Width
				If Not InRegion Then
					' The match is on the full ARGB value, so a pixel with the key's RGB but a
					' different alpha counts as part of the region.
					If Not (Image.GetPixel(X, Y) = Pixel) Then
						InRegion = True
						Rect.X = X
						Rect.Y = Y
						Rect.Height = 1
					End If
				Else
					If Image.GetPixel(X, Y) = Pixel Then
						InRegion = False
						' Width runs up to the first key pixel, and that pixel itself is excluded.
						Rect.Width = X - Rect.X
						MyRegion.Union(Rect)
					End If
				End If
				X = X + 1
			End While
			' Closes a run that is still open at the row's end, so it is not carried into the next
			' row with a stale Rect.Y.
			If InRegion Then
				InRegion = False
				Rect.Width = Image.Width - Rect.X
				MyRegion.Union(Rect)
			End If
			Y = Y + 1
		End While

		Return MyRegion
	End Function

	''' <summary>
	''' Polls virtual-key codes 1 through 222 and returns True on the first code whose
	''' GetAsyncKeyState result is -32767 (&amp;H8001: high bit for down, low bit for pressed since
	''' the previous query). A key held since an earlier poll reports -32768 and is not counted, so
	''' this detects fresh presses between calls rather than keys that stay held.
	''' </summary>
	Public Function KeyBoardCheck() As Boolean
		Dim Cnt As Integer = 1
		Dim RetVal As Integer
		Do
			Try '윈세븐에서 비정상종료 되는 것을 막기 위해 예외를 무시한다
				' If the call throws, RetVal keeps the value from the previous code, and before
				' any success that value is 0.
				RetVal = GetAsyncKeyState(Cnt)
			Catch
			End Try
			If RetVal = -32767 Then
				Return True
			End If
			Cnt += 1
		Loop Until Cnt > 222
		Return False
	End Function

	''' <summary>
	''' Returns True when the cursor has moved since the last call and stores the new position; the
	''' first call returns True unless the cursor sits at 0,0.
	''' </summary>
	Public Function MouseCheck() As Boolean
		Dim Pos As System.Drawing.Point = Cursor.Position

		If (PrevMouseX = Pos.X And PrevMouseY = Pos.Y) Then
			Return False
		End If
		PrevMouseX = Pos.X
		PrevMouseY = Pos.Y

		Return True
	End Function

	''' <summary>
	''' Forces a full collection and waits for finalizers before asking Windows to trim the working
	''' set, so memory freed by the collector can be released as well; errors are ignored.
	''' </summary>
	Public Sub ReduceMemory()
		Dim CurrentProcess As Process
		Try
			Call GC.Collect()
			Call GC.WaitForPendingFinalizers()
			CurrentProcess = Process.GetCurrentProcess()
			Call SetProcessWorkingSetSize(CurrentProcess.Handle, -1, -1)
		Catch
		End Try
	End Sub

	''' <summary>
	''' Loads settings from the current user's registry into EnvironmentInfo, MyInfo and the
	''' messenger server fields, using each call's third argument when a value is absent. It also
	''' registers or removes the program in the Run key according to AutoStart, creates the receive
	''' folder and seeds MiniDialogBoxList with the screen's working-area corner.
	''' </summary>
	Public Sub ReadEnvironmentInfo()
		With EnvironmentInfo

			.LoginIDSaveFlag = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginIDSaveFlag", True)
			.AutoStart = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AutoStart", True)
			.AutoOrgnExpandAll = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AutoOrgnExpandAll", True)

			If .AutoStart Then
				' With AutoStart on, the current executable path is written under the Run key, so
				' Windows starts it at logon; with it off, the entry is deleted.
				WriteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "LanlenixTogether", Process.GetCurrentProcess.MainModule.FileName)
			Else
				DeleteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "LanlenixTogether")
			End If
			.AutoLogin = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AutoLogin", False)

			.TogetherView = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "TogetherView", True)
			.DoubleClickProcess = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "DoubleClickProcess", 1)
			.UserViewType = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "UserViewType", 1)
			.ToolTipViewType_UserPart = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "ToolTipViewType_UserPart", False)
			.ToolTipViewType_UserID = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "ToolTipViewType_UserID", False)
			.ToolTipViewType_UserName = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "ToolTipViewType_UserName", False)
			.ToolTipViewType_UserTel = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "ToolTipViewType_UserTel", False)
			.ToolTipViewType_UserHP = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "ToolTipViewType_UserHP", False)

			.MemoReceiveCheck = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MemoReceiveCheck", True)
			' This registry value is overwritten further down with the Documents subfolder, so the
			' stored FileReceivePath has no lasting effect here.
			.FileReceivePath = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "FileReceivePath", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\이지에듀투게더")

			.MemoReceiveType = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MemoReceiveType", 1)
			.MemoReceiveHideSecond = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MemoReceiveHideSecond", 0)

			.AlarmWindowHideFlag = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AlarmWindowHideFlag", True)
			.AlarmWindowHideSecond = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AlarmWindowHideSecond", 5)

			.UserLoginAlarm = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "UserLoginAlarm", True)
			.DialogAlarm = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "DialogAlarm", True)
			.WaitFlag = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "WaitFlag", True)
			.WaitFlagMinute = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "WaitFlagMinute", 10)

			.AlarmWaveEffect = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AlarmWaveEffect", True)
			.DialogEndProcess = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "DialogEndProcess", 1)

			.CompanyGroupNicknameView = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "CompanyGroupNicknameView", True)
			.PrivateGroupNicknameView = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "PrivateGroupNicknameView", True)

			.AlwaysOnTopFlag = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AlwaysOnTopFlag", True)

			'----------------------------------------------------------------------------------------------------------------------------
			' 장치 세팅값 읽어오기
			.VideoCaptureDevice = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "VideoCaptureDevice", "장치 없음")
			.AudioCaptureDevice = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AudioCaptureDevice", "장치 없음")
			.AudioOutputDevice = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "AudioOutputDevice", "장치 없음")
			.Resolution = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "Resolution", "기본값")

			.WeekendFlag = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "WeekendFlag", False)

			.WebServerUsing = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "WebServerUsing", False)

			.SidoName = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "시도명", "경기")
			.SchoolName = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "학교명", "투게더초등학교")
			.FullSchoolName = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "FullSchoolName", "투게더초등학교[경기]")
		End With

		' Key and IV must be set before DecryptData is called a few lines down; both take the same
		' DESKey bytes.
		DES.Key = DESKey
		DES.IV = DESKey

		MyInfo.LoginID = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", "")
		MyInfo.LoginPassword = DecryptData(ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginPassword", ""))
		' Each default is the field's current value, so a missing registry value keeps whatever
		' the field held before this call.
		MessengerServerIP = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerIP", MessengerServerIP)
		MessengerServerPortNo = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo", MessengerServerPortNo)
		' Val turns the integer into a Double, which the assignment converts back to Integer.
		MessengerServerPortNoWeb = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb", Val(MessengerServerPortNoWeb))
		MessengerServerIPWeb = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerIPWeb", MessengerServerIPWeb)
		MessengerServerIPSch = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerIPSch", MessengerServerIPSch)
		' Always the Documents subfolder, whatever the registry said; CreateDirectory does nothing
		' when the folder already exists.
		EnvironmentInfo.FileReceivePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\이지에듀투게더"
		My.Computer.FileSystem.CreateDirectory(EnvironmentInfo.FileReceivePath)

		Dim WorkingArea As Rectangle = My.Computer.Screen.WorkingArea

		' Right and bottom edges of the primary screen's working area, which excludes the taskbar.
		MiniDialogBoxList(0, 0) = WorkingArea.Right
		MiniDialogBoxList(0, 1) = WorkingArea.Bottom

		MySqlConnect = ""
	End Sub


	''' <summary>
	''' Encrypts Data as UTF-8 with the shared DES provider and returns Base64. Padding rounds the
	''' ciphertext up to a whole 8-byte block: 5 input bytes become 8 bytes, or 12 Base64
	''' characters, and 8 input bytes become 16 bytes, or 24 characters. Empty input returns "", and
	''' so does any exception.
	''' </summary>
	Public Function EncryptData(ByVal Data As String) As String
		Dim MemoryStream As MemoryStream
		Dim CryptStream As CryptoStream
		Dim RawBytes() As Byte

		If Data.Length = 0 Then Return ""
		Try
			MemoryStream = New MemoryStream
			CryptStream = New CryptoStream(MemoryStream, DES.CreateEncryptor, CryptoStreamMode.Write)
			RawBytes = System.Text.Encoding.UTF8.GetBytes(Data)

			CryptStream.Write(RawBytes, 0, RawBytes.Length)
			' FlushFinalBlock writes the padded last block; without it the final bytes would be
			' missing from the MemoryStream.
			CryptStream.FlushFinalBlock()
			CryptStream.Dispose()

			Return Convert.ToBase64String(MemoryStream.ToArray)
		Catch
			Return ""
		End Try
	End Function

	''' <summary>
	''' Reverses EncryptData: Base64 decode, DES decrypt, UTF-8 decode. Invalid Base64, a different
	''' key or bad padding all end in the Catch and yield "", so a caller cannot tell a failed
	''' decryption from an empty stored value.
	''' </summary>
	Public Function DecryptData(ByVal Data As String) As String
		Dim MemoryStream As MemoryStream
		Dim CryptStream As CryptoStream
		Dim RawBytes() As Byte

		If Data.Length = 0 Then Return ""
		Try
			MemoryStream = New MemoryStream
			CryptStream = New CryptoStream(MemoryStream, DES.CreateDecryptor, CryptoStreamMode.Write)
			RawBytes = Convert.FromBase64String(Data)
			CryptStream.Write(RawBytes, 0, RawBytes.Length)
			CryptStream.FlushFinalBlock()
			CryptStream.Dispose()

			' GetBuffer returns the MemoryStream's whole internal array, which can be longer than
			' the decrypted data; the unused tail is zero bytes, which decode as NUL characters
			' that Replace then strips.
			Return Replace(System.Text.Encoding.UTF8.GetString(MemoryStream.GetBuffer), vbNullChar, "")
		Catch
			Return ""
		End Try
	End Function


	''' <summary>
	''' Hashes the bytes of Data in the system's default ANSI code page, not UTF-8 or UTF-16, so the
	''' same text can hash differently under another code page; the 16-byte digest comes back as 24
	''' Base64 characters ending in "==".
	''' </summary>
	Public Function MD5Encode(ByVal Data As String) As String
		Dim El As New System.Text.UnicodeEncoding
		Dim md5 As System.Security.Cryptography.HashAlgorithm = New System.Security.Cryptography.MD5CryptoServiceProvider
		Dim ComputedHash As Byte() = md5.ComputeHash(System.Text.Encoding.Default.GetBytes(Data))
		Return System.Convert.ToBase64String(ComputedHash)
	End Function

	''' <summary>
	''' Scans the node's children from last to first and returns one past the index of the last
	''' child whose LoginID begins with "U", which is the position just after the last such entry;
	''' it returns 0 when there is none or the node has no children. Example: with four children
	''' where only the first two have IDs starting with "U", the loop stops at index 1 and returns
	''' 2.
	''' </summary>
	Public Function GetLastUserIndex(ByVal Node As TreeNode) As Integer
		For I As Integer = Node.Nodes.Count - 1 To 0 Step -1
			Dim UserInfo As UserInfoType = CType(Node.Nodes(I).Tag, UserInfoType)
			If Mid(UserInfo.LoginID, 1, 1) = "U" Then
				Return I + 1
			End If
		Next
		Return 0
	End Function

	'↓### 트렌스 퍼런트 모드####
	Public Sub DisplayWallPaper(ByVal Visible As Boolean)
		If Visible Then
			If WallPaper <> "" Then
				Try
					' Action 20 sets the desktop wallpaper from the string, and flag 1 writes the
					' change to the user profile so that it persists.
					SystemParametersInfo(20, 0, WallPaper, 1) '배경화면 설정
				Catch
				End Try
				WallPaper = ""
			End If
		Else
			Using DesktopKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Control Panel\Desktop")
				WallPaper = CStr(DesktopKey.GetValue("Wallpaper"))
			End Using
			Try
				Dim TempDir As String = ""
				SystemParametersInfo(20, 0, TempDir, 1) '배경화면 제거
			Catch
			End Try
		End If
	End Sub

	''' <summary>
	''' Asks the web server for the messenger port over a raw TCP exchange on port 20000, then
	''' stores the answer in both port fields and in the registry. The request is "XCAA", the school
	''' name and a Chr(127) terminator in UTF-8; the reply is read as UTF-7 with its last byte
	''' dropped. A reply starting with "XSAA" carries Chr(2)-separated fields, and the first is the
	''' port: "XSAA5001" &amp; Chr(2) &amp; "..." gives 5001.
	''' </summary>
	Public Sub GetServerPort()

		WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "RegistPort", False)
		RegistPort = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "RegistPort", False)

		If RegistPort Then
			Return
		End If

		ShowMessageBox("quarivio 투게더", "웹서버 사용 준비를 하고 있습니다", True)
		Dim ClientSocket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
		Try
			ClientSocket.Connect(MessengerServerIPWeb, 20000)
			Dim SendData As Byte() = System.Text.Encoding.UTF8.GetBytes("XCAA" & ServerSchoolName & Chr(127))
			ClientSocket.Send(SendData)
			' The send buffer is reused for receiving and enlarged to 1024 bytes, so a single
			' Receive takes at most that many bytes of the reply.
			Array.Resize(Of Byte)(SendData, 1024)
			Dim RecvSize As Integer = ClientSocket.Receive(SendData)
			' If the server closes without sending data, RecvSize is 0, the count becomes -1,
			' GetString throws and the Catch shows the error message.
			Dim RecvData As String = System.Text.Encoding.UTF7.GetString(SendData, 0, CInt(RecvSize - 1))
			Dim Command As String
			Dim Datas() As String

			Command = Mid(RecvData, 1, 4)
			If Command = "XSAA" Then
				Datas = Split(Mid(RecvData, 5), Chr(2))
				' Val reads only leading digits, so a non-numeric first field gives port 0.
				MessengerServerPortNo = Val(Datas(0))
				MessengerServerPortNoWeb = Val(Datas(0))
				WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo", MessengerServerPortNo)
				WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb", MessengerServerPortNoWeb)
				RegistPort = True
				WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "RegistPort", RegistPort)
			Else
				ShowMessageBox("알림", "서버 포트 조회중 오류가 발생했습니다.", True)
				Return
			End If
		Catch
			ShowMessageBox("알림", "서버 포트 조회중 오류가 발생했습니다.", True)
		Finally
			' Finally closes the socket on success, after the early Return for a non-XSAA reply,
			' and after any exception.
			ClientSocket.Close()
		End Try
	End Sub

	''' <summary>
	''' Returns the lowest port from 1024 upward that is neither the local port of an active TCP
	''' connection nor held by a TCP listener; UDP ports are not checked. If every port from 1024 to
	''' 65535 is in use, the loop ends without a Return and the function yields 0.
	''' </summary>
	Public Function GetPortNo() As Integer

		SyncLock PortLock

			Dim UsePortList As New List(Of Integer)
			Dim Connection() As System.Net.NetworkInformation.TcpConnectionInformation = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties.GetActiveTcpConnections
			For Each Port In Connection
				UsePortList.Add(Port.LocalEndPoint.Port)
			Next
			Dim Listener() As System.Net.IPEndPoint = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties.GetActiveTcpListeners
			For Each Listen In Listener
				UsePortList.Add(Listen.Port)
			Next
			For I As Integer = 1024 To 65535
				If UsePortList.Contains(I) = False Then
					Return I
				End If
			Next

		End SyncLock
	End Function

	''' <summary>
	''' Turns on double buffering for a Panel through reflection, because DoubleBuffered is a
	''' protected property that outside code cannot set directly; this reduces flicker when the
	''' panel repaints.
	''' </summary>
	Public Sub DoubleBuffer(ByVal Control As Panel)
		Dim ControlProperty = Control.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
		ControlProperty.SetValue(Control, True, Nothing)
	End Sub

#End Region

	''' <summary>
	''' 멀티파트 폼데이터로 웹서버에 요청하고 응답 문자열을 반환한다
	''' </summary>
	''' <param name="postRequest">웹서버 요청 객체</param>
	''' <param name="queryString">일반 폼데이터</param>
	''' <param name="uploadFile">업로드할 파일 정보</param>
	''' <returns>웹서버 응답, 실패시 Nothing</returns>
	Public Function CommonPost(ByVal postRequest As System.Net.HttpWebRequest, ByVal queryString As System.Collections.Specialized.NameValueCollection, ByVal uploadFile As System.Collections.Specialized.NameValueCollection) As String
		Dim responseText As String = Nothing
		' The boundary is ten dashes plus the current tick count in hex; each part opens with "--"
		' and the boundary, and the body ends with "--", the boundary and "--".
		Dim boundary As String = "----------" & DateTime.Now.Ticks.ToString("x")
		Dim endBoundary As String = String.Format("--{0}--" & vbCrLf, boundary)

		postRequest.Method = "POST"
		postRequest.ContentType = Convert.ToString("multipart/form-data; boundary=") & boundary
		postRequest.Accept = "text/html, image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, application/vnd.ms-excel, application/msword, application/xhtml+xml, application/xml, */*"
		postRequest.KeepAlive = True

		' 일반 폼데이터
		Dim formData As New System.Text.StringBuilder()
		' One text part per field, encoded as UTF-8; a key added more than once is sent as a
		' single part whose value is Get's comma-joined list.
		For Each key As String In queryString.Keys
			Dim value As String = queryString.Get(key)
			formData.AppendFormat("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""" & vbCrLf & vbCrLf & "{2}" & vbCrLf, boundary, key, value)
		Next

		Dim formBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(formData.ToString())
		Dim totalLength As Long = 0
		Dim endBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(endBoundary)
		Dim memStream As Stream = New MemoryStream()
		memStream.Write(formBytes, 0, formBytes.Length)

		' 업로드 파일
		For Each key As String In uploadFile.Keys
			Dim filePath As String = uploadFile.Get(key)
			Dim header As String = String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""; filename=""{2}""" & vbCrLf & " Content-Type: application/octet-stream" & vbCrLf & vbCrLf, boundary, key, filePath)
			Dim headerBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(header)
			memStream.Write(headerBytes, 0, headerBytes.Length)

			Dim fileStream As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
			Dim buffer As Byte() = New Byte(1023) {}
			Dim bytesRead As Integer = 0
			' InlineAssignHelper stores the Read count in bytesRead and also returns it, so the
			' loop copies 1024-byte chunks until Read returns 0 at end of file.
			While InlineAssignHelper(bytesRead, fileStream.Read(buffer, 0, buffer.Length)) <> 0
				memStream.Write(buffer, 0, bytesRead)
			End While
			Dim lineBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(vbCrLf)
			memStream.Write(lineBytes, 0, lineBytes.Length)
			fileStream.Close()
			' DoEvents keeps the window responsive between files, but it also lets other UI events
			' run in the middle of this call.
			Application.DoEvents()
		Next
		memStream.Write(endBytes, 0, endBytes.Length)

		Application.DoEvents()
		' ContentLength has to be set before GetRequestStream, and it must equal the full body
		' length, which is why the whole body is first built in memory.
		postRequest.ContentLength = memStream.Length
		totalLength = memStream.Length

		' Errors while opening or writing the request stream happen outside the Try below, so they
		' reach the caller as exceptions rather than as a Nothing result.
		Dim requestStream As Stream = postRequest.GetRequestStream()
		memStream.Position = 0
		Dim tempBuffer As Byte() = New Byte(CInt(memStream.Length - 1)) {}
		memStream.Read(tempBuffer, 0, tempBuffer.Length)
		memStream.Close()
		requestStream.Write(tempBuffer, 0, tempBuffer.Length)
		requestStream.Close()

		Dim response As System.Net.HttpWebResponse = Nothing
		Dim reader As StreamReader = Nothing
		Try
			response = CType(postRequest.GetResponse(), System.Net.HttpWebResponse)
			' The response is decoded with the system's default ANSI code page, not with UTF-8 or
			' the charset named in the response headers.
			reader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.Default)
			responseText = reader.ReadToEnd()
			response.Close()
			reader.Close()
			Return responseText
		Catch ex As Exception
			' For an HTTP error status, the WebException's own response is closed too; the message
			' is shown in a box and the caller gets Nothing.
			Dim wex = TryCast(ex, WebException)
			If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then wex.Response.Close()
			MessageBox.Show(ex.Message)
			Return Nothing
		Finally
			If reader IsNot Nothing Then reader.Close()
			If response IsNot Nothing Then response.Close()
		End Try
	End Function

	''' <summary>
	''' Assigns value to target and returns the same value, so the assignment can sit inside the
	''' While condition in CommonPost.
	''' </summary>
	Private Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
		target = value
		Return value
	End Function

	''' <summary>
	''' 이메일로 인증번호 보내기/팝빌
	''' </summary>
	''' <param name="callUrl">작성 php파일 경로</param>
	''' <param name="mb_id">회원아이디</param>
	''' <param name="area">회원시도명</param>
	''' <param name="school_name">회원학교명</param>
	''' <param name="email">이메일주소</param>
	''' <returns>작성 php파일에서 출력된 결과</returns>
	Public Function SendAuthEmail(ByVal callUrl As String, ByVal mb_id As String, ByVal area As String, ByVal school_name As String, ByVal email As String) As String

		' 업로드할 파일 정보
		Dim uploadFile As New System.Collections.Specialized.NameValueCollection()

		' 웹서버 연결
		Dim objRequest As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(callUrl), System.Net.HttpWebRequest)

		' 일반 폼데이터 인코딩 : UTF-8
		Dim queryString As New System.Collections.Specialized.NameValueCollection()

		' 요청 파라메타
		queryString.Add("action", "send_auth_email")

		' 아이디
		queryString.Add("mb_id", mb_id)

		' 지역명
		queryString.Add("area", area)

		' 학교명
		queryString.Add("school_name", school_name)

		' 이메일 주소
		queryString.Add("email", email)

		' Http요청 및 결과 반환
		Return Module_Main.CommonPost(objRequest, queryString, uploadFile)

	End Function

	''' <summary>
	''' 아이디 / 비밀번호 찾기/팝빌
	''' </summary>
	''' <param name="callUrl">작성 php파일 경로</param>
	''' <param name="area">지역명</param>
	''' <param name="school_name">학교명</param>
	''' <param name="mb_id">회원 아이디</param>
	''' <param name="email">회원 이메일</param>
	''' <returns>웹서버와 통신후 수락 데이터 ＝ success
	''' 회원 지역명 mismatch
	''' 회원 학교명 mismatch
	''' 회원 아이디 mismatch
	''' 회원 이메일 mismatch
	''' 이메일 전송실패
	''' 탈퇴한 아이디 입니다.
	''' 계정이 존재하지 않습니다.
	''' 웹서버접속 실패</returns>
	Public Function SendFindIdEmail(ByVal callUrl As String, ByVal area As String, ByVal school_name As String, ByVal mb_id As String, ByVal email As String) As String

		' 업로드할 파일 정보
		Dim uploadFile As New System.Collections.Specialized.NameValueCollection()
		' callUrl must be an http or https address; for any other scheme the cast to
		' HttpWebRequest fails.
		Dim objRequest As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(callUrl), System.Net.HttpWebRequest)
		' The upload collection stays empty, so CommonPost sends only these text fields, followed
		' by the closing boundary.
		Dim queryString As New System.Collections.Specialized.NameValueCollection()

		' 요청 파라메타
		queryString.Add("action", "find_pwd")
		' NameValueCollection keeps keys in insertion order, so the parts go out as action, area,
		' school_name, mb_id, email.
		queryString.Add("area", area)
		queryString.Add("school_name", school_name)
		queryString.Add("mb_id", mb_id)
		queryString.Add("email", email)

		' Http요청 및 결과 반환
		Return Module_Main.CommonPost(objRequest, queryString, uploadFile)


	End Function


End Module
