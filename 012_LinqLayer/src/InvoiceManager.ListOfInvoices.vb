' Returns one contact's invoices sorted by date, each row wrapped in an Invoice tied to this
' manager. Unless InitialLoad is set, it first refreshes the data context and fixes null discounts
' before querying.
Option Strict On
Option Explicit On

Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Runtime.Serialization.Json
Imports PortalService.ServiceModel
Imports PortalServiceModel
Imports System.Web
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.IO.Path
Imports NLog
Imports OTML.ENUM_Maps
Imports OTData.SQLData

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    Public Function ListOfInvoices(Ascending As String, ContactID As Integer) As List(Of Invoice)
        ' The refresh is skipped only while InitialLoad is true, and the flag is cleared below
        ' either way.
        If InitialLoad = False Then
            RefreshDataContext()
            FixNullDiscounts()
        End If
        InitialLoad = False

        Dim Lst As New List(Of Invoice)

        ' Only the exact string "Ascending" sorts oldest-first; anything else sorts newest-first,
        ' with invoice ID ascending breaking date ties in both orders.
        If Ascending = "Ascending" Then
            Dim qry = From x In db.tblInvoices
                      Where x.fldInvoiceContactID = ContactID
                      Order By x.fldInvoiceDate, x.fldInvoiceID
                      Select New Invoice(x, Me)

            Lst.AddRange(qry.ToList)
        Else
            Dim qry = From x In db.tblInvoices
                      Where x.fldInvoiceContactID = ContactID
                      Order By x.fldInvoiceDate Descending, x.fldInvoiceID
                      Select New Invoice(x, Me)
            Lst.AddRange(qry.ToList)
        End If

        Return Lst

    End Function

End Class
