Imports System.IO

Partial Public Class DocumentManager
    Inherits IRefreshableList(Of Document)

#Region " PUBLIC METHODS "

    Public Sub UpdateArchivalDate(ByVal CategoryID As Integer, ByVal Years As Integer, ByVal Months As Integer)

        If Years + Months = 0 Then Return

        Using DCM As New DocumentManager(CategoryID, DocumentManager.IDType.CategoryID)
            For Each doc As Document In DCM
                Dim dt As Date = doc.DocumentDate
                dt = dt.AddYears(Years)
                dt = dt.AddMonths(Months)
                doc.ArchiveDate = dt
            Next
            DCM.Save()
        End Using

    End Sub

    Public Function GetPrivateIDs(ByVal CompanyID As Integer) As List(Of Integer)
        Return LinqLayer.Utility.GetIntListFromDelimitedString(CStr(ScalarConnection.RunScalar(String.Format("DECLARE @IDS nvarchar(max) SELECT @IDS = isnull( @IDS + ',', '' ) + cast( fldContactID as nvarchar ) FROM  tblContacts " _
                                                      + "WHERE (fldOwnerID = {0} OR fldContactTypeID <> 2) AND fldCompanyID = {1} " _
                                                      + "SELECT @IDS", OTMy.EmployeeID, CompanyID), New SqlClient.SqlParameter() {})))
    End Function

    Public Function GetPrivateIDs() As List(Of Integer)
        Return LinqLayer.Utility.GetIntListFromDelimitedString(CStr(ScalarConnection.RunScalar(String.Format("DECLARE @IDS nvarchar(max) SELECT @IDS = isnull( @IDS + ',', '' ) + cast( fldContactID as nvarchar ) FROM  tblContacts " _
                                                      + "WHERE (fldOwnerID = {0} OR fldContactTypeID <> 2) " _
                                                      + "SELECT @IDS", OTMy.EmployeeID), New SqlClient.SqlParameter() {})))
    End Function
#End Region

#Region " PRIVATE METHODS "

    Public Function GetDocManagementPath(ByVal contactId As Integer) As String
        Dim useAcctNumberInDocMgmt As Boolean = Utility.nz(Utility.DLookup("UseAcctNumberInDocMgmt", "tblMyCompanyInfo2", "fldCompanyID = " & Utility.GetContactCompanyID(contactId)), False)
        Dim folder As String = Utility.GetMainDocManagementFolder(-1)
        If folder.Substring(folder.Length - 1) <> "\" Then folder &= "\"
        If useAcctNumberInDocMgmt Then
            Dim acct As String = Utility.GetCompanyAccountNumber(contactId).Trim()
            If acct = "" Then acct = Utility.GetCompanyName(contactId)
            folder &= Utility.MakeStringPathFriendly(acct) & "\"
        Else
            folder &= Utility.MakeStringPathFriendly(Utility.GetCompanyName(contactId)) & "\"
        End If

        Return folder
    End Function

    Public Shared Function GetLimitedDocuments(ByVal sqlWhere As String) As List(Of LimitedDocumentObject)
        Dim LimitedDocuments As New List(Of LimitedDocumentObject)

        Dim index As Integer = 0
        Dim totalCount As Integer = 0
        Integer.TryParse(Utility.RunScalar(String.Format("SELECT COUNT(*) FROM tblDocuments {0}", sqlWhere)), totalCount)

        While index < totalCount

            Dim dt As DataTable = Utility.nz(Utility.DTable(
                                             String.Format("SELECT fldDocumentID, fldDocumentCompanyID, fldDocumentDate, " & _
                                                           "fldDocumentFileName, fldDocumentPath, PortalID, Portal2ID From tblDocuments {0} " & _
                                                           "ORDER BY fldDocumentID OFFSET {1} ROWS FETCH NEXT 1000 ROWS ONLY", sqlWhere, index)), Nothing)

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit While 'no more rows to read
            For Each row As DataRow In dt.Rows

                Dim documentID As Integer = Utility.nz(row.Item("fldDocumentID"), 0)
                Dim documentCompanyID As Integer = Utility.nz(row.Item("fldDocumentCompanyID"), 0)
                Dim documentDate As Date = Utility.nz(row.Item("fldDocumentDate"), Utility.NullDate)
                Dim documentFileName As String = Utility.nz(row.Item("fldDocumentFileName"), String.Empty)
                Dim documentPath As String = Utility.nz(row.Item("fldDocumentPath"), String.Empty)
                Dim portalID As Integer = Utility.nz(row.Item("PortalID"), 0)
                Dim portal2ID As Integer = Utility.nz(row.Item("Portal2ID"), 0)

                LimitedDocuments.Add(New LimitedDocumentObject() With {.LimitedDocumentID = documentID,
                                                                       .LimitedDocumentContactID = documentCompanyID,
                                                                       .LimitedDocumentDate = documentDate,
                                                                       .LimitedDocumentFileName = documentFileName,
                                                                       .LimitedDocumentPath = documentPath,
                                                                       .LimitedDocumentPortalID = portalID,
                                                                       .LimitedDocumentPortal2ID = portal2ID})
                index += 1
            Next
        End While

        Return LimitedDocuments
    End Function

    Public Shadows Sub Dispose(ByVal disposing As Boolean)
    End Sub


