' Lets the operator choose a sub-range of an operation's tickets to reprint and returns that range
' as 1-based positions. ShowMe stores the operation on a new form and shows it modally. Load fixes
' the allowed range and fills both numeric fields, and every later edit re-runs UpdateContext.
' UpdateContext checks the range and enables OK only when it is valid. The range is converted only
' if OK set bValidOK before the form closed.
Imports GUI

Public Class frmDuplicate

    Private Const MyDomain As Short = 78

    ''' <summary>
    ''' Inclusive bounds of the ticket numbers the operator may pick. Load sets them and
    ''' UpdateContext checks against them.
    ''' </summary>
    Private RefNumFirstTicket As Integer
    Private RefNumLastTicket As Integer

    Private bFormLoaded As Boolean
    Private bValidOK As Boolean
    Private m_SOpe As GSale.GSOperation

    Public Shared Function ShowMe(ByVal SOpe As GSale.GSOperation, ByRef FirstNumOrder As Integer, ByRef LastNumOrder As Integer) As Boolean
        Dim Form As New frmDuplicate

        Form.m_SOpe = SOpe
        Form.ShowDialog()
        If Form.bValidOK Then
            ' Absolute ticket numbers become positions counted from 1. For example, with
            ' RefNumFirstTicket 100 and a pick of 102 to 103, FirstNumOrder is 3 and LastNumOrder
            ' is 4. The ByRef arguments are left untouched when the dialog is cancelled.
            FirstNumOrder = CInt(Form.gnumFirstTicket.Text) - Form.RefNumFirstTicket + 1
            LastNumOrder = CInt(Form.gnumLastTicket.Text) - Form.RefNumFirstTicket + 1
        End If

        ShowMe = Form.bValidOK
        Form.Dispose()

    End Function

    Private Enum ELabel
        ETitleSale
        ETitleCancel

        ElblNumFirstTicket
        ElblNumLastTicket
    End Enum
    Private Sub frmDuplicate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadMessage()

        ' The range starts at the control ticket number when the global configuration enables it,
        ' and otherwise at the operation's first ticket number.
        If UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            RefNumFirstTicket = m_SOpe.NumControlTicket
        Else
            RefNumFirstTicket = m_SOpe.NumFirstTicket
        End If

        '! Last ticket number
        RefNumLastTicket = RefNumFirstTicket + Math.Abs(m_SOpe.Quantity) - 1

        gnumFirstTicket.Text = RefNumFirstTicket.ToString
        gnumLastTicket.Text = RefNumLastTicket.ToString

        ' A negative quantity counts the same as a positive one through Math.Abs. For a single
        ' ticket the only possible range is that ticket, so both fields are locked.
        If Math.Abs(m_SOpe.Quantity) = 1 Then
            gnumFirstTicket.Enabled = False
            gnumLastTicket.Enabled = False
        End If

        ' The flag is set only after both fields and bounds are filled, so Change events raised
        ' while Load fills the fields are ignored. The explicit call then sets the labels and OK
        ' state once.
        bFormLoaded = True
        UpdateContext()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) Handles cmdOK.Click
        ' ShowMe reads this flag after ShowDialog returns. Cancel or closing the window leaves it
        ' False.
        bValidOK = True
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    ' Chargement des libellés et messages 
    ' -----------------------------------
    Private Sub LoadMessage()

        Dim Label As Short
        ' The title message depends on whether the global current operation is a sale or a
        ' cancellation. The ticket code and usage are appended after it.
        Label = CType(IIf(UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsSaleOperation(GGlobal.SOperation.OperationType), ELabel.ETitleSale, ELabel.ETitleCancel), Short)

        '! Title of form
        '---------------
        Me.Text = GGlobal.MMessage.FindMessage(MyDomain, Label) & " " & _
            m_SOpe.TicketCode.Value & _
            CStr(m_SOpe.Usage)

        '! Labels
        lblNumFirstTicket.Text = GGlobal.MMessage.FindMessage(MyDomain, CShort(ELabel.ElblNumFirstTicket))
        lblNumLastTicket.Text = GGlobal.MMessage.FindMessage(MyDomain, CShort(ELabel.ElblNumLastTicket))

        '! Command buttons
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK)

    End Sub

    ''' <summary>
    ''' Validates both fields against the bounds and against each other. It marks each label through
    ''' IsFieldValid and enables OK only when both fields are valid.
    ''' </summary>
    Private Sub UpdateContext()

        Dim FirstTicket As Integer
        Dim LastTicket As Integer
        Dim FirstValid As Boolean = True
        Dim LastValid As Boolean = True

        If bFormLoaded Then

            '! Check if the first ticket number is valid
            Try
                ' Assigning the text to an Integer converts it implicitly. Empty or non-numeric
                ' text throws, and the field is then flagged invalid.
                FirstTicket = gnumFirstTicket.Text
            Catch ex As Exception
                FirstValid = False
            End Try

            '! Check if the last ticket number is valid
            Try
                LastTicket = gnumLastTicket.Text
            Catch ex As Exception
                LastValid = False
            End Try

            '! Check if the first ticket number is lower than the ticket operation number
            If FirstValid And FirstTicket < RefNumFirstTicket Then FirstValid = False

            '! Check if the last ticket number is greater than the ticket operation number
            If LastValid And LastTicket > RefNumLastTicket Then LastValid = False

            '! Check if the last ticket number is greater than the first ticket number
            If FirstValid And LastValid And FirstTicket > LastTicket Then
                ' An inverted range flags both fields. With quantity 0, RefNumLastTicket is
                ' RefNumFirstTicket - 1, so the initial values land here and OK stays disabled.
                FirstValid = False
                LastValid = False
            End If

            '! update labels
            '---------------
            UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(FirstValid, lblNumFirstTicket)
            UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(LastValid, lblNumLastTicket)

            '! update command
            '----------------
            cmdOK.Enabled = FirstValid And LastValid

        End If

    End Sub

    ' GNumeric Events
    ' ---------------
    Private Sub gnumFirstTicket_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gnumFirstTicket.Change
        UpdateContext()
    End Sub

    Private Sub gnumLastTicket_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gnumLastTicket.Change
        UpdateContext()
    End Sub

End Class
