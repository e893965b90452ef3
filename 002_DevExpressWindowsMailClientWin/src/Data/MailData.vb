' Wraps one DataRow so mail fields can be read and written by column name. Each property goes
' straight to the row's column on every access, and nothing is cached, so setter changes land in
' the row at once.
Namespace Data
    Public Class MailData
        Private _row As DataRow
        Public Sub New(ByVal row As DataRow)
            _row = row
        End Sub

        Public ReadOnly Property Row As DataRow
            Get
                Return _row
            End Get
        End Property

        Public Property Priority As Integer
            Get
                ' CInt throws if the column holds DBNull or a non-numeric value. Attachment, Read
                ' and Flag are read the same way.
                Return CInt(_row("Priority"))
            End Get
            Set(value As Integer)
                _row("Priority") = value
            End Set
        End Property

        Public ReadOnly Property Attachment As Integer
            Get
                Return CInt(_row("Attachment"))
            End Get
        End Property

        Public Property Read As Integer
            Get
                Return CInt(_row("Read"))
            End Get
            Set(value As Integer)
                _row("Read") = value
            End Set
        End Property

        Public Property Flag As Integer
            Get
                Return CInt(_row("Flag"))
            End Get
            Set(value As Integer)
                _row("Flag") = value
            End Set
        End Property

        Public ReadOnly Property Subject As String
            Get
                ' Formatting through "{0}" turns a DBNull column into an empty string instead of
                ' throwing, unlike the integer properties.
                Return String.Format("{0}", _row("Subject"))
            End Get
        End Property

        Public ReadOnly Property From As String
            Get
                Return String.Format("{0}", _row("From"))
            End Get
        End Property
    End Class
End Namespace
