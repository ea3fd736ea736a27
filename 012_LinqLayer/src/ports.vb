' Loads PortConfig rows through its own data context and wraps each one in a Ports item, covering
' either all rows or one employee's rows. The query is kept in client so the list can be rebuilt
' later. Ports setters mark the item changed, and Save writes only changed items, queuing an
' insert for any item whose ID is 0. Delete removes stored rows from the database and drops
' unsaved items from the list only. CurrentlyLoggedIn checks each port's employee against
' tblEmployees.
Partial Public Class PortManager
    Inherits IRefreshableList(Of Ports)

    ''' <summary>
    ''' Each manager owns one context opened with GetSQLConnectionString(120). Save, Delete and
    ''' Attach all go through it, so a Ports item must have been loaded or attached here to be
    ''' updated.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        Load()
    End Sub

    Public Sub New(ByVal employeeID As Integer)
        Load(employeeID)
    End Sub

    Public Sub Load()
        ' The query is kept in client so it can be run again. The context refresh is skipped
        ' while InitialLoad is true, and every run sets InitialLoad to false, so later runs
        ' refresh first.
        client = Function()
                           If Not InitialLoad Then
                               RefreshDataContext()
                           End If
                           InitialLoad = False
                           Return (From p As PortConfig In db.PortConfigs Select New Ports(p)).ToList
                       End Function
        ' Clearing before AddRange makes a reload replace the items instead of appending to them.
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Sub Load(employeeID As Integer)
        client = Function()
                           If Not InitialLoad Then
                               RefreshDataContext()
                           End If
                           InitialLoad = False
                           ' employeeID is captured by the closure, so every later run of
                           ' client keeps the same employee filter.
                           Return (From p As PortConfig In db.PortConfigs
                                   Where p.EmployeeID = employeeID
                                   Select New Ports(p)).ToList
                       End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    ''' <summary>
    ''' Searches the loaded items in order and returns the first match. With no match it returns a
    ''' fresh Ports that is not in the list and has ID 0.
    ''' </summary>
    Public Function GetPort(ByVal EmployeeID As Integer) As Ports
        For Each prt As Ports In Me
            If prt.EmployeeID = EmployeeID Then
                Return prt
            End If
        Next
        Return New Ports
    End Function

    ''' <summary>
    ''' Only items flagged by HasChanged reach Save(Port).
    ''' </summary>
    Public Overrides Sub Save()
        For Each prt As Ports In Me
            If prt.HasChanged Then
                Save(prt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each changed item gets its own SubmitChanges call. An ID of 0 marks a row that was never
    ''' stored, so an insert is queued first. Rows already tracked by the context are updated by the
    ''' submit.
    ''' </summary>
    Public Overrides Sub Save(ByVal Port As Ports)
        If Port.HasChanged Then
            If Port.ID = 0 Then
                db.PortConfigs.InsertOnSubmit(Port.OTPorts)
            End If
            SubmitChanges(db)
            Port.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' The new item has ID 0, so Save inserts it once one of its setters has marked it changed.
    ''' </summary>
    Public Overrides Function AddNew() As Ports
        Dim prt As New Ports
        Add(prt)
        Return prt
    End Function
    ''' <summary>
    ''' Lets a Ports item built elsewhere be tracked by this manager's context, so that later
    ''' submits include it.
    ''' </summary>
    Public Sub Attach(itm As Ports)
        db.PortConfigs.Attach(itm.OTPorts)
    End Sub
    Public Overrides Sub Delete(itm As Ports)
        ' An ID above 0 means the row is stored and must be deleted in the database. An unsaved
        ' item is only removed from the list.
        If itm.ID > 0 Then
            db.PortConfigs.DeleteOnSubmit(itm.OTPorts)
            SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

    ''' <summary>
    ''' Loads every port row into a temporary manager, counts the ones logged in, and disposes the
    ''' manager. Each CurrentlyLoggedIn check runs up to two DLookup queries.
    ''' </summary>
    Public Shared Function GetActiveCount() As Integer
        Dim i = 0
        Using portsMgr As New PortManager
            i = portsMgr.LongCount(Function(x) x.CurrentlyLoggedIn)
        End Using
        Return i
    End Function

    Public Shared Function GetEmployeePorts(ByVal employeeID As Integer) As PortManager
        Return New PortManager(employeeID)
    End Function

End Class

Partial Public Class Ports
    Inherits ManagedDTO

    ''' <summary>
    ''' Starts from a blank PortConfig, so ID reads as 0 and Save will insert it.
    ''' </summary>
    Public Sub New()
        OTPorts = New PortConfig
    End Sub

    Public Sub New(ByVal P As PortConfig)
        OTPorts = P
    End Sub


    Private _Ports As PortConfig
    Public Property OTPorts As PortConfig
        Get
            Return _Ports
        End Get
        Set(value As PortConfig)
            _Ports = value
        End Set
    End Property

    ''' <summary>
    ''' Identity is the NetworkConfigID value that ID returns.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ID
        End Get
    End Property


    ''' <summary>
    ''' Reads and writes the same field as OTPorts. The setter assigns whatever object it is given
    ''' to the PortConfig field.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return _Ports
        End Get
        Set(value As Object)
            _Ports = value
        End Set
    End Property


    Public Property ID() As Integer
        Get
            Return nz(OTPorts.NetworkConfigID, 0)
        End Get
        Set(value As Integer)
            ' Unlike the other setters, setting ID does not set HasChanged.
            OTPorts.NetworkConfigID = value
        End Set
    End Property

    Public Property WindowsUsername() As String
        Get
            Return nz(OTPorts.WindowsUsername, "")
        End Get
        Set(value As String)
            OTPorts.WindowsUsername = value
            HasChanged = True

        End Set
    End Property

    Public Property otSendPort() As Integer
        Get
            Return nz(OTPorts.otSendPort, 0)
        End Get
        Set(value As Integer)
            OTPorts.otSendPort = value
            HasChanged = True

        End Set
    End Property

    Public Property otReceivePort() As Integer
        Get
            Return nz(OTPorts.otReceivePort, 0)
        End Get
        Set(value As Integer)
            OTPorts.otReceivePort = value
            HasChanged = True

        End Set
    End Property

    Public Property emSendPort() As Integer
        Get
            Return nz(OTPorts.emSendPort, 0)
        End Get
        Set(value As Integer)
            OTPorts.emSendPort = value
            HasChanged = True

        End Set
    End Property

    Public Property emReceivePort() As Integer
        Get
            Return nz(OTPorts.emReceivePort, 0)
        End Get
        Set(value As Integer)
            OTPorts.emReceivePort = value
            HasChanged = True

        End Set
    End Property

    Public Property IPAddress() As String
        Get

            Dim IPAddr As String = nz(OTPorts.IPAddress, "")
            If IPAddr <> "" Then
                Dim IPFilter As New Text.RegularExpressions.Regex("^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$")
                ' When WindowsVersion is 6 or higher, the stored text is returned unchecked. Host
                ' names are resolved only on lower versions.
                If WindowsVersion >= 6 Then
                    Return IPAddr
                ElseIf IPFilter.IsMatch(IPAddr) Then
                    Return IPAddr
                Else
                    Dim asIP As System.Net.IPAddress
                    ' Only text that does not parse as an IP address reaches the DNS call. Lookup
                    ' errors are swallowed, and the first returned address that passes the filter
                    ' is used.
                    If Not System.Net.IPAddress.TryParse(IPAddr, asIP) Then
                        Dim addr As System.Net.IPAddress() = Nothing
                        Try
                            addr = Net.Dns.GetHostAddresses(IPAddr)
                        Catch ex As Exception

                        End Try
                        If addr IsNot Nothing Then
                            For Each ip As System.Net.IPAddress In addr
                                If IPFilter.IsMatch(ip.ToString) Then
                                    Return ip.ToString
                                End If
                            Next
                        End If
                    End If
                End If
                ' Reached when nothing passed the filter. For example, an IPv6 literal parses as
                ' an address, skips the DNS lookup and ends up as an empty string.
                IPAddr = ""
            End If
            Return IPAddr
        End Get
        Set(value As String)
            OTPorts.IPAddress = value
            HasChanged = True
        End Set
    End Property

    Public Property EmployeeID() As Integer
        Get
            Return nz(OTPorts.EmployeeID, 0)
        End Get
        Set(value As Integer)
            OTPorts.EmployeeID = value
            HasChanged = True
        End Set
    End Property

    Public Property ComputerName() As String
        Get
            Return nz(OTPorts.ComputerName, "")
        End Get
        Set(value As String)
            If value Is Nothing Then value = ""
            ' Longer names are cut to their first 63 characters. For example, a 70-character name
            ' keeps its first 63.
            If value.Length > 63 Then
                value = Left(value, 63)
            End If
            If ComputerName <> value Then
                OTPorts.ComputerName = value
            End If
            ' The item is marked changed even when the stored name already equals the new value.
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property CurrentlyLoggedIn() As Boolean
        Get
            ' An employee whose fldCurrent is false or null counts as not logged in, and the
            ' second lookup is skipped.
            If nz(DLookup("fldCurrent", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), False) = False Then Return False
            ' A port with neither a computer name nor a Windows user name counts as not logged in.
            If ComputerName.IsNullOrEmpty() AndAlso WindowsUsername.IsNullOrEmpty() Then Return False
            ' A null login flag is read as 0, so it returns False.
            Return nz(DLookup("IsNull(fldCurrentlyLoggedIn,0)", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), False)
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' The first call releases the row reference, and later calls see disposedValue set and
            ' do nothing.
            _Ports = Nothing
        End If
        Me.disposedValue = True
    End Sub
End Class
