Friend Class GTmpTicket

#Region "Declaration of variables"
   Public CodeUnit As New GBasic.GBString

   Public Label As New GBasic.GBString

#End Region

#Region "Declarations of method"

   ' Add a new tmpTicket
   Public Function AddNew() As Boolean

      ' Saving is done by MGUISale. This object only carries CodeUnit and Label.
      AddNew = GGlobal.MGUISale.AddNewTmpTicket(Me)
   End Function

   ' Delete all the temp ticket
   Public Function DeleteAll() As Boolean

      ' This removes every temporary ticket, not only this one.
      DeleteAll = GGlobal.MGUISale.DeleteAllTmpTicket()
   End Function
#End Region

End Class