#End Region

    Public Class SortByFileName : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
          Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.FileName.CompareTo(y.FileName)
                End If
            End If
        End Function
    End Class

    Public Class SortByFileNameDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.FileName.CompareTo(y.FileName) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByFileExtension : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.FileExtension.CompareTo(y.FileExtension)
                End If
            End If
        End Function
    End Class

    Public Class SortByFileExtensionDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.FileExtension.CompareTo(y.FileExtension) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByDocumentID : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.DocumentID.CompareTo(y.DocumentID)
                End If
            End If
        End Function
    End Class

    Public Class SortByDocumentIDDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.DocumentID.CompareTo(y.DocumentID) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByYear : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    If x.Year.HasValue = True And y.Year.HasValue = True Then
                        Return x.Year.Value.CompareTo(y.Year.Value)
                    ElseIf x.Year.HasValue = True Then
                        Return 1
                    ElseIf y.Year.HasValue = True Then
                        Return -1
                    End If
                End If
            End If
        End Function
    End Class

    Public Class SortByYearDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.Year.HasValue = True And y.Year.HasValue = True Then
                        Return y.Year.Value.CompareTo(x.Year.Value)
                    ElseIf x.Year.HasValue = True Then
                        Return -1
                    ElseIf y.Year.HasValue = True Then
                        Return 1
                    End If
                End If
            End If
        End Function
    End Class

    Public Class SortByCategory : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.CategoryString.CompareTo(y.CategoryString)
                End If
            End If
        End Function
    End Class

    Public Class SortByCategoryDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.CategoryString.CompareTo(y.CategoryString) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByProject : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.ProjectString.CompareTo(y.ProjectString)
                End If
            End If
        End Function
    End Class

    Public Class SortByProjectDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.ProjectString.CompareTo(y.ProjectString) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByStaff : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.StaffString.CompareTo(y.StaffString)
                End If
            End If
        End Function
    End Class

    Public Class SortByStaffDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.StaffString.CompareTo(y.StaffString) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByModified : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.ModifiedDate.CompareTo(y.ModifiedDate)
                End If
            End If
        End Function
    End Class

    Public Class SortByModifiedDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.ModifiedDate.CompareTo(y.ModifiedDate) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByOldPortalStatus : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.PortalCurrentStatus.CompareTo(y.PortalCurrentStatus)
                End If
            End If
        End Function
    End Class

    Public Class SortByOldPortalStatusDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.PortalCurrentStatus.CompareTo(y.PortalCurrentStatus) * -1
                End If
            End If
        End Function
    End Class

    Public Class SortByPortalStatus : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.Portal2CurrentStatus.CompareTo(y.Portal2CurrentStatus)
                End If
            End If
        End Function
    End Class

    Public Class SortByPortalStatusDesc : Implements IComparer(Of Document)
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer _
        Implements IComparer(Of Document).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    Return x.Portal2CurrentStatus.CompareTo(y.Portal2CurrentStatus) * -1
                End If
            End If
        End Function
    End Class

    Public Class LimitedDocumentObject


#Region " OBJECT PROPERTIES "

        Public Property LimitedDocumentID As Integer

        Public Property LimitedDocumentContactID As Integer

        Public Property LimitedDocumentDate As Date

        Public Property LimitedDocumentFileName As String

        Public Property LimitedDocumentPath As String

        Public Property LimitedDocumentPortalID As Integer

        Public Property LimitedDocumentPortal2ID As Integer

        Public ReadOnly Property LimitedDocumentIsMissing As Boolean
            Get
                Dim fileMissing As Boolean = False
                Try
                    fileMissing = LimitedDocumentPhysicalFile Is Nothing OrElse Not LimitedDocumentPhysicalFile.Exists
                Catch ex As Exception
                    fileMissing = True
                End Try


                Return fileMissing
            End Get
        End Property

        Public ReadOnly Property LimitedDocumentFileSize As Integer
            Get
                If LimitedDocumentIsMissing = False Then
                    Return LimitedDocumentPhysicalFile.Length
                Else
                    Return 0
                End If
            End Get
        End Property


#End Region

        Private ReadOnly Property LimitedDocumentPhysicalFile As FileInfo
            Get
                If LimitedDocumentPhysicalLocation = "" OrElse IsValidFileName(LimitedDocumentPhysicalLocation) = False Then Return Nothing
                Return New FileInfo(LimitedDocumentPhysicalLocation)
            End Get
        End Property

        Private ReadOnly Property LimitedDocumentPhysicalLocation As String
            Get
                Dim fileLoc As Object = Utility.nz(LimitedDocumentPath, String.Empty)

                If fileLoc.Contains("#") Then
                    Dim path As Object = fileLoc.Split("#")(1)
                    If System.IO.File.Exists(path) Then
                        Return path

                    End If

                    Return fileLoc
                Else
                    Return fileLoc
                End If
            End Get
        End Property

    End Class

End Class
