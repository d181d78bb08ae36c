' Finds a display device, creates a driver for it through a factory, and passes label and amount
' text or clear requests to that driver. Display, Clear and Dispose do nothing until Init has
' succeeded.
Option Strict Off
Option Explicit On

Friend Class GSMDisplay
    Implements System.IDisposable
	
    Private DisplayDriver As GDevice.GDisplayDriver
	
	Public Function Init() As Boolean
        Dim ADisplay As New GDevice.GDisplay
		
		If Not GDeviceGDevGlobal_definst.GDev.FindDisplay(ADisplay) Then
			Init = False
			Exit Function
		End If
		
		DisplayDriver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(ADisplay)
		
		If DisplayDriver Is Nothing Then
			Init = False
			Exit Function
		End If
		
		' If the driver's own Init fails, the error is shown and the driver is disposed and
		' released, so later calls do nothing.
		If Not DisplayDriver.Init Then
			GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
			DisplayDriver.Dispose()
			DisplayDriver = Nothing
			Init = False
			Exit Function
		End If
		
		Init = True
		
	End Function
	
    Public Sub Display(ByVal Label As String, ByVal Amount As String)
        If DisplayDriver Is Nothing Then
            Exit Sub
        End If
        ' Non-breaking spaces (character 160) are turned into ordinary spaces before the amount
        ' reaches the driver.
        Amount = Amount.Replace(Chr(160), " "c)
        DisplayDriver.Display(Label, Amount)
	End Sub
	
	Public Sub Clear()
		If DisplayDriver Is Nothing Then
			Exit Sub
		End If
		DisplayDriver.Clear()
	End Sub
	
    Public Sub Dispose() Implements IDisposable.Dispose
        If DisplayDriver Is Nothing Then
            Exit Sub
        Else
            DisplayDriver.Dispose()
            ' Clearing the field makes a second Dispose call return without touching the driver.
            DisplayDriver = Nothing
        End If
	End Sub
End Class
