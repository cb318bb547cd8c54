' Names three database back ends as enum values: Access, SQL Server and Oracle.
Namespace PDL
Public Enum BELMEMEX_DatabaseType
    [Access]
    [SQL_Server]
    [Oracle]
End Enum
End Namespace
