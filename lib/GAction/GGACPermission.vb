Imports GBasic
Imports GSDControl

Namespace GACPermission
    ''' <summary>
    ''' Reads the permissions of a card: the card on a reader's source, the permissions written on
    ''' its chip (free-time ski credits) and, when asked, those the access-control server holds on
    ''' its chip.
    ''' </summary>
    Public Class GGACPermission
        ''' <summary>
        ''' Reads the card on the source of a reader for a company. The answer always comes back:
        ''' without a card its ErrorMessage says why and it has no permission; with
        ''' WithServerPermissions the permissions of the current access control follow those of the
        ''' chip. The read stays open until the caller ends it (EndReadPermission).
        ''' </summary>
        Public Shared Function ReadPermissions(ByVal Reader As IReaderPermission, ByVal CompanyCode As String, ByVal ReaderSource As GDevice.EPaperSource, ByVal WithServerPermissions As Boolean) As IReaderPermission.ReadPermissionData
            Dim data As IReaderPermission.ReadPermissionData = Reader.ReadPermission(ReaderSource)
            If data.ErrorMessage <> "" Then Return data
            Dim position As Integer = 0
            For Each record As String In data.ChipData
                position += 1
                Dim freetime As GACSki370.GPermissionSkiFreetime = GACSki370.GPermissionSkiFreetime.FromChipRecord(record, data.DataCarrierId, "CHIP" & position)
                If freetime IsNot Nothing Then data.Permissions.Add(freetime)
            Next
            Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
            If WithServerPermissions AndAlso accessControl IsNot Nothing AndAlso data.DataCarrierId IsNot Nothing Then
                For Each permission As PermissionView In accessControl.FindPermissions(CompanyCode, data.DataCarrierId)
                    data.Permissions.Add(permission)
                Next
            End If
            Return data
        End Function
    End Class
End Namespace
