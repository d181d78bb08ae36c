Imports GBasic

''' <summary>Hands out the one GGSDControl engine of the process.</summary>
Public Class GSDGlobal
    Private Shared ReadOnly m_GGSDC As New GGSDControl()

    Public ReadOnly Property GGSDC() As GGSDControl
        Get
            Return m_GGSDC
        End Get
    End Property
End Class

''' <summary>
''' The access-control engine. The access-control server is stood in for by the GSDControl
''' database (GPath\DB\GSDControl.MDB): its table AccessControl names the access control of the
''' installation, which Init makes the current one (GAccessControl.CurrentAccessControl). With no
''' row there the installation has no access control.
''' </summary>
Public Class GGSDControl
    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>
    ''' The code of the extra information whose photo is filed as the control photo of a sale; ""
    ''' (and no access control) takes the first photo.
    ''' </summary>
    Public ReadOnly Property MoreInfoPhotoControl As String
        Get
            Dim accessControl As GAccessControl = GAccessControl.CurrentAccessControl
            Return If(accessControl Is Nothing, "", accessControl.MoreInfoPhotoControl)
        End Get
    End Property

    ''' <summary>
    ''' Opens the access-control database and sets up the access control of the installation.
    ''' False, with Error set, when the database can't be opened.
    ''' </summary>
    Public Function Init() As Boolean
        Dim db As New GMDB()
        If Not db.Init(GAccessControl.DSN) Then
            [Error].InitWithString("Cannot open the access-control database", EErrorLevel.EError, "GGSDControl", "Init", GAccessControl.DSN, "", 0, "")
            Return False
        End If
        Dim rows As DataTable = Nothing
        If Not db.ExecuteQueryWithResultNoNbr("SELECT * FROM AccessControl ORDER BY Code", rows) Then
            db.Dispose()
            [Error].InitWithString("Cannot read the access control", EErrorLevel.EError, "GGSDControl", "Init", GAccessControl.DSN, "", 0, "")
            Return False
        End If
        If GAccessControl.CurrentAccessControl IsNot Nothing Then GAccessControl.CurrentAccessControl.DisconnectDB()
        If rows.Rows.Count = 0 Then
            db.Dispose()
            GAccessControl.CurrentAccessControl = Nothing
        Else
            GAccessControl.CurrentAccessControl = New GAccessControl(rows.Rows(0), db)
        End If
        Return True
    End Function
End Class
