' Maintains the Season table through the MDB data object: insert, update, lookup by code or by
' current status, deletion, and status changes. Statements are built as SQL text from the season's
' typed fields, with date and boolean literals formatted for MDB.BaseType. Write methods open and
' end a transaction only when GCommit is True, so a caller can group several calls in one
' transaction of its own. Lookups succeed only when exactly one row matches.
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic
Imports GSale
Imports GData
Imports GInvoicing
Imports GTransmission
Imports GAccount
Imports GStock
Imports GBasicCS

Friend Class GMSeason
    ''' <summary>
    ''' Zipped is always written as False, whatever the season holds. StartDate goes through
    ''' DateVBtoSQL, while EndDate goes through DateTimeVBtoSQL.
    ''' </summary>
    Public Function AddNewSeason(ByVal season As GSeason, ByVal GCommit As Boolean) As Boolean
        ' ajoute une nouvelle saison dans la table
        Dim RetValue As Boolean
        Dim SQLText As String
        
        RetValue = True
        SQLText = "INSERT INTO Season (Code, Label, StartDate, EndDate, Path, Zipped, Status)"
        SQLText = SQLText & " VALUES (" & _
                  season.Code.VBtoSQL
        SQLText = SQLText & "," & _
                  season.Label.VBtoSQL
        SQLText = SQLText & "," & _
                  season.StartDate.DateVBtoSQL(MDB.BaseType)
        SQLText = SQLText & "," & _
                  season.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLText = SQLText & "," & _
                  season.Path.VBtoSQL
        SQLText = SQLText & "," & _
                  New GBBoolean(False).VBtoSQL(MDB.BaseType)
        SQLText = SQLText & "," & _
                  season.Status.VBtoSQL
                  
        SQLText = SQLText & ")"
        ' When GCommit is False, no transaction is opened or ended here. EndTransaction receives
        ' RetValue, so it learns whether the insert, or the begin itself, failed.
        If GCommit Then RetValue = MDB.BeginTransaction
        If RetValue Then RetValue = MDB.ExecuteQuery(SQLText)
        If GCommit Then MDB.EndTransaction(RetValue)
        
        LogFile.LogStatus(TraceLevel.Info, String.Format("Add new season ({0})", season.Code.Value), RetValue)
        AddNewSeason = RetValue
    End Function
    
    ''' <summary>
    ''' Rewrites every column except Code, matching the row on Code; Zipped is reset to False on
    ''' each update.
    ''' </summary>
    Public Function UpdateSeason(ByRef season As GSeason, ByRef GCommit As Boolean) As Boolean
        ' met à jour la saison dans la table
        Dim SQLText As String
        Dim RetValue As Boolean
        
        RetValue = True
        SQLText = "UPDATE Season SET Label=" & _
                  season.Label.VBtoSQL
        SQLText = SQLText & ", StartDate=" & _
                  season.StartDate.DateVBtoSQL(MDB.BaseType)
        SQLText = SQLText & ", EndDate=" & _
                  season.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLText = SQLText & ", Path=" & _
                  season.Path.VBtoSQL
        SQLText = SQLText & ", Status=" & _
                  season.Status.VBtoSQL
        SQLText = SQLText & ", Zipped=" & _
                  New GBBoolean(False).VBtoSQL(MDB.BaseType)
        ' VBtoSQLEgal supplies both the comparison operator and the quoted value placed after the
        ' column name.
        SQLText = SQLText & " WHERE Code" & season.Code.VBtoSQLEgal
        
        If GCommit Then RetValue = MDB.BeginTransaction
        If RetValue Then RetValue = MDB.ExecuteQuery(SQLText)
        If GCommit Then MDB.EndTransaction(RetValue)
        
        LogFile.LogStatus(TraceLevel.Info, String.Format("Update season ({0})", season.Code.Value), RetValue)
        UpdateSeason = RetValue
    End Function
    
    ''' <summary>
    ''' Requires the count returned in i to be exactly 1. Zero or several matches fail and record an
    ''' alert error naming the code. Zipped is selected but not copied into season.
    ''' </summary>
    Public Function FindSeason(ByRef Code As GBString, ByRef season As GSeason) As Boolean
        ' recherche la saison Code dans la table
        Dim RetValue As Boolean
        Dim SQLText As String
        Dim rdoResult As GMDBResultSet = Nothing
        
        SQLText = "SELECT Code, Label, StartDate, EndDate, Path, Zipped, Status"
        SQLText = SQLText & " FROM Season"
        SQLText = SQLText & " WHERE Code" & Code.VBtoSQLEgal
        Dim i As Integer
        
        RetValue = MDB.ExecuteQueryWithResult(SQLText, rdoResult, i) And (i = 1)
        If RetValue Then
            season.Code.SQLToVB(rdoResult.rdoColumns("Code").Value)
            season.Label.SQLToVB(rdoResult.rdoColumns("Label").Value)
            season.StartDate.Value = CDate(rdoResult.rdoColumns("StartDate").Value)
            season.EndDate.Value = CDate(rdoResult.rdoColumns("EndDate").Value)
            season.Path.SQLToVB(rdoResult.rdoColumns("Path").Value)
            season.Status.SQLToVB(rdoResult.rdoColumns("Status").Value)
            rdoResult.Close()
        Else
            GBasicGBGlobal_definst.GB.Error.InitWithString("La saison ne fait pas partie de la liste des saisons", GBasic.GDeclaration.EErrorLevel.ALERT_MSGBOX, "GMSeason", "FindSeason", Code.Value, "", 0, "")
        End If
        
        FindSeason = RetValue
    End Function
    
    Public Function DeleteSeason(ByRef Code As GBString, ByRef GCommit As Boolean) As Boolean
        ' supprime la saison Code de la table
        Dim RetValue As Boolean
        Dim SQLText As String
        
        RetValue = True
        SQLText = "DELETE FROM Season"
        SQLText = SQLText & " WHERE Code" & Code.VBtoSQLEgal
        If GCommit Then RetValue = MDB.BeginTransaction
        If RetValue Then
            RetValue = MDB.ExecuteQuery(SQLText)
            ' EndTransaction is called only when the delete actually ran, unlike in AddNewSeason
            ' and UpdateSeason.
            If GCommit Then MDB.EndTransaction(RetValue)
        End If
        LogFile.LogStatus(TraceLevel.Info, String.Format("Delete season ({0})", Code.Value), RetValue)
        DeleteSeason = RetValue
    End Function
    
    ''' <summary>
    ''' The added Status condition means only a season still marked Current is changed to Closed; a
    ''' season in any other status is left untouched.
    ''' </summary>
    Public Function CloseCurrent(ByRef Code As GBString, ByRef GCommit As Boolean) As Boolean
        ' ferme la saison en cours (Status->Termine)
        Dim RetValue As Boolean
        Dim SQLText As String
        
        SQLText = "UPDATE Season SET Status=" & GDeclaration.EStatus.Closed
        SQLText = SQLText & " WHERE Code" & Code.VBtoSQLEgal
        SQLText = SQLText & " AND Status=" & GDeclaration.EStatus.Current
        RetValue = True
        If GCommit Then RetValue = MDB.BeginTransaction
        If RetValue Then
            RetValue = MDB.ExecuteQuery(SQLText)
            If GCommit Then MDB.EndTransaction(RetValue)
        End If
        LogFile.LogStatus(TraceLevel.Info, "Update season status", RetValue)
        CloseCurrent = RetValue
    End Function
    
    ''' <summary>
    ''' Fails without recording an error when no season, or more than one season, is marked Current.
    ''' </summary>
    Public Function FindCurrent(ByRef season As GSeason) As Boolean
        ' charge la saison en statut active
        Dim RetValue As Boolean
        Dim SQLText As String
        Dim rdoResult As GMDBResultSet = Nothing
        
        SQLText = "SELECT Code, Label, StartDate, EndDate, Path, Zipped, Status"
        SQLText = SQLText & " FROM Season"
        SQLText = SQLText & " WHERE Status= " & GDeclaration.EStatus.Current
        Dim i As Integer
        
        RetValue = MDB.ExecuteQueryWithResult(SQLText, rdoResult, i) And (i = 1)
        If RetValue Then
            season.Code.SQLToVB(rdoResult.rdoColumns("Code").Value)
            season.Label.SQLToVB(rdoResult.rdoColumns("Label").Value)
            season.StartDate.Value = CDate(rdoResult.rdoColumns("StartDate").Value)
            season.EndDate.Value = CDate(rdoResult.rdoColumns("EndDate").Value)
            season.Path.SQLToVB(rdoResult.rdoColumns("Path").Value)
            season.Status.SQLToVB(rdoResult.rdoColumns("Status").Value)
            rdoResult.Close()
        End If
        
        FindCurrent = RetValue
    End Function
    
    ''' <summary>
    ''' Marks the season Current without changing the other seasons and without a transaction. A
    ''' caller wanting a single current season must first close the previous one, for example with
    ''' CloseCurrent; otherwise FindCurrent finds two rows and fails.
    ''' </summary>
    Public Function SetCurrent(ByRef season As GSeason) As Boolean
        Dim RetValue As Boolean
        Dim SQLText As String
        
        SQLText = "UPDATE Season SET Status=" & GDeclaration.EStatus.Current
        SQLText = SQLText & " WHERE Code" & season.Code.VBtoSQLEgal
        RetValue = MDB.ExecuteQuery(SQLText)
        LogFile.LogStatus(TraceLevel.Info, "Update season status", RetValue)
        SetCurrent = RetValue
    End Function
End Class
