Imports Xunit

''' <summary>
''' The loaded database for the look-up and survey tests: tests/run.sh starts the stand-in SQL Server
''' with src/Database/*.sql, and this writes the registry settings the library reads, as the host's
''' installer would, pointing at it (port RDSAP_SQL_PORT, catalog lsRdSAP2009Tests).
''' </summary>
Public Class DatabaseFixture

    Public Sub New()
        Dim strPort As String = Environment.GetEnvironmentVariable("RDSAP_SQL_PORT")
        Assert.False(String.IsNullOrEmpty(strPort), "RDSAP_SQL_PORT is not set: run the tests with tests/run.sh")
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\AldaVia")
            objKey.SetValue("SQLServer", "127.0.0.1," & strPort)
            objKey.SetValue("SQLDatabase", "RdSAP2009Tests")
        End Using
    End Sub

End Class

<CollectionDefinition("Database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of DatabaseFixture)
End Class
