''' <summary>
''' Reads postal-code and country lists from whichever backend DATABASE_NAME selects, passing a
''' fixed query to the OleDb or SQL FetchData helper and returning its DataSet. Zip rows come from a
''' per-country table named "Zip-" plus the country name, sorted by city. Any "]" in the name is
''' doubled so the name stays inside the bracketed identifier; for example, "Austria" gives
''' [Zip-Austria]. Country values are the NatShort column of the nATION table, sorted. Errors are
''' re-raised with their original number, source and description.
''' </summary>
Public Class doZipEuropeManager

    Public Function getAlldoZipEurope(ByVal a_str_CountryName As String) As DataSet
        On Error GoTo GetErr

        Dim a_str_SQLQuery As String

        a_str_SQLQuery = "Select * from [Zip-" & Replace(a_str_CountryName, "]", "]]") & "]" & " order by city ASC"

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                Return DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLQuery)
            Case DATABASENAME.SQL
                Return DORNERIO.SQL.generalSQL.FetchData(a_str_SQLQuery)
        End Select

        Exit Function
GetErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    Public Function getAlldistinctCountry() As DataSet
        On Error GoTo GetErr

        Dim a_str_SQLQuery As String

        'To get list of different country in situation 3 we are using the nation from tbnation.

        a_str_SQLQuery = "Select NatShort from [nATION] order by nATsHORT"

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                Return DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLQuery)
            Case DATABASENAME.SQL
                Return DORNERIO.SQL.generalSQL.FetchData(a_str_SQLQuery)
        End Select

        Exit Function
GetErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function


End Class
