' Stand-in for ADODB (the COM data-access library), which can't be had here: a Recordset that opens a URL over
' HTTP and reads its rows, read-only and forward. The answer is either XML whose row elements carry the fields
' as attributes (<z:row a="1" b="2"/>), or plain text, one row a line, fields split by tabs.
Imports System.Net
Imports System.Xml

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class Recordset
        Private ReadOnly _rows As New List(Of String())
        Private _pos As Integer

        Public Sub Open(Source As Object, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly,
                        Optional LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly, Optional Options As Integer = CommandTypeEnum.adCmdText)
            Dim answer As String
            Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
                answer = client.DownloadString(CStr(Source))
            End Using
            _rows.Clear()
            _pos = 0
            If answer.TrimStart().StartsWith("<") Then
                Dim doc As New XmlDocument
                doc.LoadXml(answer.Trim())
                For Each row As XmlElement In doc.SelectNodes("//*[local-name()='row']")
                    _rows.Add(row.Attributes.Cast(Of XmlAttribute).Where(Function(a) a.Prefix <> "xmlns" AndAlso a.Name <> "xmlns").Select(Function(a) a.Value).ToArray())
                Next
            Else
                For Each line In answer.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    _rows.Add(line.Split(vbTab))
                Next
            End If
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _pos >= _rows.Count
            End Get
        End Property

        ' A field the row does not have reads as Nothing.
        Public ReadOnly Property Fields(index As Integer) As Field
            Get
                Dim row = _rows(_pos)
                Return New Field With {.Value = If(index < row.Length, row(index), Nothing)}
            End Get
        End Property

        Public Sub MoveNext()
            _pos += 1
        End Sub
    End Class

End Namespace
