''' <summary>Connection strings of the test servers (tests/servers.sh makes them on localhost); an environment variable overrides each.</summary>
Public Module TestSettings
    Public ReadOnly PostgreSql As String = Setting("PRIBENIX_PG", "Host=localhost;Database=pribenix;Username=pribenix;Password=pribenix")
    Public ReadOnly MySql As String = Setting("PRIBENIX_MYSQL", "Server=localhost;Database=pribenix;User ID=pribenix;Password=pribenix")
    Public ReadOnly Firebird As String = Setting("PRIBENIX_FIREBIRD", "DataSource=localhost;Database=/var/lib/firebird/3.0/data/pribenix.fdb;User=SYSDBA;Password=masterkey")

    Private Function Setting(name As String, defaultValue As String) As String
        Return If(Environment.GetEnvironmentVariable(name), defaultValue)
    End Function
End Module
