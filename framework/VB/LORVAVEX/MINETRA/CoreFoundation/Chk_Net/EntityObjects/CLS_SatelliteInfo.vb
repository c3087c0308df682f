Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

    ''' <summary>
    ''' A satellite (add-on program) registered in a project. ProgramCode is its name.
    ''' </summary>
    <Serializable()>
    Public Class CLS_SatelliteInfo

        Public Property ProgramCode As String
        Public Property Version As String
        Public Property SerialKey As String
        Public Property CreationDate As DateTime
        Public Property ExpirationDate As DateTime

        ''' <summary>The satellite's name, as the installer's log file names read it.</summary>
        Public ReadOnly Property Satellite As String
            Get
                Return ProgramCode
            End Get
        End Property

    End Class

End Namespace
