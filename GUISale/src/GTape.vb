''' <summary>
''' Describes one key binding with its type, allocation and section, and turns its key code and mask
''' into a Keys value.
''' </summary>
Friend Class GTape
   Public Code As Short
   Public Mask As Short
   Public Typ As ETape
   Public Allocation As String = ""
   Public TEnabled As Boolean
   Public Section As String = ""
   Public Index As Short

#Region "Enumeration of Type of tape"
   Public Enum ETape
      ETTape
      ETTicket
      ETPayment
      ETPriceGroup
   End Enum
#End Region

#Region "Method of Class"
   'initialisation des variables
   Private Sub Class_Initialize_Renamed()
   End Sub
#End Region

#Region "Declarations of method"
   Public Function ToSystemKey() As System.Windows.Forms.Keys

      ' Mask times 65536 lands in the upper 16 bits, so Code 65 with Mask 2 gives 131137.
      ToSystemKey = Code Or (Mask * 65536)
   End Function
#End Region

   Public Sub New()
      MyBase.New()
      Class_Initialize_Renamed()
   End Sub
End Class
