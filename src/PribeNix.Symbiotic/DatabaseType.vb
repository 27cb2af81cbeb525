''' <summary>
''' The database kinds the factories and the code generator support. SQLite is spelled so because
''' the C# provider matches the name by case.
''' </summary>
Public Enum DatabaseType
    MSSqlServer
    Oracle
    DB2LUW
    MySql
    SQLite
    PostgreSql
    Firebird
End Enum
