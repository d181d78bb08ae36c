Imports GAdmin.GDeclaration
Imports GBasic.GBasic
Imports GBasic.GDeclaration
Imports GData.GDeclaration
Imports GData.GData
Imports GGCLient.GGCLient
Imports GSale.GDeclaration
Imports GSale.GSale
Imports GSDControl.GSDControl

''' <summary>
''' Declaration des types des classes GAdmin
''' </summary>
Public Class GDeclaration

    ''' <summary>
    ''' Statut du controle de caisse
    ''' </summary>
    Public Enum EControlCashStateStatus
        ''' <summary>
        ''' Le controle de caisse n'est pas arrété
        ''' </summary>
        ECCSSNotStopped = 1
        ''' <summary>
        ''' Les transmissions ne sont pas transmises centrale ou site
        ''' </summary>
        ECCSSNotTransmitted = 2
        ''' <summary>
        ''' Les transactions ne sont pas comptabilisées
        ''' </summary>
        ECCSSNotAcounted = 3
        ''' <summary>
        ''' Values start at 1, so a default (zero) value of this type is not any listed status.
        ''' </summary>
        ECCSSOK = 4
    End Enum

    ''' <summary>
    ''' Domaine des objets GAdmin
    ''' </summary>
    Public Enum EGADMDomain
        ''' <summary>Numéro de domaine de la classe GMSeason</summary>
        EGADMDGMSeason = 0
        ''' <summary>Numéro de domaine de la classe GMFileSeason</summary>
        EGADMDGMFileSeason
        ''' <summary>Numéro de domaine de la classe GMControlSale</summary>
        EGADMDGMControlSale
        ''' <summary>Numéro de domaine de la form frmCSAnalyserList</summary>
        EGADMDfrmCSAnalyserList
        ''' <summary>Numéro de domaine de la form frmCSAnalyserListStatus</summary>
        EGADMDfrmCSAnalyserListStatus
        ''' <summary>
        ''' Members without an explicit value follow on by one from EGADMDGMSeason = 0, so inserting
        ''' a member in the middle shifts every later domain number.
        ''' </summary>
        EGADMDfrmCSAnalyserDetailStatus
        EGADMDfrmCSAnalyserDetail
        EGADMDfrmAccountAnalyser
        EGADMDfrmAccountAnalyserStatus
        EGADMDfrmDBConfig
        EGADMDfrmSQLServer
        EGADMDfrmCrypt
        EGADMDDBMessages
        EGADMDfrmDBTransfert
        EGADMBackupContent
    End Enum

    Public Enum EDBMessages
        EDBMConnectServer = 0
        EDBMSuccess
        EDBMDatabaseNotFound
        EDBMChooseDBName
        EDBMDBList
    End Enum


    ''' <summary>
    ''' Each member is a distinct power of two so contents combine with Or; for example Inventory Or
    ''' LocalData = 1 + 4 = 5.
    ''' </summary>
    <Flags()> _
    Public Enum EBackupContent
        Inventory = 1
        Shifts = 2
        LocalData = 4
        AdminData = 8
        Invoicing = 16
        Accounting = 32
        Rental = 64
        CRM = 128
        DTA = 256
        Stock = 512
        SharedSale = 1024
    End Enum

    Public Enum EDBCreateMode
        EDBCCreate = 0
        EDBCAskParam = 1
    End Enum

    ''' <summary>
    ''' Starts at 1, so ESSCurrent is 2 and ESSClosed is 3.
    ''' </summary>
    Public Enum GSeasonStatus
        ''' <summary>
        ''' La saison est en cours de préparation
        ''' </summary>
        ESSPreparing = 1
        ''' <summary>
        ''' C'est la saison courante
        ''' </summary>
        ESSCurrent
        ''' <summary>
        ''' La saison est close
        ''' </summary>
        ESSClosed
    End Enum

    ''' <summary>
    ''' ChangeTarget (0) is the mode GGAdmin.ChangeTarget passes to MFileSeason.MoveSeason.
    ''' </summary>
    Public Enum MoveSeasonMode
        ChangeTarget = 0
        CloseCurrent
        SetCurrent
        MoveActive
    End Enum
End Class
