' Manages photos attached to sale and payment lines. Each picture is captured or copied into a
' local temporary folder, its base file name is recorded in the line's more-info value, and the
' file is copied on to shared or local folders. Init sets the flag that gates capture. TreatPhoto
' later reads the recorded name back and has SavePhotoControl copy that temporary file under a
' name built from the request. The delete methods clear the cash desk's photos and the temporary
' folder.
Option Strict Off
Option Explicit On

Imports GBasic.GBGlobal
Imports GData.GDGlobal
Imports GSale.GSLGlobal
Imports GDevice.GDevGlobal
Imports GPicture.GPGlobal
Imports GDriverFactory
Imports GDevice

Friend Class GSMPhoto

    ''' <summary>
    ''' Set by Init and checked by both ShowPhoto overloads, so camera capture stays off until Init
    ''' has found a camera, initialised the picture module and created the temporary folder.
    ''' </summary>
    Private IsEnabledPhoto As Boolean

    Public ECamera As Boolean

    Private Enum ELabel
        ErrCopyGharedPath = 1
    End Enum
    Private Function FindMsg(ByVal num As ELabel) As String

        FindMsg = GGlobal.MMessage.FindMessage(82, num)
    End Function

    Public ReadOnly Property GetPathStoredPhoto() As String
        Get
            GetPathStoredPhoto = System.IO.Path.Combine(GDataGDGlobal_definst.GD.GSharedPath, "Photo\MoreInfo")
        End Get
    End Property

    Public ReadOnly Property GetPathTempPhoto() As String
        Get
            GetPathTempPhoto = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, "TempPhoto")
        End Get
    End Property


    Public Function Init() As Boolean

        Dim ACamera As New GDevice.GCamera
        Dim bInit As Boolean

        ' Adjustment mode needs no photos, so Init reports success while leaving photos disabled.
        If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then
            ECamera = False
            IsEnabledPhoto = False
            Init = True
            Exit Function
        End If

        bInit = True

        If GDeviceGDevGlobal_definst.GDev.FindCamera(ACamera) Then
            ECamera = True
        Else
            ECamera = False
            bInit = False
        End If

        ' Each step runs only if the previous ones succeeded, so a missing camera skips both the
        ' picture module init and the folder creation.
        If bInit Then
            bInit = GPictureGPGlobal_definst.GP.Init
        End If

        If bInit Then
            Try
                IO.Directory.CreateDirectory(GetPathTempPhoto)
            Catch ex As Exception
                bInit = False
            End Try
        End If

        IsEnabledPhoto = bInit

        Init = bInit

    End Function

    Public Sub ShowPhoto(ByRef SOpe As GSale.GSOperation, ByRef SSaleMoreInfo As GSale.GSSaleMoreInfo, ByVal bPhotoClient As Boolean)

        Dim SSaleSupport As New GSale.GSSaleSupport

        ' Defaults are set before any work, so every early exit below keeps the ticket line and
        ' leaves an empty photo reference, except a Cancel result.
        frmSale.DefInstance.AddTicket = True
        frmSale.DefInstance.AllMoreInfo = False
        SSaleMoreInfo.Info.Value = ""

        ' And binds tighter than Or, so this reads as IsEnabledPhoto Or (bPhotoClient And sale
        ' mode): an enabled camera works in any mode, while a client photo alone needs sale mode.
        If IsEnabledPhoto Or bPhotoClient And GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMSale Then
            If Not GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOpe.OperationType) Then
                Dim sFileName As String
                ' Joins cash desk code, cash state reference, operation reference and order
                ' number; desk 3, state 12, operation 7, order 2 give 3_12-7-2, which
                ' DeletePhoto's desk filter matches.
                sFileName = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value & "_" & SOpe.SCashState_InternalRef.Value & "-" & SOpe.InternalRef.ToString & "-" & SSaleMoreInfo.NumOrder
                Dim path As String = System.IO.Path.Combine(GetPathTempPhoto, sFileName & ".jpg")

                ' While an order is being edited the printer code is fixed at 1 instead of being
                ' read from the operation's sale support.
                If GGlobal.SMOrder.EditingOrder Then
                    SSaleSupport.LocalPrinterCode = 1
                Else
                    SOpe.FindSSaleSupport(SSaleMoreInfo.NumOrder, SSaleSupport)
                End If

                If bPhotoClient Then
                    Dim photo As String

                    ' Client photos are named by client code plus .jpg; a missing file or a copy
                    ' error leaves the line with no photo reference.
                    photo = GGCLientGGCGlobal_definst.GGC.PathPhoto & "\" & SOpe.ClientCode.Value & ".jpg"

                    Try
                        If Not IO.File.Exists(photo) Then Exit Sub
                        IO.File.Copy(photo, path, True)
                    Catch
                        Exit Sub
                    End Try
                Else
                    Dim sTitle As String = frmSale.DefInstance.MoreInfo.Label.Value & " " & frmSale.DefInstance.TitleMoreInfo

                    ' Only Finish falls through to record the photo; Cancel drops the ticket line,
                    ' AllMoreInfo flags the form, and any other result exits with the info left
                    ' blank.
                    Select Case GPictureGPGlobal_definst.GP.Show(frmSale.DefInstance, sTitle, SSaleSupport.LocalPrinterCode, frmSale.DefInstance.Obligatory.Value, path)
                        Case GPicture.GDeclaration.EGPShowResult.EGPRFinish
                        Case GPicture.GDeclaration.EGPShowResult.EGPRCancel
                            frmSale.DefInstance.AddTicket = False
                            Exit Sub
                        Case GPicture.GDeclaration.EGPShowResult.EGPRAllMoreInfo
                            frmSale.DefInstance.AllMoreInfo = True
                            Exit Sub
                        Case Else
                            Exit Sub
                    End Select
                End If


                ' The stored value is the base name without .jpg; SavePhotoControl appends the
                ' extension again when it looks for the temporary file.
                SSaleMoreInfo.Info.Value = sFileName

                Dim Device As GDevice.GPrinter
                Device = GDevice.GPrinter.GetPrinter(SSaleSupport.LocalPrinterCode)
                If Device IsNot Nothing Then GPictureGPGlobal_definst.GP.PrepareToEdit(Device, path, sFileName)

                If SSaleMoreInfo.Store.Value Then
                    SavePhotoShared(path, sFileName & ".jpg")
                End If
            End If
        End If

    End Sub
    Private Sub SavePhotoShared(ByVal tempPhoto As String, ByVal photoName As String)
        ' Static, so once a shared copy has failed on this instance, every later call goes
        ' straight to the local folder without retrying the shared one.
        Static bLocalPhotoPath As Boolean = False

        If System.IO.File.Exists(tempPhoto) Then
            Dim LocalType As String
            LocalType = "Photo\MoreInfo"
            If Not bLocalPhotoPath Then
                Dim pathPhotoShared As String = System.IO.Path.Combine(GDataGDGlobal_definst.GD.GSharedPath, LocalType)
                Dim pathFilePhotoShared As String = System.IO.Path.Combine(pathPhotoShared, photoName)
                Try
                    IO.Directory.CreateDirectory(pathPhotoShared)
                    ' An existing shared file is left as it is, and the method returns without
                    ' making a local copy.
                    If IO.File.Exists(pathFilePhotoShared) Then Exit Sub
                    IO.File.Copy(tempPhoto, pathFilePhotoShared, True)
                Catch
                    bLocalPhotoPath = True
                    MsgBox(FindMsg(ELabel.ErrCopyGharedPath), MsgBoxStyle.Exclamation)
                End Try
            End If

            If bLocalPhotoPath Then
                Dim pathPhotoLocal As String = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GPath, LocalType)
                Dim pathFilePhotoLocal As String = System.IO.Path.Combine(pathPhotoLocal, photoName)
                Try
                    IO.Directory.CreateDirectory(pathPhotoLocal)
                    ' The local copy never overwrites. A failure here is reported to the user.
                    IO.File.Copy(tempPhoto, pathFilePhotoLocal, False)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' In this payment variant the name always ends in -1 instead of an order number, the printer
    ''' code passed is 0, and any result other than Finish clears the stored name.
    ''' </summary>
    Public Sub ShowPhoto(ByRef SOpe As GSale.GSOperation, ByRef SPaymentMoreInfo As GSale.GSPaymentMoreInfo, ByVal bPhotoClient As Boolean)

        If IsEnabledPhoto Then
            Dim sFileName As String
            sFileName = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value & "_" & SOpe.SCashState_InternalRef.Value & "-" & SOpe.InternalRef.ToString & "-1"

            Dim path As String = System.IO.Path.Combine(GetPathTempPhoto, sFileName & ".jpg")

            Dim sTitle As String = frmSale.DefInstance.MoreInfo.Label.Value & " " & frmSale.DefInstance.TitleMoreInfo

            Dim AResult As GPicture.GDeclaration.EGPShowResult
            AResult = GPictureGPGlobal_definst.GP.Show(frmSale.DefInstance, sTitle, 0, frmSale.DefInstance.Obligatory.Value, path)

            If AResult = GPicture.GDeclaration.EGPShowResult.EGPRFinish Then
                SPaymentMoreInfo.Info.Value = sFileName
            Else
                SPaymentMoreInfo.Info.Value = String.Empty
            End If
        End If

    End Sub

    Public Sub DeletePhoto()

        Dim Filter As String

        ' While an order is being edited its photos are kept; DeleteOrderPhoto performs the same
        ' deletion without this check.
        If GGlobal.SMOrder.EditingOrder Then
            Exit Sub
        End If

        ' Covers every file whose name starts with this desk's code and an underscore; desk 3
        ' gives 3_*.*, which matches the names built in ShowPhoto.
        Filter = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value & "_*.*"
        GDeviceGDevGlobal_definst.GDev.DeletePhoto(Filter)
        DeleteTempPhoto()

    End Sub

    Public Sub DeleteOrderPhoto()

        Dim Filter As String

        Filter = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value & "_*.*"
        GDeviceGDevGlobal_definst.GDev.DeletePhoto(Filter)
        DeleteTempPhoto()

    End Sub

    Private Sub DeleteTempPhoto()
        Dim sArchivo As String
        Try
            Dim aArchivos() As String = IO.Directory.GetFiles(GetPathTempPhoto, "*.*")
            For Each sArchivo In aArchivos
                IO.File.Delete(sArchivo)
            Next
        Catch
        End Try
    End Sub

    Public Sub TreatPhoto(ByVal SOperation As GSale.GSOperation, ByVal Request As GDevice.GRequest, ByVal NumOrder As Short)

        ' Control photos are kept only under the access-control type, and only for sale or deposit
        ' operations.
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.AccessControl Then Exit Sub
        If SOperation.OperationType <> GSale.GDeclaration.EOperation.SSale And SOperation.OperationType <> GSale.GDeclaration.EOperation.SDeposit Then
            Exit Sub
        End If

        Dim SSaleMoreInfos As New List(Of GSale.GSSaleMoreInfo)
        If Not SOperation.FindAllSSaleMoreInfos(SSaleMoreInfos, False, Nothing, NumOrder) Then Exit Sub

        If SSaleMoreInfos Is Nothing Then Exit Sub

        'Mirar en la lista
        For Each SSaleMoreInfo As GSale.GSSaleMoreInfo In SSaleMoreInfos
            Dim MoreInfo As New GData.GMoreInfo

            'Verificar que es una foto
            If GDataGDGlobal_definst.GD.FindMoreInfo(SOperation.CompanyCode, SSaleMoreInfo.Code, MoreInfo) Then
                If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMIPhoto Then
                    'son fotos, xo solo tengo que hacer nada con una, por lo cual saldre del For
                    'Verificar que cumple la llave del control de la foto
                    If MoreInfo.Code.Value = GSDControlGSDGlobal_definst.GGSDC.MoreInfoPhotoControl Or String.IsNullOrEmpty(GSDControlGSDGlobal_definst.GGSDC.MoreInfoPhotoControl) Then
                        SavePhotoControl(SOperation, Request, SSaleMoreInfo)
                        Exit Sub
                    End If
                End If
            End If
        Next

    End Sub

    Private Sub SavePhotoControl(ByRef SOperation As GSale.GSOperation, ByRef Request As GDevice.GRequest, ByRef SSaleMoreInfo As GSale.GSSaleMoreInfo)
        Static bLocalPhotoPath As Boolean = False

        Dim tempPhoto As String
        Dim FileName As String

        ' Info holds the base name written by ShowPhoto, so nothing is saved unless that captured
        ' temporary file exists.
        tempPhoto = System.IO.Path.Combine(GetPathTempPhoto, SSaleMoreInfo.Info.Value & ".jpg")
        If System.IO.File.Exists(tempPhoto) Then
            Dim ValidityDate As Date
            ' Deposits carry no stop validity date, so the configured end date is used to build
            ' the name.
            If Request.IsDeposit Then 'No tenemos fecha en los depositos
                ValidityDate = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
            Else
                ValidityDate = Request.StopValidityDate.Value
            End If
            FileName = GDataGDGlobal_definst.GD.PhotoFileName(Request, ValidityDate)
            If Not String.IsNullOrEmpty(FileName) Then
                Dim LocalType As String
                LocalType = "Photo\Control"
                ' Uses the same shared-then-local fallback as SavePhotoShared with its own static
                ' flag, but here an existing file is overwritten in both folders.
                If Not bLocalPhotoPath Then
                    Dim pathPhotoShared As String = System.IO.Path.Combine(GDataGDGlobal_definst.GD.GSharedPath, LocalType)
                    Dim pathFilePhotoShared As String = System.IO.Path.Combine(pathPhotoShared, FileName)
                    Try
                        IO.Directory.CreateDirectory(pathPhotoShared)
                        IO.File.Copy(tempPhoto, pathFilePhotoShared, True)
                    Catch
                        bLocalPhotoPath = True
                        MsgBox(FindMsg(ELabel.ErrCopyGharedPath), MsgBoxStyle.Exclamation)
                    End Try
                End If

                If bLocalPhotoPath Then
                    Dim pathPhotoLocal As String = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GPath, LocalType)
                    Dim pathFilePhotoLocal As String = System.IO.Path.Combine(pathPhotoLocal, FileName)
                    Try
                        IO.Directory.CreateDirectory(pathPhotoLocal)
                        IO.File.Copy(tempPhoto, pathFilePhotoLocal, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    End Try
                End If
            End If
        End If

    End Sub

    Private Function FindPhoto(ByVal Path As String, ByVal SalePhoto As String) As String
        Dim pathfile As String
        ' Trailing backslashes are trimmed before one is added, so a folder given with or without
        ' a final separator yields the same path; an empty string is returned when the file is
        ' absent.
        pathfile = Path.TrimEnd("\"c) & "\" & SalePhoto
        If IO.File.Exists(pathfile) Then
            Return pathfile
        Else
            Return String.Empty
        End If
    End Function

    Public Function FindPhotoClient(ByRef ClientCode As GBasic.GBString) As Boolean

        Dim photo As String
        Dim temp As String

        photo = GGCLientGGCGlobal_definst.GGC.PathPhoto

        If Right(photo, 1) <> "\" Then photo = photo & "\"
        photo = photo & ClientCode.Value & ".jpg"

        ' Dir returns an empty string when no file matches, and any error it raises, such as an
        ' unreachable folder, also gives False.
        On Error GoTo erro
        temp = Dir(photo)
        On Error GoTo 0

        FindPhotoClient = (temp <> "")

        Exit Function

erro:
        FindPhotoClient = False

    End Function

End Class
