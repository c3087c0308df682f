Imports System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace LORVAVEX.PROCNASA

    ''' <summary>Small text and path helpers shared by the satellites.</summary>
    Public Module Funciones

        ''' <summary>The text made safe inside a SQL literal ('...'): each quote doubled.</summary>
        Public Function sqlEscape(ByVal Text As String) As String
            If Text Is Nothing Then Return String.Empty
            Return Text.Replace("'", "''")
        End Function

        ''' <summary>
        ''' The text cut to at most MaxLength characters: when longer, its start followed by Suffix,
        ''' the two together MaxLength long.
        ''' </summary>
        Public Function StringLimit(ByVal Text As String, ByVal MaxLength As Integer, ByVal Suffix As String) As String
            If Text Is Nothing OrElse Text.Length <= MaxLength Then Return Text
            Suffix = If(Suffix, String.Empty)
            If Suffix.Length >= MaxLength Then Return Text.Substring(0, MaxLength)
            Return Text.Substring(0, MaxLength - Suffix.Length) & Suffix
        End Function

        ''' <summary>The folder path ending in a separator, ready to have a file name appended.</summary>
        Public Function mod_path_(ByVal FolderPath As String) As String
            If String.IsNullOrEmpty(FolderPath) Then Return FolderPath
            If FolderPath.EndsWith("\") OrElse FolderPath.EndsWith("/") Then Return FolderPath
            Return FolderPath & Path.DirectorySeparatorChar
        End Function

        ''' <summary>A password as it is stored in the users table (CONTRASEÑA): encrypted, the same text always giving the same value.</summary>
        Public Function Codifica_(ByVal Text As String) As String
            Return CLS_Encryption.Encrypt(Text)
        End Function

    End Module

End Namespace
