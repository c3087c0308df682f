Namespace LORVAVEX.PROCNASA

    ''' <summary>The SQL settings and formats the satellites' queries share.</summary>
    Public NotInheritable Class GlobalClass

        Private Sub New()
        End Sub

        ''' <summary>Dates written in SQL texts, read as day/month/year (CFSQL_SET_DATEFORMAT).</summary>
        Public Const FMT_DATE As String = "dd/MM/yyyy"
        ''' <summary>The date that stands for "no date".</summary>
        Public Const DBZeroDate As String = "01/01/1900"

        Public Const CFSQL_SET_DATEFORMAT As String = "SET DATEFORMAT dmy; "
        Public Const CFSQL_SET_DATEFIRST As String = "SET DATEFIRST 1; "
        Public Const CFSQL_RESET_DATEFORMAT As String = "SET DATEFORMAT mdy; "
        Public Const CFSQL_RESET_DATEFIRST As String = "SET DATEFIRST 7; "

        ''' <summary>The book (table) of the LNZ satellite and its keys; set by the program that installs it.</summary>
        Public Shared LNZ_BookName As String = String.Empty
        Public Shared LNZ_CUENTA_SAT As String = String.Empty
        Public Shared LNZ_UUID_SAT As String = String.Empty

    End Class

End Namespace
