' Loads flat-rate invoice records into a list through one LINQ data context, which each instance
' opens on creation and keeps until it is disposed. Each constructor fills the list with a
' different filter: the load-all, enabled, selected-and-enabled, due-by-date, contact and
' record-ID cases. The load-all and due-by-date constructors limit ordinary users to their own
' company, while super admins and super users see every company. Items created or changed later
' are written back through the same context, so Save and Delete must be called before Dispose.
Imports LinqLayer.Utility
Imports System.Data.SqlClient
Imports otus.Encryption
Imports LinqLayer.Interfaces

Public Class InvoiceFlatRateManager
    Inherits List(Of InvoiceFlatRate)
    Implements IDisposable
    Implements IManagerObject(Of InvoiceFlatRate)
    ''' <summary>
    ''' Shared by every query, Save and Delete, and released in Dispose, after which none of them
    ''' can use it.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))


    ''' <summary>
    ''' Any load type other than LoadAll leaves the list empty.
    ''' </summary>
    Public Sub New(Optional loadType As Load_Type = Load_Type.LoadAll)

        If loadType = Load_Type.LoadAll Then
            If OTMy.SuperAdmin Or OTMy.SuperUser Then

                ' The inner join drops rates with no matching contact and rates whose contact is
                ' not current; itm is the joined pair, so itm.x is the rate row.
                Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                          Where c.fldCurrent <> False
                          Order By c.fldCompanyName, x.fldNextInvoiceDate

                For Each itm In qry
                    Add(New InvoiceFlatRate(itm.x))
                Next

            Else

                Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                          Where (c.fldCompanyID = OTMy.CompanyID And c.fldCurrent <> False)
                          Order By c.fldCompanyName, x.fldNextInvoiceDate

                For Each itm In qry
                    Add(New InvoiceFlatRate(itm.x))
                Next

            End If

        End If

    End Sub
    ''' <summary>
    ''' Unlike the load-all and due-by-date constructors, this one applies no company restriction.
    ''' </summary>
    Sub New(Enabled As Boolean)
        Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                      Order By c.fldCompanyName, x.fldNextInvoiceDate
                      Where x.fldEnabled = Enabled And c.fldCurrent <> False



        For Each itm In qry
            Add(New InvoiceFlatRate(itm.x))
        Next
    End Sub

    ''' <summary>
    ''' Rates must match both flags, fldCreate against Selected and fldEnabled against Enabled, and
    ''' still belong to a current contact.
    ''' </summary>
    Sub New(Selected As Boolean, Enabled As Boolean)


        Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                      Order By c.fldCompanyName, x.fldNextInvoiceDate
                      Where x.fldCreate = Selected And x.fldEnabled = Enabled And c.fldCurrent <> False


        For Each itm In qry
            Add(New InvoiceFlatRate(itm.x))
        Next
    End Sub
    ''' <summary>
    ''' Keeps rates due on or before dtDate: with dtDate 31 March, a rate due 15 March is loaded and
    ''' one due 1 April is not.
    ''' </summary>
    Sub New(dtDate As Date, enabled As Boolean)

        If OTMy.SuperAdmin Or OTMy.SuperUser Then
            Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                      Order By c.fldCompanyName, x.fldNextInvoiceDate
                      Where x.fldEnabled = enabled And x.fldNextInvoiceDate <= dtDate And c.fldCurrent <> False
                      Select x

            For Each itm In qry
                Add(New InvoiceFlatRate(itm))
            Next

        Else
            Dim qry = From x In db.tblInvoiceFlatRates
                          Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                      Where c.fldCompanyID = OTMy.CompanyID And c.fldCurrent <> False And x.fldEnabled = enabled And x.fldNextInvoiceDate <= dtDate
                      Order By c.fldCompanyName, x.fldNextInvoiceDate
                      Select x

            For Each itm In qry
                Add(New InvoiceFlatRate(itm))
            Next

        End If
    End Sub
    ''' <summary>
    ''' These queries skip the contact join, so the current-contact filter does not apply; by record
    ''' ID, a disabled rate is still returned.
    ''' </summary>
    Sub New(id As Integer, Optional type As ID_Type = ID_Type.ContactID)
        Dim qry As IEnumerable(Of tblInvoiceFlatRate)
        If type = ID_Type.ContactID Then


            qry = From x In db.tblInvoiceFlatRates
                  Where x.fldContactID = id And x.fldEnabled = True

        ElseIf type = ID_Type.InvoiceFlatRateID Then

            qry = From x In db.tblInvoiceFlatRates
                  Where x.fldInvoiceFlatRateID = id

        End If


        For Each itm In qry
            Add((New InvoiceFlatRate(itm)))
        Next
    End Sub

    ''' <summary>
    ''' The new item stays out of the database until Save; its zero ID is what makes Save insert it.
    ''' </summary>
    Public Function AddNew() As InvoiceFlatRate Implements IManagerObject(Of InvoiceFlatRate).AddNew
        Dim nItm As New InvoiceFlatRate
        Me.Add(nItm)
        Return nItm
    End Function

    ''' <summary>
    ''' Unchanged items cause no database call; an ID of zero queues the row for insert before
    ''' submitting.
    ''' </summary>
    Public Sub Save(itm As InvoiceFlatRate) Implements IManagerObject(Of InvoiceFlatRate).Save
        If itm.HasChanged Then
            If itm.InvoiceFlatRateID = 0 Then
                db.tblInvoiceFlatRates.InsertOnSubmit(itm.InvoiceFlatRateTable)
            End If

            Utility.SubmitChanges(db)
        End If
    End Sub

    ''' <summary>
    ''' Every changed item is submitted separately, so one Save call can make several database round
    ''' trips.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of InvoiceFlatRate).Save
        For Each itm As InvoiceFlatRate In Me
            If itm.HasChanged Then Save(itm)
        Next
    End Sub

    ''' <summary>
    ''' An item that was never saved (ID zero) is only removed from the list.
    ''' </summary>
    Public Sub Delete(itm As InvoiceFlatRate) Implements IManagerObject(Of InvoiceFlatRate).Delete
        If itm.InvoiceFlatRateID <> 0 Then

            db.tblInvoiceFlatRates.DeleteOnSubmit(itm.InvoiceFlatRateTable)

            Utility.SubmitChanges(db)

        End If

        Me.Remove(itm)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Repeat calls do nothing, and the context is disposed only when disposing is True.
        If Not Me.disposedValue Then
            If disposing Then
                If db IsNot Nothing Then db.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Chooses which column the integer constructor matches against.
    ''' </summary>
    Enum ID_Type
        ContactID
        InvoiceFlatRateID
    End Enum
#End Region

End Class
