' Holds bank details for a company and saves them through LINQ to SQL. BankInfo wraps one
' tblBankInfo row. Its setters mark HasChanged only when a value really differs from the current
' one. BankInfoManager opens its own data context and loads every row for one CompanyID. It saves
' only the items flagged as changed, inserting those with ID 0, and it submits deletes right away.
' Disposing the manager disposes its data context.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient

Public Class BankInfo
    Implements IDisposable

    Private _BankInfoTable As tblBankInfo
    ''' <summary>
    ''' Set by the property setters and read by BankInfoManager.Save; nothing in this class clears
    ''' it again.
    ''' </summary>
    Private _hasChanged As Boolean = False

    Sub New()
        BankInfoTable = New tblBankInfo
    End Sub

    Sub New(ByVal tbl As tblBankInfo)
        BankInfoTable = tbl
    End Sub

    Public Property BankInfoTable() As tblBankInfo
        Get
            Return Me._BankInfoTable
        End Get
        Set(ByVal value As tblBankInfo)
            Me._BankInfoTable = value
        End Set
    End Property

    Public Property HasChanged() As Boolean
        Get
            Return Me._hasChanged
        End Get
        Set(ByVal value As Boolean)
            Me._hasChanged = value
        End Set
    End Property

    Public ReadOnly Property ID() As Integer
        Get
            Return Me._BankInfoTable.ID
        End Get
    End Property

    Public Property AccountNumber() As String
        Get
            Return Utility.nz(Me._BankInfoTable.AccountNumber, "")
        End Get
        Set(ByVal value As String)
            ' The compare uses the nz-converted getter, so a null column counts as "". Setting ""
            ' on a null AccountNumber therefore leaves both the row and HasChanged unchanged.
            If value <> Me.AccountNumber Then
                Me._BankInfoTable.AccountNumber = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property RoutingNumber() As String
        Get
            Return Utility.nz(Me._BankInfoTable.RoutingNumber, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.RoutingNumber Then
                Me._BankInfoTable.RoutingNumber = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property BankAddress() As String
        Get
            Return Utility.nz(Me._BankInfoTable.BankAddress, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.BankAddress Then
                Me._BankInfoTable.BankAddress = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property CompanyAddress() As String
        Get
            Return Utility.nz(Me._BankInfoTable.CompanyAddress, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.CompanyAddress Then
                Me._BankInfoTable.CompanyAddress = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property CompanyID() As Integer
        Get
            ' A null CompanyID reads as -1, so setting -1 on such a row is seen as no change and
            ' is not stored.
            Return Utility.nz(Me._BankInfoTable.CompanyID, -1)
        End Get
        Set(ByVal value As Integer)
            If value <> Me.CompanyID Then
                Me._BankInfoTable.CompanyID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' This only records that Dispose ran; BankInfo holds nothing that it releases itself.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class

Public Class BankInfoManager
    Inherits List(Of BankInfo)
    Implements IDisposable
    Implements IManagerObject(Of BankInfo)

    ''' <summary>
    ''' Owned by this manager: created in the constructor and disposed in Dispose.
    ''' </summary>
    Private db As PelriNorDataContext

    Sub New(ByVal CompanyID As Integer)
        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))

        For Each BI As tblBankInfo In Me.db.tblBankInfos.Where(Function(x) x.CompanyID = CompanyID)
            Me.Add(New BankInfo(BI))
        Next

    End Sub

    Public Sub Delete(ByVal bi As BankInfo) Implements IManagerObject(Of BankInfo).Delete
        ' A BankInfo with ID 0 was never inserted, so it is only removed from the list and no
        ' database call is made.
        If bi.ID > 0 Then
            Me.db.tblBankInfos.DeleteOnSubmit(bi.BankInfoTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(bi)
    End Sub

    Public Sub Save() Implements IManagerObject(Of BankInfo).Save
        For Each BI In Me
            Me.Save(BI)
        Next
    End Sub

    Public Sub Save(ByVal bi As BankInfo) Implements IManagerObject(Of BankInfo).Save
        ' A new BankInfo from AddNew whose properties were never set has HasChanged False, so it
        ' is skipped and not inserted.
        If bi.HasChanged Then
            If bi.ID = 0 Then
                Me.db.tblBankInfos.InsertOnSubmit(bi.BankInfoTable)
            End If
            Utility.SubmitChanges(db)
        End If
    End Sub

    Public Function AddNew() As BankInfo Implements IManagerObject(Of BankInfo).AddNew
        Dim b As New BankInfo
        Me.Add(b)
        Return b
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' The data context is disposed only on an explicit Dispose call, not when the flag was
            ' already set.
            If disposing AndAlso db IsNot Nothing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
End Class
