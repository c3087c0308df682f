Namespace LORVAVEX.MINETRA.WinForms.Common.Controls

    ''' <summary>The network proxy to reach the internet through: server, port, user, password and domain.</summary>
    Public Class ProxyConfigurationXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Private ReadOnly ServerTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly PortTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly UserNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly PasswordTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly DomainTextEdit As New DevExpress.XtraEditors.TextEdit()

        Public Sub New()
            Me.PasswordTextEdit.Properties.PasswordChar = "*"c
            Dim Top As Integer = 8
            For Each Field In {Tuple.Create("Servidor:", CType(ServerTextEdit, Control)), Tuple.Create("Puerto:", CType(PortTextEdit, Control)),
                               Tuple.Create("Usuario:", CType(UserNameTextEdit, Control)), Tuple.Create("Contraseña:", CType(PasswordTextEdit, Control)),
                               Tuple.Create("Dominio:", CType(DomainTextEdit, Control))}
                Me.Controls.Add(New DevExpress.XtraEditors.LabelControl() With {.Text = Field.Item1, .Location = New Point(8, Top + 3), .Size = New Size(80, 20)})
                Field.Item2.Location = New Point(96, Top)
                Field.Item2.Size = New Size(220, 20)
                Me.Controls.Add(Field.Item2)
                Top += 28
            Next
            Me.Size = New Size(330, Top + 4)
        End Sub

        Public ReadOnly Property ProxyServer As String
            Get
                Return ServerTextEdit.Text.Trim()
            End Get
        End Property

        ''' <summary>The port typed; 80 when it is not a number.</summary>
        Public ReadOnly Property ProxyPort As Integer
            Get
                Dim Port As Integer
                Return If(Integer.TryParse(PortTextEdit.Text.Trim(), Port), Port, 80)
            End Get
        End Property

        Public ReadOnly Property ProxyUserName As String
            Get
                Return UserNameTextEdit.Text.Trim()
            End Get
        End Property

        Public ReadOnly Property ProxyPass As String
            Get
                Return PasswordTextEdit.Text
            End Get
        End Property

        Public ReadOnly Property ProxyDomain As String
            Get
                Return DomainTextEdit.Text.Trim()
            End Get
        End Property

    End Class

End Namespace
