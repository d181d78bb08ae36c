' Brings up the shared library globals and the company lookup, then loads contract follow-up data
' for a customer. Init runs the chain basic, data, invoicing, accounting, then reads the message
' file name from GICBedDay.ini and loads that message file; each step runs only if the earlier
' ones returned True. GGlobal.InitOK gates that chain, so it repeats until one call succeeds.
' FindContractFollowup uses the same data global. Each new instance makes itself GGlobal.GICBDI.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData

Public Class GGICBedDay
    Public Error_Renamed As GBasic.GError
    Public Company As GData.GCompany
    Private PathFile As String
    ''' <summary>
    ''' Returns False at the first failing step; Error_Renamed takes the basic library's error
    ''' object on both paths, and Company is filled by FindCompany.
    ''' </summary>
    Public Function Init(ByRef CompanyCode As GBasic.GBString) As Boolean
        Dim R As Boolean

        R = True

        ' Setup runs until it succeeds once per process. Once the shared flag is set, later calls
        ' on any instance skip this block and only look up the company.
        If GGlobal.InitOK = False Then
            With GBasicGBGlobal_definst.GB
                R = .Init(True)
                Error_Renamed = .Error

                If R = True Then
                    R = GDataGDGlobal_definst.GD.Init
                    If R = True Then R = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
                End If

            End With

            If R = True Then R = GInvoicingGIGlobal_definst.GI.Init(CompanyCode)
            If R = True Then R = GAccountGAGlobal_definst.GA.Init(CompanyCode)
            If R = True Then GGlobal.Config.Init(GBasicGBGlobal_definst.GB.GPath & "\INI\GICBedDay.ini")

            If R = True Then
                ' The Database/Message key names the message file, which is joined to G7Path
                ' below; a missing key reports an init error through the basic library.
                R = GGlobal.Config.ReadString("Database", "Message", "", PathFile, False)
                If R = False Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EFIMMessage) & " GICBedDay.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If

                If R = True Then
                    If GGlobal.MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile) = False Then
                        R = False
                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EFIMDefaultMessage) & " GICBedDay", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                    End If
                End If
            End If

            ' The flag is set only on full success, so after a failed call the next Init runs the
            ' whole chain again.
            If R = True Then GGlobal.InitOK = True
        Else
            Error_Renamed = GBasicGBGlobal_definst.GB.Error
            R = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
        End If

        Init = R
    End Function
    Public Function FindContractFollowup(ByRef CompanyCode As GBasic.GBString, ByRef ContractCustomerCode As GBasic.GBString, ByRef ContractFollowUp As GContractFollowup) As Boolean
        Dim R As Boolean

        R = True

        With GDataGDGlobal_definst.GD
            Dim ContractCustomer As GData.GContractCustomer
            ' The contract lookup below reads its keys from ContractFollowUp.ContractCustomer, so
            ' it depends on the customer lookup filling that object through this alias.
            ContractCustomer = ContractFollowUp.ContractCustomer

            R = .FindContractCustomer(CompanyCode, ContractCustomerCode, ContractCustomer)

            If R = True Then R = GDataGDGlobal_definst.GD.GDCBedDay.FindContract(ContractFollowUp.ContractCustomer.Contract_CompanyCode, ContractFollowUp.ContractCustomer.Contract_Code, ContractFollowUp.Contract)

            ' GetGroupOut runs only after both lookups succeed, and its result becomes the
            ' function's result.
            If R = True Then R = ContractFollowUp.GetGroupOut
        End With

        Return R
    End Function
    ''' <summary>
    ''' Until setup has succeeded, each new instance replaces the shared Config and MMessage; every new instance becomes GGlobal.GICBDI.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Create Objects
        If GGlobal.InitOK = False Then
            GGlobal.Config = New GBasic.GConfig
            GGlobal.MMessage = New GBasic.GMMessage
        End If
        Company = New GData.GCompany

        'Initialization
        GGlobal.GICBDI = Me
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
