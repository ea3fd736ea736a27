' Reads the company's excluded contact IDs once, parses the delimited text into integers and keeps
' the list in a locked shared dictionary, so later reads reuse it and ignore any later CompanyID
' change.
Option Strict On

Public Class CachedSettings
    Private Shared cache As New Generic.Dictionary(Of String, Object)

    Public Shared ReadOnly Property ScheduleExcludedContactIDs As List(Of Integer)
        Get
            SyncLock cache
                If Not cache.ContainsKey("ScheduleExcludedContactIDs") Then
                    cache.Add("ScheduleExcludedContactIDs", GetIntListFromDelimitedString(CStr(nz(DLookup("fldScheduleExcludedContactIDs", "tblMyCompanyInfo2", "fldCompanyID = " & OTMy.MyNamespace.CompanyID), ""))))
                End If
                Return CType(cache("ScheduleExcludedContactIDs"), List(Of Integer))
            End SyncLock
        End Get
    End Property

End Class
