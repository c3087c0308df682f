Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>
    ''' La base de un satélite que se instala en un proyecto: su nombre, descripción, sitio e icono, y los libros
    ''' que crea (GetBooksStructure). ExecuteAssemblyBookStructure crea o pone al día esos libros y registra el
    ''' ensamblado como instalado; UnInstallSatellite quita ese registro.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure

#Region "Enumeraciones"
        Public Enum eTableNames
            <Description("AssembliesInfo")> AssembliesInfo
        End Enum

        Public Enum eFieldNames
            <Description("ProgramCode")> AssemblyName
            <Description("Name")> AssemblyDescription
            <Description("Icon")> AssemblyIcon
            <Description("FileName")> ClassFullName
            <Description("Installed")> Active
            <Description("Url")> AssemblyUrl
            <Description("AssemblyXmlDir")> AssemblyXmlDir
            <Description("AssemblyEngineDir")> AssemblyEngineDir
        End Enum

        Public Enum eExceptions
            <Description("Error al cargar los datos: {0} {1} {2}")> Load_Data_Exception
        End Enum

        Public Enum eMessages
            <Description("Pila de llamadas:")> StackTrace
        End Enum
#End Region

#Region "Propiedades"
        ''' <summary>La tabla de avance (ProgressTableDataTable) cuyo primer renglón recibe el mensaje del paso.</summary>
        Public Property ProgressTable As DataTable
        Public Property ConnectionString As String
#End Region

#Region "Datos del satélite"
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyDescription() As String

        Public Overridable Function GetAssemblyUrl() As String
            Return String.Empty
        End Function

        Public Overridable Function GetAssemblyIcon() As Image
            Return Nothing
        End Function

        ''' <summary>Los libros que crea el satélite.</summary>
        Protected Overridable Function GetBooksStructure() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure)()
        End Function
#End Region

#Region "Instalación"
        Public Sub ExecuteAssemblyBookStructure()
            Dim conn As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString
            CLS_BookSchema.Verify(conn)
            For Each book As CLS_BookStructure In GetBooksStructure()
                Report(String.Format("Creando el libro {0}", book.Book.Name))
                book.Create(conn)
            Next
            Call New CLS_AppExtAssemblyBookConfig() With {.ConnectionString = conn}.SaveAssemblyInformation(GetAssemblyName())
            Report(String.Format("{0} instalado", GetAssemblyName()))
        End Sub

        Public Sub UnInstallSatellite(ByVal ProjectCode As String)
            Call New CLS_AppExtAssemblyBookConfig() With {.ConnectionString = ConnectionString}.DeleteAssemblyInformation(GetAssemblyName())
            Report(String.Format("{0} desinstalado del proyecto {1}", GetAssemblyName(), ProjectCode))
        End Sub

        Private Sub Report(ByVal Message As String)
            If ProgressTable IsNot Nothing AndAlso ProgressTable.Rows.Count > 0 AndAlso ProgressTable.Columns.Contains("Message") Then
                ProgressTable.Rows(0)("Message") = Message
            End If
        End Sub
#End Region

    End Class

End Namespace
