' Tests the sale screen's devices, which the till drives through files under the root's DEVICE
' folder: the display's lines, the payment terminal's OUT folder and the camera's IN folder. Each
' test runs the sale through OnTheSaleScreen and then reads what the device side received. The
' photo tests first call APhotoToTake to add the extra information PHO, the camera device and an
' image to take. They then answer the medium window and the camera window with ChoosingTheMedium
' and TakingThePhoto, in the order those windows open.
Imports GUISale

''' <summary>The devices of the sale screen: the customer display, the payment terminal and the camera.</summary>
Partial Public Class GUISaleTests

    <Fact>
    Public Sub TheCustomerDisplayShowsTheTotalToPayThenTheThanks()
        ' Two day passes, then the payment of the amount due; every change of the display is
        ' appended to DISPLAY.TXT.
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            Sell(sale, "DAY")
                            sale.TapeProcess("Payment")
                            sale.cmdAdd.PerformClick()
                        End Sub)
        ' Blank lines are dropped and non-breaking spaces (ChrW(160)) become plain spaces, so the
        ' text compares with ordinary strings.
        Dim shown As String() = File.ReadAllLines(m_Root.Combine("DEVICE", "DISPLAY", "DISPLAY.TXT")).Where(Function(line) line <> "").Select(Function(line) line.Replace(ChrW(160), " ")).ToArray()
        ' A display line joins its two rows with " | "; the thanks has an empty second row, so it
        ' ends with the separator.
        Dim thanks As String = GGlobal.MMessage.FindMessage(1, 97) & " | "
        ' Each screen once, as the display changes: the thanks of the opening, the total after each line, the thanks.
        Assert.Equal({thanks, "To pay | 45.00 EUR", "To pay | 90.00 EUR", thanks}, shown.Where(Function(line, i) i = 0 OrElse line <> shown(i - 1)).ToArray())
    End Sub

    <Fact>
    Public Sub APaymentGoesThroughThePaymentTerminal()
        OnTheSaleScreen(Sub(sale) SellAndPay(sale, "DAY"))
        ' Exactly one request file must sit in the terminal's OUT folder, and it must hold the
        ' cash debit of the 45.00 due; Single fails on none or several.
        Assert.Equal("Debit 45.00 EUR CASH Accepted", File.ReadAllText(Directory.GetFiles(m_Root.Combine("DEVICE", "PT", "OUT")).Single()).Trim())
    End Sub

    ''' <summary>DAY asks a photo, kept; the camera of this computer has an image to take.</summary>
    Private Sub APhotoToTake()
        ' PHO is of type 2 and linked to DAY for the price group PUB, so selling a day pass asks
        ' for a photo.
        m_Root.Execute("DB/GData.MDB", "INSERT INTO MoreInfo (CompanyCode, Code, Label, MIType, ProcessType, Visible) VALUES ('1', 'PHO', 'Photo', 2, 0, 1);" &
            "INSERT INTO LinkMoreInfo VALUES ('1', 'DAY', 1, 'PUB', 1, '1', 'PHO', 1, 1, NULL, NULL, 0, 99, 0)")
        ' Declares the camera device, so the till offers it as a photo medium.
        m_Root.Execute("DB/GDevice.MDB", "INSERT INTO Device VALUES ('CAMERA', '1', 'Camera', 'DISC,CAMERA', 1, 1)")
        ' The camera's IN folder must exist before the image is saved into it.
        Directory.CreateDirectory(m_Root.Combine("DEVICE", "CAMERA", "IN"))
        Using image As New Drawing.Bitmap(8, 8)
            image.Save(m_Root.Combine("DEVICE", "CAMERA", "IN", "skier.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
    End Sub

    Private Shared ReadOnly TakingThePhoto As Action(Of Form) = Sub(camera)
                                                                   ' The Take button is searched among nested controls
                                                                   ' as well, since it need not sit directly on the
                                                                   ' form; Single fails if its caption changes.
                                                                   AllControls(camera).OfType(Of Button)().Single(Function(b) b.Text = "&Take").PerformClick()
                                                                   ' The form's accept button then confirms the photo
                                                                   ' taken.
                                                                   camera.AcceptButton.PerformClick()
                                                               End Sub

    <Fact>
    Public Sub APhotoOfTheExtraInformationIsTakenByTheCameraStoredAndTheTemporaryOneClearedAtTheEnd()
        APhotoToTake()
        Dim temporary As String() = Nothing
        OnTheSaleScreen(Sub(sale)
                            Sell(sale, "DAY")
                            ' Read after the line is sold and before the payment: the photo is
                            ' held only in TempPhoto at this point.
                            temporary = Directory.GetFiles(m_Root.Combine("TempPhoto"))
                            sale.TapeProcess("Payment")
                            sale.cmdAdd.PerformClick()
                            ' Printing the queue ends the transaction, which is when the photo
                            ' moves and the temporary one is cleared.
                            PrintTheQueue(sale)
                        End Sub, ChoosingTheMedium("C"), TakingThePhoto)
        ' The Info of PHO is the photo's name without extension; both the temporary file and the
        ' kept one take it.
        Dim info As String = CStr(m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'PHO'"))
        Assert.Equal(info & ".jpg", Path.GetFileName(temporary.Single()))
        ' Kept in the shared photo folder.
        Assert.True(File.Exists(Path.Combine(UpgradeSupport.GD.GSharedPath, "Photo", "MoreInfo", info & ".jpg")))
        ' The temporary folder is empty once the transaction is printed.
        Assert.Empty(Directory.GetFiles(m_Root.Combine("TempPhoto")))
    End Sub

    <Fact>
    Public Sub UnderAccessControlThePhotoOfATicketIsFiledUnderItsSerialNumber()
        APhotoToTake()
        ' One access control row turns on the filing of photos by ticket serial number.
        m_Root.Execute("DB/GSDControl.MDB", "INSERT INTO AccessControl VALUES ('AC', 'Gates', 1, '', 1, '')")
        OnTheSaleScreen(Sub(sale)
                            SellAndPay(sale, "DAY")
                            PrintTheQueue(sale)
                        End Sub, ChoosingTheMedium("C"), TakingThePhoto)
        ' CTNUM holds the serial number that the sale gave the ticket.
        Dim serial As String = CStr(m_Root.Scalar(m_Session, "SELECT Info FROM SSaleMoreInfo WHERE Code = 'CTNUM'"))
        ' Name built as company code, serial and today's date as yyyyMMdd, e.g.
        ' 1_<serial>_<day>.jpg, under Photo/Control of the shared path.
        Assert.True(File.Exists(Path.Combine(UpgradeSupport.GD.GSharedPath, "Photo", "Control", "1_" & serial & "_" & Date.Today.ToString("yyyyMMdd") & ".jpg")))
    End Sub
End Class
