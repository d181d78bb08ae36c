''' <summary>Makes the driver of the customer display.</summary>
Public Class GDisplayFactory
    Public Shared Function CreateDisplayDriver(ByVal Display As GDisplay) As GDisplayDriver
        Return New PrinterDevices.DisplayDevice With {.Device = Display}
    End Function
End Class

''' <summary>Makes the driver of the payment terminal.</summary>
Public Class GPTFactory
    Public Shared Function CreatePTDriver(ByVal Terminal As GPT) As GPTDriver
        Return New PrinterDevices.PaymentTerminal With {.Terminal = Terminal}
    End Function
End Class
