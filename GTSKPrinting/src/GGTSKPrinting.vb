' Initializes the shared libraries in sequence, then loads this task's local INI configuration and
' message file, stopping at the first step that fails. The local INI is created by copying a model
' file when it is not accessible. Its Database/Message entry names the message file, which is
' resolved under G7Path. The Config/Timer value is read last and later sets the form's polling
' interval.
Option Explicit On

Imports GBasic

Public Class GGTSKPrinting
   ''' <summary>
   ''' Initialize the application
   ''' </summary>
   ''' <returns>True if success</returns>
   Public Function Init() As Boolean
      Dim lFCustomConfig As GBasicFile
      Dim lFCustomMessage As GBasicFile
      lFCustomConfig = New GBasicFile
      lFCustomMessage = New GBasicFile

      Dim lMessageFileName As String
      lMessageFileName = ""

      ' Each later step runs only while Init is still True, so the result is False as soon as any
      ' library, file or read fails.
      Init = GBasicGBGlobal_definst.GB.Init(True)

      If Init Then Init = GDeviceGDevGlobal_definst.GDev.Init()
      If Init Then Init = GGPLApplication_definst.Init
      If Init Then
         lFCustomConfig.Path = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GTSKPrinting.INI")
         Init = lFCustomConfig.IsAccessible()
         ' On a first run the local INI is missing, so the model copy from G7Path is written to
         ' the local path; Init then reflects whether that copy succeeded.
         If Not Init Then
            lFCustomMessage.Path = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelLocalINI\GTSKPrinting.INI")
            Init = lFCustomMessage.Copy((lFCustomConfig.Path))
         End If
      End If

      If Init Then Config.Init(lFCustomConfig.Path)
      If Init Then
         Init = Config.ReadString("Database", "Message", "", lMessageFileName)
         If Not Init Then ErrorDisplay(GGBasic.MessageForInit(GGBasic.EInitMessages.EimCannotReadMsgPrtConfig) & " GTSKPrinting.ini", "")
      End If
      If Init Then
         lMessageFileName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, lMessageFileName)
         Init = MMessage.Init(lMessageFileName)
         If Not Init Then ErrorDisplay(GGBasic.MessageForInit(GGBasic.EInitMessages.EimCannotReadMessage) & " GTSKPrinting", "")
      End If

      ' This runs whatever Init is and does not change the return value; without an entry,
      ' TimerValue gets 100.
      Config.ReadLong("Config", "Timer", 100, TimerValue)

   End Function

End Class
