''' <summary>
''' The global object of the protection library. Part 004 makes its default instance
''' (UpgradeSupport) and calls none of its members.
''' </summary>
Public Class GSGlobal
End Class
