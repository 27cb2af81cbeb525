''' <summary>
''' Checks that SQL Server's column definition reports binary type ids as DbType.Binary.
''' </summary>
Public Class ProviderSqlServerTests

    <Fact>
    Public Sub BinaryAndRowVersionColumnsAreBinary()
        ' sys.types ids: 165 varbinary, 189 timestamp (rowversion).
        Assert.All({165, 189}, Sub(id) Assert.Equal(DbType.Binary, New Symbiotic.DataProviderSqlServer.ColumnDefinition With {.ConvertType = id}.DataType))
    End Sub

End Class
