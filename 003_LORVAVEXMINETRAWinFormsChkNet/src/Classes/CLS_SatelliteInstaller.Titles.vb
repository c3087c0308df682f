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
        ''' Where the installer's log name ends its folder: xCNC270010 cuts the log's folder from
        ''' LogFullFileName at the last separator.
        ''' </summary>
        Public Structure ext
            Private _Reserved As Byte

            Public Shared ReadOnly LogFile As String = IO.Path.DirectorySeparatorChar
        End Structure

    End Class
End Namespace
