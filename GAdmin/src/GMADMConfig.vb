' Reads and writes the administrator name and password kept in the single-row Config table of the
' GAdmin database, using the module-level MDB connection.
Imports GAdmin.GGAdmin
Imports GBasic.GBasic
Friend Class GMADMConfig

  'Update nom
  Public Function Update(ByVal ADMConfig As GADMConfig, ByVal GCommit As Boolean) As Boolean
    Dim Query As String, commit As Boolean = True

    Query = "UPDATE Config SET Administrator=" & ADMConfig.Administrator.VBtoSQL
    Query = Query & ", Password=" & ADMConfig.Password.VBtoSQL

    If GCommit Then commit = MDB.BeginTransaction()
    If commit Then commit = MDB.ExecuteQuery(Query)
    If GCommit Then MDB.EndTransaction(commit)

    If Not commit Then
      GADMI.Error.Class = "GMADMConfig"
      GADMI.Error.Method = "Update"
      GADMI.Error.Info = ""
    End If
    Update = commit
  End Function

  Public Function FindConfig(ByRef ADMConfig As GADMConfig) As Boolean
    Dim Query As String
    Dim result As GBasic.GMDBResultSet = Nothing
    Dim nbr As Int32
    Dim ok As Boolean = True

    Query = "SELECT Administrator, Password"
    Query = Query & " FROM Config"
    ' ok requires the query to succeed and to return exactly one row; zero or several rows give
    ' False.
    ok = MDB.ExecuteQueryWithResult(Query, result, nbr) And nbr = 1
    If ok Then
      ADMConfig.Administrator.SQLToVB(result.rdoColumns("Administrator").Value)
      ADMConfig.Password.SQLToVB(result.rdoColumns("Password").Value)
    End If
    FindConfig = ok
  End Function
End Class 'GMADMConfig
