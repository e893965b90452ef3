Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Net.Sockets

Public Module Module_App

#Region "Windows Api"

    ''' <summary>
    ''' Declared Ansi with a ByRef String, so the text is marshalled both ways through the ANSI
    ''' entry point.
    ''' </summary>
    Public Declare Ansi Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As String, ByVal fuWinIni As Integer) As Integer
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Public Declare Function FlashWindow Lib "user32" (ByVal Hwnd As Integer, ByVal bInvert As Integer) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Takes the process handle as IntPtr, unlike the other declarations, which pass window handles
    ''' as Integer.
    ''' </summary>
    Public Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
    Declare Function ReleaseCapture Lib "user32" () As Integer

    '---- 파워세이빙
    Public Const WM_POWERBROADCAST = &H218
    ''' <summary>
    ''' Event codes compared against the wParam of a WM_POWERBROADCAST message.
    ''' </summary>
    Public Const PBT_APMRESUMESUSPEND = &H7
    Public Const PBT_APMSUSPEND = &H4
    Public Const PBT_APMQUERYSUSPEND = &H0

#End Region

#Region "변수 모음"

    Public Myver As String = "2400"
    Public 업데이트날짜 As String = "업데이트날짜 : 2025.09.10"

    '-- 온라인 상태
    Public 온라인 As Integer = 0

    '-- 교육청명 , 학교명
    Public 시도명 As String
    Public 학교명 As String

    '-- 알리미 학교등록여부
    Public 등록 As String

    '-- 사용시 행의 색
    Public sflag As Integer

    '-- 학교선생정보
    Public 학년(100) As String
    ''' <summary>
    ''' 반 and 이름 run parallel to 학년; a bound of 100 gives 101 slots, indices 0 to 100.
    ''' </summary>
    Public 반(100) As String
    Public 이름(100) As String

    '-- 전출 공문저장시 입력
    Public 현재학년 As String
    Public 현재반 As String
    Public 현재이름 As String

    '-- 적용학기
    Public 적용학기 As String

    ''학년도
    Public 적용년도 As String = "2026"

    Public 이지에듀비번저장여부 As Boolean = False
    Public 이지에듀비번존재여부 As Boolean = False
    Public 관리자모드 As Boolean = False
    Public 알리미등록 As String
    Public 알리미정식등록 As Boolean = False
    Public 학반아이디 As String

    '-- 학급별학생+담임정보(새로만든 것)
    Public THAKBANKI As String

    '-- 문서다운로드 시작,완료 경로
    Public to_Path As String
    Public Imsi As String


    ' 투클비밀번호
    Public 비밀번호일치 As Boolean = False
    Public 비번변경출발 As String
    Public 개인웹비밀번호 As String

    Public 투클비밀번호 As String = ""

    '-- FARPOINT 셀크기 변경용
    Public TITLECX As Single
    Public TITLECY As Single

    '-- quarivio 사용학교 여부
    Public 이지에듀사용학교 As Boolean = False

    Public LoginpassSaveFlag_E As Boolean

#Region " DES Encode/Decode "

    ''' <summary>
    ''' Shared by EncryptData and DecryptData; Init must run first, or the provider makes its own
    ''' random key and IV, and text encrypted in one run cannot be decrypted in the next.
    ''' </summary>
    Private DES As New DESCryptoServiceProvider
    ''' <summary>
    ''' Eight ASCII bytes, the key length DES needs; Init uses the same bytes as the IV.
    ''' </summary>
    Private DESKey() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes("ABCDEFGH")

#End Region

#Region "스페인OnLine"

    Public KOnline As String = ""

#End Region

#Region "이지에듀그룹명"
    Public 이지에듀그룹명 As String
#End Region

#Region "학교웹등록번호"

    Public 학교웹등록번호 As String

#End Region

#Region "투게더사용권한"

    Public 투게더사용권한 As String

#End Region

#Region "교육과정웹저장일시"

    Public 교육과정웹저장일시 As String = ""

#End Region

#Region "이지에듀설치경로"

    Public 이지에듀설치경로 As String

#End Region

#Region "DB경로"
    Public sql As String
    Public Dburl As String
#End Region

#End Region

#Region "초기화"

    ''' <summary>
    ''' Key and IV are the same fixed bytes, so a given string always encrypts to the same Base64
    ''' text across runs.
    ''' </summary>
    Public Sub Init()

        'DES 키설정
        DES.Key = DESKey
        DES.IV = DESKey

    End Sub

#End Region

#Region "창 드래그"

    ''' <summary>
    ''' Mouse capture is released first so that Windows can take over the current mouse press; the
    ''' message then moves the window with the mouse.
    ''' </summary>
    Public Sub xDrag(ByVal Handle As Integer)
        ReleaseCapture()
        SendMessage(Handle, &HA1, 2, 0)
    End Sub

#End Region

#Region "창 사이즈 조절"

    ''' <summary>
    ''' Same sequence as xDrag; only the wParam value (17 instead of 2) differs.
    ''' </summary>
    Public Sub xResize(ByVal Handle As Integer)
        ReleaseCapture()
        SendMessage(Handle, &HA1, 17, 0)
    End Sub

