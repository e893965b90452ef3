Imports Microsoft.Win32

''' <summary>
''' Keeps a failure count and a lock end time for each key as string values under one current-user
''' registry key.
''' </summary>
Public Module SchoolPassGate
    Const RK As String = "Software\LanlenixInfo\LanlenixTogether"
    Const 임계 As Integer = 10, 잠금분 As Integer = 10

    ''' <summary>
    ''' Example: key "A" with "cnt" gives the value name "학교비번_A_cnt".
    ''' </summary>
    Private Function 키(ByVal 학교키 As String, ByVal 뒤 As String) As String
        Return "학교비번_" & 학교키 & "_" & 뒤
    End Function

    ''' <summary>
    ''' A missing key, a missing value or a registry error all return an empty string.
    ''' </summary>
    Private Function 읽기(ByVal name As String) As String
        Try
            Using k = Registry.CurrentUser.OpenSubKey(RK)
                If k IsNot Nothing Then
                    Dim o = k.GetValue(name)
                    If o IsNot Nothing Then Return o.ToString()
                End If
            End Using
        Catch
        End Try
        Return ""
    End Function

    Private Sub 쓰기(ByVal name As String, ByVal val As String)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(RK)
                k.SetValue(name, val)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The stored value is local DateTime ticks, 10,000,000 per second, and integer division plus 1
    ''' rounds up, so 2.5 seconds left gives 3. An empty, unparsable or past value, such as the "0"
    ''' from 성공지움, gives 0.
    ''' </summary>
    Public Function 남은잠금초(ByVal 학교키 As String) As Integer
        Dim s = 읽기(키(학교키, "until"))
        Dim t As Long
        If Not Long.TryParse(s, t) Then Return 0
        Dim now = DateTime.Now.Ticks
        If t > now Then Return CInt(Math.Min(Int32.MaxValue, (t - now) \ 10000000) + 1)
        Return 0
    End Function

    ''' <summary>
    ''' Saves the incremented count. From 10 failures on, every call sets the lock to now plus ten
    ''' minutes, since the count is not reset here. The lock itself is not checked here.
    ''' </summary>
    Public Function 실패더하기(ByVal 학교키 As String) As Integer
        Dim c As Integer = 0
        Dim s = 읽기(키(학교키, "cnt"))
        Integer.TryParse(s, c)
        c += 1
        쓰기(키(학교키, "cnt"), c.ToString())
        If c >= 임계 Then
            Dim until2 As Long = DateTime.Now.AddMinutes(잠금분).Ticks
            쓰기(키(학교키, "until"), until2.ToString())
        End If
        Return c
    End Function

    Public Sub 성공지움(ByVal 학교키 As String)
        쓰기(키(학교키, "cnt"), "0")
        쓰기(키(학교키, "until"), "0")
    End Sub

    Public ReadOnly Property 최대시도 As Integer
        Get
            Return 임계
        End Get
    End Property

    Public ReadOnly Property 잠금시간분 As Integer
        Get
            Return 잠금분
        End Get
    End Property
End Module
