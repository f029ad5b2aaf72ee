Module general

Public CONNECTION_STRING As String
Public DATABASE_NAME As DATABASENAME
   Enum DATABASENAME
      MSACCESS = 1
      SQLSERVER = 2
      AccessDB = 1
      SQLServerDB = 2
      OleDB = 1
      SQL = 2
      Access = 1
      mdbUserDatabase = 1
      sqlUserDatabase = 2
      dbOLEDB = 1
      dbSQL = 2
   End Enum
   Public Const enm_AdminConfig_OLEDB As DATABASENAME = DATABASENAME.MSACCESS
   Public Const enm_AdminConfig_SQL As DATABASENAME = DATABASENAME.SQLSERVER

   Friend Enum EnumColEditMode
      Add = 1
      Edit = 2
      Delete = 3
      None = 4
   End Enum

   'Doubles the single quotes so that the text can be used inside an SQL string
   Public Function RepSingleQt(ByVal a_str_Text As String) As String
      Return Replace(a_str_Text, "'", "''")
   End Function

End Module
