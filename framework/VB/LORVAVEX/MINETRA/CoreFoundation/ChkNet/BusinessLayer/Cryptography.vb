Namespace LORVAVEX.MINETRA.CoreFoundation.ChkNet.BusinessLayer.Cryptography

    ''' <summary>Valores fijos de Chk_Net que lee la conciliación de pagos del ERP (CLS_PagosERP_DAL).</summary>
    Public NotInheritable Class Variables

        Private Sub New()
        End Sub

        ''' <summary>Claves de error de validación de CFDI que se escriben en los comentarios de un renglón; el renglón que
        ''' las lleva no se guarda. El valor es la propia clave.</summary>
        Public Const CHKNET_CFDI_VALIDACION_NOCANCELADO As String = "CHKNET_CFDI_VALIDACION_NOCANCELADO"
        Public Const CHKNET_CFDI_GENERAL_ERROR As String = "CHKNET_CFDI_GENERAL_ERROR"

        ''' <summary>Credencial cifrada del servicio de licencias. No se incluye: queda vacía, AES256_Decrypt la devuelve
        ''' vacía y el servicio rechaza la consulta.</summary>
        Public Shared ReadOnly New_CVPL As String = String.Empty

        Public Const Msg_Err_ProjNotFoundRemote As String = "No se encontró el proyecto {0} en el servidor de licencias."
        Public Const Msg_Err_DB_NotConnected As String = "No fue posible conectarse a la base de datos del proyecto {0}."

    End Class

End Namespace
