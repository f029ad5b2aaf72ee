Module general

Public CONNECTION_STRING As String
Public DATABASE_NAME As DATABASENAME
   Enum DATABASENAME
      MSACCESS = 1
      SQLSERVER = 2
   End Enum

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
