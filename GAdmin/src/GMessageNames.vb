' The names that the files of this part give to its message domains and status values without
' declaring them anywhere: each is the part's own domain (GDeclaration.EGADMDomain) or value.

Partial Public Class GDeclaration
    ''' <summary>
    ''' The statuses that GMSeason writes into the Season table (those of GSeasonStatus) and the
    ''' flags of a cash state that GMLockDatabase leaves locked, beyond those of
    ''' GSale.GDeclaration.ECashStateStatus.
    ''' </summary>
    Public Enum EStatus
        Current = GSeasonStatus.ESSCurrent
        Closed = GSeasonStatus.ESSClosed
        Canceled = 128
        Printed = 256
    End Enum

    ''' <summary>A season whose shared databases stay in GSharedPath (GMFileSeason.Activate).</summary>
    Public Enum EnumSeasonStatus
        E_SS_Shared = 4
    End Enum
End Class

''' <summary>The message domain of frmAccountAnalyser.</summary>
Friend Enum EFormID
    EAn_AccountAnalyser = GDeclaration.EGADMDomain.EGADMDfrmAccountAnalyser
End Enum

''' <summary>The message domains and numbers of frmDBCreate: its own (10) and those of the databases (12).</summary>
Friend Class GGDeclaration
    Friend Enum EMesType
        ETypeSQLServer = GDeclaration.EGADMDomain.EGADMDfrmSQLServer
        ETypeMsgSQLServer = GDeclaration.EGADMDomain.EGADMDDBMessages
    End Enum

    Friend Enum EMsgSQLServer
        EMsgCreateDatabaseOk = GDeclaration.EDBMessages.EDBMSuccess
        EMsgDatabaseNotExist = GDeclaration.EDBMessages.EDBMDatabaseNotFound
        ECaptionDatabasesFound = GDeclaration.EDBMessages.EDBMChooseDBName
        ELblAvailableDBServers = GDeclaration.EDBMessages.EDBMDBList
    End Enum
End Class

''' <summary>The message domains of frmDBTransfert: its own (13) and those of the databases (12).</summary>
Friend Class GFrm
    Friend Enum EFrmMessage
        EFAdminmfTransferttfrmDBTransfert = GDeclaration.EGADMDomain.EGADMDfrmDBTransfert
        EFAdminmfCreateSQLServerAccesstfrmCreateSQLServer = GDeclaration.EGADMDomain.EGADMDDBMessages
    End Enum
End Class

''' <summary>The message of the databases' domain (12) that follows GDeclaration.EDBMessages.</summary>
Friend Enum EMessage
    EDataBaseWasDeleted = GDeclaration.EDBMessages.EDBMDBList + 1
End Enum

''' <summary>The flags of a shift's cash state that frmCSAnalyserList tests.</summary>
Friend Enum ECPStatus
    EClosed = GSale.GDeclaration.ECashStateStatus.ECSSStopped
    EPosted = GSale.GDeclaration.ECashStateStatus.ECSSTransmitted
    EAccounted = GSale.GDeclaration.ECashStateStatus.ECSSAdjusted
End Enum
