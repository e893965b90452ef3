Imports System.Net.Sockets
Imports System.Text


Public Class Class_Sms

    Public ServerIPAddresSms As String = New Uri(서버("http://203.0.113.10")).Host
    Public ServerPortSms As String = "9201"
    Public Token As String = "YOUR_SMS_TOKEN"

    ''' <summary>
    ''' Maps the two-character reply code to a message; an unknown code makes the final lookup
    ''' throw, which is reported as 발송 실패.
    ''' </summary>
    Private rCodes As New Dictionary(Of String, String)

    Public Event xResult(Data As String)

    Public Sub New()
        rCodes.Add("00", "발송성공")
        rCodes.Add("17", "물량이 많은 관계로 대기처리")
        rCodes.Add("23", "데이터 형식오류, 전송날짜 오류")
        rCodes.Add("79", "소켓접속 가능횟수 초과. 소켓 Close 필요")
        rCodes.Add("85", "미등록된 발신번호. 발신번호 등록 필요")
        rCodes.Add("87", "발송인증 실패. 문의확인")
        rCodes.Add("88", "소켓모듈 사용권한 없음")
        rCodes.Add("96", "토큰키 사용 불가")
        rCodes.Add("97", "잔여코인 부족")
        rCodes.Add("98", "사용기간 만료")
        rCodes.Add("99", "인증실패")
    End Sub

    Public Sub SendSocket(cb As String, tel As String, msg As String, rdate As String, title As String)

        cb = "07000000000"

        tel = "01000000000"
        rdate = ""
        ' Backslashes are escaped before quotes so the backslash added before each quote is not
        ' doubled.
        msg = msg.Replace("\", "\\").Replace("""", "\""")
        title = title.Replace("\", "\\").Replace("""", "\""")
        ' CR is dropped and LF becomes \n, so a CRLF break becomes one \n escape.
        msg = msg.Replace(vbCr, "")
        msg = msg.Replace(vbLf, "\n")
        Token = "YOUR_SMS_TOKEN"
        '//전송할 데이터 정리
        Dim sendData = "{""key"":""" & Token & """,""tel"":""" & tel & """,""cb"":""" & cb & """,""msg"":""" & msg & """,""title"":""" & title & """,""date"":""" & rdate & """,""charset"":""euc-kr""}"

        Dim sendDataSize = Encoding.Default.GetByteCount(sendData)

        ' The frame is 06, then the Encoding.Default byte count as four digits, then the JSON: a
        ' 120-byte body goes out as 060120 plus the body.
        sendData = String.Format("06{0:D4}{1}", {sendDataSize, sendData})

        Dim tcp As New TcpClient

        Try
            '//접속
            tcp.Connect(ServerIPAddresSms, ServerPortSms)


            Dim stream = tcp.GetStream

            '//전송
            Dim Buff() As Byte = Encoding.Default.GetBytes(sendData)
            stream.Write(Buff, 0, Buff.Length)
            stream.Flush()


            '//결과 받기
            Dim read = 0
            Dim rBuffer(31) As Byte

            Dim rData As String = ""

            ' Reads until at least 31 bytes arrive or the server closes the stream.
            While read < 31

                Dim r As Integer = stream.Read(rBuffer, 0, rBuffer.Length)
                If r = 0 Then Exit While

                Dim rStr = Encoding.Default.GetString(rBuffer)
                rStr = rStr.Substring(0, r)

                rData += rStr

                read += r

            End While

            ' The code sits at characters 6 and 7; a reply shorter than 8 characters throws and is
            ' reported as 발송 실패.
            Dim result = rData.Substring(6, 2).Trim

            RaiseEvent xResult(rCodes(result))

        Catch ex As Exception

            RaiseEvent xResult("발송 실패")

        End Try

        ' Closing sits outside the first Try so it runs after success and failure alike; errors
        ' from Close are ignored.
        Try
            tcp.Close()
        Catch ex As Exception

        End Try

    End Sub

End Class
