Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.WinForms.ABCP.Controls

    ''' <summary>
    ''' Creates the super-user of the company in DbMinetra ([GLOBAL].CONFIG_CORP) for the licence in
    ''' License: the administrator's fields plus e-mail and telephone.
    ''' </summary>
    Public Class BasicCreateSuperUserUserControl
        Inherits BasicCreateAdminUserUserControl

        Public ReadOnly EmailTextEdit As New DevExpress.XtraEditors.TextEdit()
        Public ReadOnly TelefonoTextEdit As New DevExpress.XtraEditors.TextEdit()

        ''' <summary>The serial key of the licence the super-user belongs to.</summary>
        Public Property License As String

        Public Sub New()
            AddField("Correo:", EmailTextEdit)
            AddField("Teléfono:", TelefonoTextEdit)
        End Sub

        Public Overrides Function CreateUser() As Boolean
            Return InsertUser([GLOBAL].CONFIG_CORP.DbMinetraConnectionString, If(License, String.Empty))
        End Function

        Protected Overrides ReadOnly Property UserEmail As String
            Get
                Return EmailTextEdit.Text.Trim()
            End Get
        End Property

    End Class

End Namespace
