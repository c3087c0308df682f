Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.Common.Controls

    ''' <summary>
    ''' Restores a project's three databases (Pass, Estuder, eBook) from backup files on a server:
    ''' the server and login, and for each database its new name and the backup file (as the
    ''' server sees it; a name alone is read from the server's default backup folder).
    ''' </summary>
    Public Class RestoreProjectDatabaseXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public ReadOnly ServerTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly UserNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly PasswordTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly PassDatabaseNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly EstuderDatabaseNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly eBookDatabaseNameTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly PassBackupFileTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly EstuderBackupFileTextEdit As New DevExpress.XtraEditors.TextEdit()
        Private ReadOnly eBookBackupFileTextEdit As New DevExpress.XtraEditors.TextEdit()

        Public Sub New()
            Me.PasswordTextEdit.Properties.PasswordChar = "*"c
            AddRow(0, "Servidor:", ServerTextEdit, Nothing, Nothing)
            AddRow(1, "Usuario:", UserNameTextEdit, "Contraseña:", PasswordTextEdit)
            AddRow(2, "Base de datos Pass:", PassDatabaseNameTextEdit, "Respaldo:", PassBackupFileTextEdit)
            AddRow(3, "Base de datos Estuder:", EstuderDatabaseNameTextEdit, "Respaldo:", EstuderBackupFileTextEdit)
            AddRow(4, "Base de datos eBook:", eBookDatabaseNameTextEdit, "Respaldo:", eBookBackupFileTextEdit)
            Me.Size = New Size(700, 5 * 30 + 10)
        End Sub

        Private Sub AddRow(ByVal Row As Integer, ByVal Caption As String, ByVal Edit As Control, ByVal SecondCaption As String, ByVal SecondEdit As Control)
            Dim Top As Integer = 8 + Row * 30
            Me.Controls.Add(New DevExpress.XtraEditors.LabelControl() With {.Text = Caption, .Location = New Point(8, Top + 3), .Size = New Size(140, 20)})
            Edit.Location = New Point(150, Top)
            Edit.Size = New Size(180, 20)
            Me.Controls.Add(Edit)
            If SecondEdit IsNot Nothing Then
                Me.Controls.Add(New DevExpress.XtraEditors.LabelControl() With {.Text = SecondCaption, .Location = New Point(345, Top + 3), .Size = New Size(80, 20)})
                SecondEdit.Location = New Point(430, Top)
                SecondEdit.Size = New Size(260, 20)
                Me.Controls.Add(SecondEdit)
            End If
        End Sub

        ''' <summary>
        ''' Restores the three databases; throws naming the first field left empty or the error of
        ''' the restore that failed.
        ''' </summary>
        Public Function RestoreProjectDatabases() As Boolean
            For Each Field In {Tuple.Create(ServerTextEdit, "el servidor"),
                               Tuple.Create(PassDatabaseNameTextEdit, "el nombre de la base de datos Pass"), Tuple.Create(PassBackupFileTextEdit, "el respaldo de la base de datos Pass"),
                               Tuple.Create(EstuderDatabaseNameTextEdit, "el nombre de la base de datos Estuder"), Tuple.Create(EstuderBackupFileTextEdit, "el respaldo de la base de datos Estuder"),
                               Tuple.Create(eBookDatabaseNameTextEdit, "el nombre de la base de datos eBook"), Tuple.Create(eBookBackupFileTextEdit, "el respaldo de la base de datos eBook")}
                If String.IsNullOrEmpty(Field.Item1.Text.Trim()) Then
                    Throw New Exception(String.Format("Indique {0}.", Field.Item2))
                End If
            Next
            Dim Smo As New CLS_SMO()
            For Each Database In {Tuple.Create(PassDatabaseNameTextEdit, PassBackupFileTextEdit),
                                  Tuple.Create(EstuderDatabaseNameTextEdit, EstuderBackupFileTextEdit),
                                  Tuple.Create(eBookDatabaseNameTextEdit, eBookBackupFileTextEdit)}
                Smo.RestoreDatabase(New CLS_SQLConnectionInfo(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text, Database.Item1.Text.Trim()),
                                    Database.Item2.Text.Trim())
            Next
            Return True
        End Function

    End Class

End Namespace
