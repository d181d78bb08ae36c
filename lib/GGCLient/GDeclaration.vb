''' <summary>
''' The kinds and codes of the client library. A member given under two names stands for one value:
''' the sale till names some of them in two ways.
''' </summary>
Public Module GDeclaration
    ''' <summary>
    ''' Why the client window is opened, which decides what the choice of a client does. The sale
    ''' screen opens it under three names for one use: the client chosen is the client of the sale,
    ''' with his valid card and the deposits of the cards handed out.
    ''' </summary>
    Public Enum ECallMode
        ''' <summary>A client is chosen for a context (the permission dialogs); nothing else follows.</summary>
        ECMNone = 0
        ''' <summary>A client is chosen to search the operations that name him.</summary>
        ECMSearch = 1
        ''' <summary>The client of the sale.</summary>
        ECMSale = 2
        ENormalMode = ECMSale
        UserMode = ECMSale
        ''' <summary>The lists of the orders menu.</summary>
        ECMFromMainMenu = 3
        ''' <summary>A client is chosen for his follow-up report.</summary>
        ECMFromClientFollowUp = 4
    End Enum

    ''' <summary>
    ''' The field of a client that an extra information of the sale is filled from (table
    ''' MoreInfoAutorised, column InfoClient).
    ''' </summary>
    Public Enum EInfoClient
        EICName = 0
        EICSurName = 1
        EICAddress1 = 2
        EICAddress2 = 3
        EICAddress3 = 4
        EICPostCode = 5
        EICTown = 6
        EICBirthDate = 7
        EICComment = 8
        EICExternalRef = 9
        ''' <summary>The photo of the client (ClientPhotoPath\Code.jpg).</summary>
        EICPhoto = 10
    End Enum

    ''' <summary>
    ''' Where an order stands (column WorkTable of its rows): waiting to be printed, printed (its
    ''' tickets handed out), or cancelled. EOrder is the till's other name of the waiting orders.
    ''' </summary>
    Public Enum EOrderWorkTable
        EOWOrder = 0
        EOrder = EOWOrder
        EOWAffected = 1
        EOWCancelOrder = 2
    End Enum

    ''' <summary>Where a payment order stands: waiting to be encashed, encashed, or its encashment cancelled.</summary>
    Public Enum EPaymentOrderWorkTable
        EPOWPaymentOrder = 0
        EPOWHistoPayment = 1
        EPOWCancelPayment = 2
    End Enum

    ''' <summary>Whether an invoice is printed when a modified order is saved back.</summary>
    Public Enum EOrderInvoice
        EOIWithout = 0
        ''' <summary>The cashier is asked first.</summary>
        EOIAfterQuestion = 1
        EOIWithoutQuestion = 2
    End Enum
End Module
