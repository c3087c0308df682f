Namespace LORVAVEX.PROCNASA.Data

    ''' <summary>
    ''' Typed tables the long jobs fill to report their progress: ProgressTable holds one row with the
    ''' scale and the current value and message; StepProgressTable holds one row per step with its result.
    ''' </summary>
    <Serializable()>
    Public Class GeneralTables
        Inherits DataSet

        Public Sub New()
            MyBase.New("GeneralTables")
            Tables.Add(New ProgressTableDataTable())
            Tables.Add(New StepProgressTableDataTable())
        End Sub

        Public ReadOnly Property ProgressTable As ProgressTableDataTable
            Get
                Return CType(Tables("ProgressTable"), ProgressTableDataTable)
            End Get
        End Property

        Public ReadOnly Property StepProgressTable As StepProgressTableDataTable
            Get
                Return CType(Tables("StepProgressTable"), StepProgressTableDataTable)
            End Get
        End Property

#Region "ProgressTable"
        <Serializable()>
        Public Class ProgressTableDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("ProgressTable")
                Columns.Add("Maximum", GetType(Integer)).DefaultValue = 0
                Columns.Add("Minimum", GetType(Integer)).DefaultValue = 0
                Columns.Add("Value", GetType(Integer)).DefaultValue = 0
                Columns.Add("Message", GetType(String)).DefaultValue = String.Empty
            End Sub

            Default Public ReadOnly Property Item(ByVal index As Integer) As ProgressTableRow
                Get
                    Return CType(Rows(index), ProgressTableRow)
                End Get
            End Property

            Public Function NewProgressTableRow() As ProgressTableRow
                Return CType(NewRow(), ProgressTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ProgressTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ProgressTableRow)
            End Function


            Protected Overrides Function CreateInstance() As DataTable
                Return New ProgressTableDataTable()
            End Function
        End Class

        Public Class ProgressTableRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Maximum As Integer
                Get
                    Return CInt(Me("Maximum"))
                End Get
                Set(value As Integer)
                    Me("Maximum") = value
                End Set
            End Property

            Public Property Minimum As Integer
                Get
                    Return CInt(Me("Minimum"))
                End Get
                Set(value As Integer)
                    Me("Minimum") = value
                End Set
            End Property

            Public Property Value As Integer
                Get
                    Return CInt(Me("Value"))
                End Get
                Set(value As Integer)
                    Me("Value") = value
                End Set
            End Property

            Public Property Message As String
                Get
                    Return If(IsDBNull(Me("Message")), String.Empty, CStr(Me("Message")))
                End Get
                Set(value As String)
                    Me("Message") = value
                End Set
            End Property
        End Class
#End Region

#Region "StepProgressTable"
        <Serializable()>
        Public Class StepProgressTableDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("StepProgressTable")
                Columns.Add("Step", GetType(Integer)).DefaultValue = 0
                Columns.Add("StepDescription", GetType(String)).DefaultValue = String.Empty
                Columns.Add("StepMessage", GetType(String)).DefaultValue = String.Empty
                Columns.Add("StepResult", GetType(Boolean)).DefaultValue = False
            End Sub

            Default Public ReadOnly Property Item(ByVal index As Integer) As StepProgressTableRow
                Get
                    Return CType(Rows(index), StepProgressTableRow)
                End Get
            End Property

            Public Function NewStepProgressTableRow() As StepProgressTableRow
                Return CType(NewRow(), StepProgressTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New StepProgressTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(StepProgressTableRow)
            End Function


            Protected Overrides Function CreateInstance() As DataTable
                Return New StepProgressTableDataTable()
            End Function
        End Class

        Public Class StepProgressTableRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>The step number (column "Step").</summary>
            Public Property _Step As Integer
                Get
                    Return CInt(Me("Step"))
                End Get
                Set(value As Integer)
                    Me("Step") = value
                End Set
            End Property

            Public Property StepDescription As String
                Get
                    Return If(IsDBNull(Me("StepDescription")), String.Empty, CStr(Me("StepDescription")))
                End Get
                Set(value As String)
                    Me("StepDescription") = value
                End Set
            End Property

            Public Property StepMessage As String
                Get
                    Return If(IsDBNull(Me("StepMessage")), String.Empty, CStr(Me("StepMessage")))
                End Get
                Set(value As String)
                    Me("StepMessage") = value
                End Set
            End Property

            Public Property StepResult As Boolean
                Get
                    Return CBool(Me("StepResult"))
                End Get
                Set(value As Boolean)
                    Me("StepResult") = value
                End Set
            End Property
        End Class
#End Region

    End Class

End Namespace
