Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.WinForms.ABCP.Controls

    ''' <summary>
    ''' Creates the administrator of the project in use ([GLOBAL].CONFIG) in its Pass database:
    ''' initials, name, login and password (typed twice).
    ''' </summary>
    Public Class BasicCreateAdminUserUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public ReadOnly InitialsTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly NameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly UserNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly PasswordTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly ConfirmPasswordTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly Errors As New ErrorProvider()
        Private NextTop As Integer = 8

        Public Sub New()
            Me.PasswordTextEdit.Properties.PasswordChar = "*"c
            Me.ConfirmPasswordTextEdit.Properties.PasswordChar = "*"c
            AddField("Iniciales:", InitialsTextEdit)
            AddField("Nombre:", NameTextEdit)
            AddField("Usuario:", UserNameTextEdit)
            AddField("Contraseña:", PasswordTextEdit)
            AddField("Confirmar:", ConfirmPasswordTextEdit)
            Me.Errors.ContainerControl = Me
        End Sub

        Protected Sub AddField(ByVal Caption As String, ByVal Edit As Control)
            Me.Controls.Add(New DevExpress.XtraEditors.LabelControl() With {.Text = Caption, .Location = New Point(8, NextTop + 3), .Size = New Size(90, 20)})
            Edit.Location = New Point(100, NextTop)
            Edit.Size = New Size(200, 20)
            Me.Controls.Add(Edit)
            NextTop += 28
            Me.Size = New Size(320, NextTop + 4)
        End Sub

        ''' <summary>True when every field is filled and both passwords agree; marks the fields that are not.</summary>
        Public Overridable Function ControlConfigurationIsValid() As Boolean
            Dim Valid As Boolean = True
            For Each Edit As Control In Me.Controls
                If TypeOf Edit Is DevExpress.XtraEditors.TextEdit Then
                    Errors.SetError(Edit, If(String.IsNullOrEmpty(Edit.Text.Trim()), "Dato requerido", String.Empty))
                    If String.IsNullOrEmpty(Edit.Text.Trim()) Then Valid = False
                End If
            Next
            If PasswordTextEdit.Text <> ConfirmPasswordTextEdit.Text Then
                Errors.SetError(ConfirmPasswordTextEdit, "Las contraseñas no coinciden")
                Valid = False
            End If
            Return Valid
        End Function

        ''' <summary>Adds the user to the Pass database of the project in use.</summary>
        Public Overridable Function CreateUser() As Boolean
            Return InsertUser([GLOBAL].CONFIG.PassConnectionString, Nothing)
        End Function

        Protected Function InsertUser(ByVal ConnectionString As String, ByVal LicenseSerial As String) As Boolean
            CoreFoundation.Chk_Net.BusinessLayer.CLS_SqlCommands.ExecuteNonQuery(ConnectionString,
                "INSERT INTO BOTS.USUARIOS (LOGIN, [CONTRASEÑA], INICIALES, NOMBRE, EMAIL, ACTIVO" & If(LicenseSerial Is Nothing, "", ", LicenseSerial") & ") " &
                "VALUES (@Login, @Password, @Initials, @Name, @Email, 1" & If(LicenseSerial Is Nothing, "", ", @LicenseSerial") & "); " &
                "INSERT INTO BOTS.USUARIOS_ADD (IdUsuario) VALUES (SCOPE_IDENTITY());",
                "@Login", UserNameTextEdit.Text.Trim(), "@Password", Funciones.Codifica_(PasswordTextEdit.Text),
                "@Initials", InitialsTextEdit.Text.Trim(), "@Name", NameTextEdit.Text.Trim(), "@Email", UserEmail, "@LicenseSerial", LicenseSerial)
            Return True
        End Function

        ''' <summary>The e-mail stored with the user; the administrator has none.</summary>
        Protected Overridable ReadOnly Property UserEmail As String
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