#End Region

#Region "메세지 출력"

    Public Sub ShowMessage(ByVal Title As String, ByVal Data1 As String, Optional ByVal Data2 As String = "", Optional ByVal Close As Boolean = True)
        ' A Nothing Data1 becomes empty text; Data2 goes on a new line only when it is non-empty,
        ' and an empty Title falls back to "알림".
        Dim Msg As String = If(Data1, "")
        If Not String.IsNullOrEmpty(Data2) Then Msg = Msg & vbCrLf & Data2
        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Msg, If(String.IsNullOrEmpty(Title), "알림", Title), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "메세지 확인"

    Public Function ShowQuestion(ByVal Title As String, ByVal Data1 As String, Optional ByVal Data2 As String = "") As Boolean
        Dim Msg As String = If(Data1, "")
        If Not String.IsNullOrEmpty(Data2) Then Msg = Msg & vbCrLf & Data2
        ' True only for Yes; closing the box any other way gives False. An empty Title falls back
        ' to "확인".
        Return DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Msg, If(String.IsNullOrEmpty(Title), "확인", Title), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

#End Region

#Region "데이타 그리드 더블버퍼설정"

    Public Sub DoubleBuffer(ByVal Control As DataGridView)

        Dim oType As Type = Control.GetType
        ' DoubleBuffered is protected, so it is set through reflection with NonPublic; GetProperty
        ' on the runtime type still finds the property inherited from Control, even for
        ' subclasses.
        Dim oPropertyInfo As PropertyInfo = oType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        oPropertyInfo.SetValue(Control, True, Nothing)

    End Sub

    Public Sub DoubleBuffer(ByVal Control As Panel)

        ' Same reflection step as the DataGridView overload.
        Dim oType As Type = Control.GetType
        Dim oPropertyInfo As PropertyInfo = oType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        oPropertyInfo.SetValue(Control, True, Nothing)

    End Sub

#End Region

#Region "딜레이"

    Public Sub Delay(ByVal DelayTime As Single)
        Dim OldTime As Date = Now
        ' Pumps the message queue during the wait, so the UI keeps painting and events can run in
        ' between; a negative DelayTime returns at once, and zero waits until Now advances.
        Do Until Now.Subtract(OldTime).TotalMilliseconds > DelayTime
            Application.DoEvents()
        Loop
    End Sub

#End Region

