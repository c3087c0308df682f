Namespace Classes
    Partial Public Class CLS_SatelliteInstaller

        ''' <summary>
        ''' Captions of the install wizard's message boxes (xCNC270010).
        ''' </summary>
        Public Structure MessageTitle
            Private _Reserved As Byte

            Public Const Information As String = "Información"
            Public Const Warning As String = "Advertencia"
            Public Const Question As String = "Confirmación"
            Public Const Advert As String = "Aviso"
        End Structure

        ''' <summary>
        ''' Extensions of the installer's files: the logs are text files, as CLS_Process writes them.
        ''' </summary>
        Public Structure ext
            Private _Reserved As Byte

            Public Const LogFile As String = ".txt"
        End Structure

    End Class
End Namespace
