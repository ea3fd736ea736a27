' Represents one billing rate tier by its integer ID and manages which contacts belong to it by
' reading and writing the tier column on tblContacts. Membership lives only in the database and
' the object holds nothing but the ID, so each membership call goes straight to SQL.
Imports System.Data.SqlClient

Public Class BillingRateTier

    Protected tierID As Integer
    Public Sub New(id As Integer)
        tierID = id
    End Sub

    Public Readonly Property Value As Integer
        Get
            Return tierID
        End Get
    End Property

    Public Readonly Property Description As String
        Get
            ' For an ID of 3 this yields "Tier 3".
            Return "Tier " & tierID
        End Get
    End Property

    ''' <summary>
    ''' Collects the IDs of contacts whose tier column equals this tier. If the query or a
    ''' conversion throws, the Catch returns whatever was added so far, which may be an empty list.
    ''' </summary>
    Public Function TierMemebers() As List(Of Integer)
        Dim ret As New List(Of Integer)
        Dim strSQL As String = "SELECT fldContactID FROM tblContacts WHERE fldBillingRateTierID = " & tierID
        Try
            Using dt As DataTable = ScalarConnection.DTable(strSQL, New SqlParameter() {})
                For Each dr As DataRow In dt.Rows
                    ret.Add(dr("fldContactID"))
                Next dr
            End Using
        Catch
        End Try
        Return ret
    End Function

    Public Sub AddMember(ContactID As Integer)
        RunSQL(String.Format("UPDATE tblContacts SET fldBillingRateTierID = {0} WHERE fldContactID = {1}", tierID, ContactID))
    End Sub

    Public Sub RemoveMember(ContactID As Integer)
        ' Clears the tier for the contact whatever tier it currently holds, not only when it is
        ' this one.
        RunSQL(String.Format("UPDATE tblContacts SET fldBillingRateTierID = null WHERE fldContactID = {0}", ContactID))
    End Sub

    Public Class ContactDisplayItem
        Private _id As Integer
        Private _name As String
        Sub New(id As Integer, name As String)
            _id = id
            _name = name
        End Sub
        Public Property ContactID As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property
        Public Property CompanyName As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property
    End Class

End Class