#Region "비밀번호 암호화"

    Public Function EncryptData(ByVal Data As String) As String
        ' Data must not be Nothing, because this length check sits outside the Try.
        If Data.Length = 0 Then
            Return String.Empty
        End If

        Try
            Dim DESStream As New MemoryStream
            ' UTF-8 bytes go through the DES encryptor into the MemoryStream; any exception
            ' returns an empty string, the same result as empty input.
            Dim DESrypt As New CryptoStream(DESStream, DES.CreateEncryptor, CryptoStreamMode.Write)
            Dim Buffer() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(Data)
            DESrypt.Write(Buffer, 0, Buffer.Length)
            ' Writes the final padded block; without it the MemoryStream lacks the last block.
            ' Example: 5 bytes of text pad to 8, which gives 12 Base64 characters; 8 bytes pad to
            ' 16, which gives 24.
            DESrypt.FlushFinalBlock()
            DESrypt.Dispose()
            Return Convert.ToBase64String(DESStream.ToArray)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Function DecryptData(ByVal Data As String) As String
        ' Data must not be Nothing; invalid Base64, wrong padding or a different key throws inside
        ' the Try and returns an empty string.
        If Data.Length = 0 Then
            Return String.Empty
        End If

        Try
            Dim DESStream As New MemoryStream
            Dim DESrypt As New CryptoStream(DESStream, DES.CreateDecryptor, CryptoStreamMode.Write)
            Dim Buffer() As Byte = Convert.FromBase64String(Data)
            DESrypt.Write(Buffer, 0, Buffer.Length)
            DESrypt.FlushFinalBlock()
            DESrypt.Dispose()
            ' GetBuffer returns the whole internal buffer, including zero-filled spare capacity;
            ' those zeros decode to NUL characters, and Replace strips them together with any NUL
            ' in the plain text.
            Return Replace(System.Text.UTF8Encoding.UTF8.GetString(DESStream.GetBuffer), vbNullChar, "")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "서버주소 및 포트조회"

    Public MessengerServerPortNo As Integer = 0
    Public MessengerServerPortNoWeb As Integer = 0
    ''' <summary>
    ''' Default host for GetServerPort when ServerSettings has no MessengerHost value.
    ''' </summary>
    Public MessengerServerIPWeb As String
    Public MessengerServerIP As String
    Public RegistPort As Boolean
    ''' <summary>
    ''' Sent as the request body, so it must be set before GetServerPort runs.
    ''' </summary>
    Public ServerSchoolName As String

    ''' <summary>
    ''' Sends "XCAA" + ServerSchoolName + Chr(127) over TCP and expects a reply of "XSAA" followed
    ''' by fields separated by Chr(2); the first field becomes the port in both fields and in the
    ''' registry.
    ''' </summary>
    Public Sub GetServerPort()

        '--> Reg. 클리어
        WriteData("Software\LanlenixInfo\LanlenixTogether", "RegistPort", False)
        ' The value is written False first, so this read normally returns False and the server is
        ' queried on every call.
        RegistPort = ReadData("Software\LanlenixInfo\LanlenixTogether", "RegistPort", False)

        Dim tSocket As Socket

        If RegistPort = True Then
            ' 이미 조사되어 있는 경우...
        Else
            tSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            Try
                ' 서버 접속
                tSocket.Connect(Services.ServerSettings.Value("MessengerHost", MessengerServerIPWeb), Services.ServerSettings.Port("MessengerPort", 20000))
                ' 요청전송
                Dim Lg_Send_Data As Byte() = Encoding.UTF8.GetBytes("XCAA" & ServerSchoolName & Chr(127))
                tSocket.Send(Lg_Send_Data)
                ' 데이터 수신
                Array.Resize(Of Byte)(Lg_Send_Data, 1024)
                Dim recv As Integer = tSocket.Receive(Lg_Send_Data)
                ' Decodes recv - 1 bytes, dropping the last byte received; a zero-byte reply gives
                ' a count of -1, which throws and lands in the Catch.
                Dim Get_Event_Srt As String = Encoding.UTF7.GetString(Lg_Send_Data, 0, recv - 1)
                If Mid(Get_Event_Srt, 1, 4) = "XSAA" Then
                    ' Example: a reply of "XSAA5000" + Chr(2) + "x" followed by one end byte
                    ' splits into "5000" and "x", so both ports become 5000.
                    Dim tList As String() = Split(Mid(Get_Event_Srt, 5), Chr(2))
                    ' Val turns non-numeric text into 0, which is then stored as the port without
                    ' an error.
                    MessengerServerPortNo = Val(tList(0))
                    MessengerServerPortNoWeb = Val(tList(0))
                    WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo", MessengerServerPortNo)
                    WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb", MessengerServerPortNoWeb)
                    RegistPort = True
                    WriteData("Software\LanlenixInfo\LanlenixTogether", "RegistPort", RegistPort)
                Else
                    ShowMessage("알림", "서버 포트 조회중 오류가 발생했습니다.")
                End If
            Catch
                ShowMessage("알림", "서버 포트 조회중 오류가 발생했습니다.")
            Finally
                ' Runs on success, on a wrong reply and after an exception, so the socket is
                ' closed on every path.
                tSocket.Close()
            End Try
        End If

    End Sub

#End Region

End Module
