''' <summary>
''' Holds one key with its shift state and letter; AddNew stores it through MTape and passes GCommit
''' on.
''' </summary>
Friend Class GTapeOther
   Public KeyCode As Short
   Public Shift As Short
   Public Letter As New GBasic.GBString

#Region "Declarations of methods"
   ' the enter key
   Public Function AddNew(ByRef GCommit As Boolean) As Boolean

      AddNew = GGlobal.MTape.AddNewTapeOther(Me, GCommit)
   End Function


#End Region

End Class
