Imports System.IO
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Framework

    Public Class ProcnasaConfigTests

        <Fact>
        Public Sub Config99_SavesEncryptedAndReadsBack()
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "ProcnasaConfigTests_" & Guid.NewGuid().ToString("N"))
            Try
                Dim oSaved As New CLS_Config99("ConfigPM.xml", sFolder) With {
                    .Server = "127.0.0.1", .Username = "sa", .Password = "s3cr3t",
                    .DbSystem = "EBOOK", .DbEstuder = "ESTUDER", .DbPass = "PASS", .ProjectCode = "42"}
                oSaved.PassConnectionString = "Data Source=other;Initial Catalog=PASS2"
                oSaved.LoadXMLSchema()
                oSaved.Save()
                Assert.DoesNotContain("s3cr3t", File.ReadAllText(Path.Combine(sFolder, "ConfigPM.xml")))

                Dim oRead As New CLS_Config99("ConfigPM.xml", sFolder)
                oRead.Read()
                Assert.Equal("42", oRead.ProjectCode)
                Assert.Equal("s3cr3t", oRead.Password)
                Assert.Contains("Initial Catalog=EBOOK", oRead.SystemConnectionString)
                Assert.Contains("User ID=sa", oRead.EstuderConnectionString)
                Assert.Contains("Initial Catalog=ESTUDER", oRead.EstuderConnectionString)
                Assert.Equal("Data Source=other;Initial Catalog=PASS2", oRead.PassConnectionString)
            Finally
                If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
            End Try
        End Sub

        <Fact>
        Public Sub Config99_ReadWithoutFileFails()
            Dim oConfig As New CLS_Config99("Missing.xml", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")))
            Assert.Throws(Of FileNotFoundException)(Sub() oConfig.Read())
        End Sub

        <Fact>
        Public Sub Encryption_ForeignTextDecryptsToEmpty()
            Assert.Equal("admin", CLS_Encryption.Decrypt(CLS_Encryption.Encrypt("admin")))
            Assert.Equal(String.Empty, CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER"))
            Assert.Equal(String.Empty, CLS_Encryption.AES256_Decrypt("uVGPqCxyFuVk16Q3INOKuQ=="))
        End Sub

        <Fact>
        Public Sub StringLimit_CutsWithSuffixWithinLimit()
            Assert.Equal("abcdefg...", Funciones.StringLimit("abcdefghijklmnop", 10, "..."))
            Assert.Equal("short", Funciones.StringLimit("short", 10, "..."))
            Assert.Equal("O''Brien", Funciones.sqlEscape("O'Brien"))
        End Sub

    End Class

End Namespace
