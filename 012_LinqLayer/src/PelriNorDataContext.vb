Option Strict On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
''' <summary>
''' DatabaseAttribute gives the database name for CreateDatabase, DatabaseExists and DeleteDatabase
''' when the connection names none. A connection string that names a database takes precedence.
''' Queries always go to whatever database the connection points at.
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="PelriNorPro")>
Partial Public Class PelriNorDataContext
        Inherits System.Data.Linq.DataContext

        ''' <summary>
        ''' Shared, so every context built by a constructor without a mapping argument uses one
        ''' AttributeMappingSource. The source reads the mapping attributes on the entity classes
        ''' the first time it is asked for this context type and keeps the model it builds. Later
        ''' contexts reuse that model instead of repeating the reflection work. An instance field
        ''' here would rebuild the model for every new context.
        ''' </summary>
        Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource()

    ''' <summary>
    ''' Passes the Shared mappingSource, so every context built this way reuses one mapping model. A
    ''' DataContext is not thread-safe and is built for one unit of work: create one per operation,
    ''' use it from one thread, and dispose it, which closes the connection it created from the
    ''' setting. ObjectTrackingEnabled, DeferredLoadingEnabled and LoadOptions must be set before
    ''' the first query returns results on the new context, or setting them throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Sub New()
        ' The setting is read each time a context is built. A context that already exists keeps
        ' the connection it started with.
        MyBase.New(My.MySettings.Default.PelriNorProConnectionString1, mappingSource)

    End Sub

    ''' <summary>
    ''' The string may be a full connection string or a path to a database file. LINQ to SQL treats
    ''' a value ending in .mdf as a file to attach rather than as a connection string.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        ' The context builds and owns a connection from this string. It opens it for each query or
        ' SubmitChanges, closes it afterwards, and releases it on Dispose. The string is not
        ' checked against a server here, so a wrong server name or wrong credentials surface only
        ' when the first query or SubmitChanges opens the connection. A Nothing value is rejected
        ' by the base constructor.
        MyBase.New(connection, mappingSource)

    End Sub

    ''' <summary>
    ''' The context works on this connection as given. If it is already open, the context leaves it
    ''' open after queries and SubmitChanges. If it is closed, the context opens it for each
    ''' operation and closes it again. The caller keeps ownership and must close and dispose it
    ''' itself.
    ''' </summary>
    Public Sub New(ByVal connection As System.Data.IDbConnection)
        ' Because the connection comes from outside, several contexts can share it. If the caller
        ' has begun a local transaction on it, that transaction must also be assigned to the
        ' context's Transaction property. Commands on a connection with a pending local
        ' transaction fail unless they are enlisted in it.
        MyBase.New(connection, mappingSource)

    End Sub

    ''' <summary>
    ''' The parameter named mappingSource hides the Shared field of the same name, so MyBase.New
    ''' gets the caller's mapping and not the shared one. An XmlMappingSource passed here can map
    ''' the same entity classes to other table or column names than their attributes give. Each
    ''' MappingSource instance builds and keeps its own model, so a caller should reuse one instance
    ''' rather than create one per context.
    ''' </summary>
    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        ' A Nothing mapping is rejected by the base constructor with ArgumentNullException. With
        ' an XmlMappingSource the mapping attributes on the entity classes are ignored and the XML
        ' alone decides. Each entity type read through the table properties below must then appear
        ' in that XML.
        MyBase.New(connection, mappingSource)

    End Sub

    ''' <summary>
    ''' The parameter hides the Shared field here too, so the caller's mapping is used. The caller
    ''' also supplies the connection, so the ownership rule of the IDbConnection overload applies as
    ''' well.
    ''' </summary>
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        ' With both arguments supplied, this context never reads the Shared field. Contexts built
        ' from the same connection and mapping instance share one model and can take part in one
        ' transaction.
        MyBase.New(connection, mappingSource)

    End Sub

    ''' <summary>
    ''' Within one context, a row with a given primary key becomes one object. Two queries that
    ''' return the same row hand back the same instance, and its in-memory values win over newer
    ''' database values until Refresh is called on it.
    ''' </summary>
    Public ReadOnly Property ProjectFormLetters As System.Data.Linq.Table(Of ProjectFormLetter)
        Get
            ' GetTable hands back the same Table(Of T) for the life of this context, so repeated
            ' reads of these properties are cheap. A query built on it runs only when it is
            ' enumerated. Rows it returns are tracked by this context until SubmitChanges writes
            ' any changes. The type argument must carry a Table mapping, or the call throws
            ' InvalidOperationException. The same holds for every table property below.
            Return Me.GetTable(Of ProjectFormLetter)()
        End Get
    End Property

    ''' <summary>
    ''' Like every table here, InsertOnSubmit and DeleteOnSubmit on this Table only queue the
    ''' change. Nothing reaches the database until SubmitChanges, and a context disposed before that
    ''' call drops the queued work.
    ''' </summary>
    Public ReadOnly Property tblAltContacts As System.Data.Linq.Table(Of tblAltContact)
        Get
            Return Me.GetTable(Of tblAltContact)()
        End Get
    End Property

    ''' <summary>
    ''' SubmitChanges sends the queued inserts, updates and deletes of all tables of this context
    ''' together. When no transaction is already open, it wraps them in one, so a failure on any row
    ''' rolls back the rows written before it in the same call.
    ''' </summary>
    Public ReadOnly Property tblCalls As System.Data.Linq.Table(Of tblCall)
        Get
            Return Me.GetTable(Of tblCall)()
        End Get
    End Property

    ''' <summary>
    ''' A query on this table is translated to SQL as a whole. A call with no SQL translation, such
    ''' as a method of the program's own, compiles but throws NotSupportedException when the query
    ''' is enumerated. Putting AsEnumerable before that call moves the rest of the query into
    ''' memory, after the rows are fetched.
    ''' </summary>
    Public ReadOnly Property tblClientParagraphs As System.Data.Linq.Table(Of tblClientParagraph)
        Get
            Return Me.GetTable(Of tblClientParagraph)()
        End Get
    End Property

    ''' <summary>
    ''' Enumerating the same query twice sends it to the server twice, so ToList should keep a
    ''' result that is needed more than once. Aggregates such as Count and Any run at once and
    ''' return a value, not a deferred query.
    ''' </summary>
    Public ReadOnly Property tblCompaniesToInvoices As System.Data.Linq.Table(Of tblCompaniesToInvoice)
        Get
            Return Me.GetTable(Of tblCompaniesToInvoice)()
        End Get
    End Property

    ''' <summary>
    ''' First and Single throw InvalidOperationException when the query returns no row, and Single
    ''' also throws on more than one. FirstOrDefault and SingleOrDefault return Nothing instead,
    ''' which the caller must then check.
    ''' </summary>
    Public ReadOnly Property tblCurrentEvents As System.Data.Linq.Table(Of tblCurrentEvent)
        Get
            Return Me.GetTable(Of tblCurrentEvent)()
        End Get
    End Property

    ''' <summary>
    ''' An object loaded by another context cannot simply be added here. Attach on such an object
    ''' throws NotSupportedException, so a row carried between contexts must be reloaded, or its
    ''' values copied into a new instance.
    ''' </summary>
    Public ReadOnly Property tblDBVersions As System.Data.Linq.Table(Of tblDBVersion)
        Get
            Return Me.GetTable(Of tblDBVersion)()
        End Get
    End Property

    ''' <summary>
    ''' Under optimistic concurrency, SubmitChanges checks the original values of the mapped columns
    ''' against the database. If another writer changed the row first, it throws
    ''' ChangeConflictException and, by default, stops at the first conflict.
    ''' </summary>
    Public ReadOnly Property tblDocumentHistories As System.Data.Linq.Table(Of tblDocumentHistory)
        Get
            Return Me.GetTable(Of tblDocumentHistory)()
        End Get
    End Property

    ''' <summary>
    ''' Association properties on these entities load lazily while DeferredLoadingEnabled is on.
    ''' Reading one after the context is disposed throws ObjectDisposedException, so related rows
    ''' needed later must be loaded up front, for example with DataLoadOptions.LoadWith set before
    ''' the first query.
    ''' </summary>
    Public ReadOnly Property tblDocumentImages As System.Data.Linq.Table(Of tblDocumentImage)
        Get
            Return Me.GetTable(Of tblDocumentImage)()
        End Get
    End Property

    Public ReadOnly Property tblDocumentReviews As System.Data.Linq.Table(Of tblDocumentReview)
        Get
            Return Me.GetTable(Of tblDocumentReview)()
        End Get
    End Property

    ''' <summary>
    ''' A local list used with Contains in a Where clause is sent as one SQL parameter per element.
    ''' A list longer than the 2100 parameters SQL Server allows per command makes the query fail
    ''' when it runs.
    ''' </summary>
    Public ReadOnly Property tblDocuments As System.Data.Linq.Table(Of tblDocument)
        Get
            Return Me.GetTable(Of tblDocument)()
        End Get
    End Property

    Public ReadOnly Property tblEmployeeBillingRates As System.Data.Linq.Table(Of tblEmployeeBillingRate)
        Get
            Return Me.GetTable(Of tblEmployeeBillingRate)()
        End Get
    End Property

    Public ReadOnly Property tblEmployeeReviews As System.Data.Linq.Table(Of tblEmployeeReview)
        Get
            Return Me.GetTable(Of tblEmployeeReview)()
        End Get
    End Property

    ''' <summary>
    ''' Setting the context's Log property to a TextWriter writes out the SQL sent for queries on
    ''' this and every other table. That shows what a LINQ expression turns into.
    ''' </summary>
    Public ReadOnly Property tblFamilyInfos As System.Data.Linq.Table(Of tblFamilyInfo)
        Get
            Return Me.GetTable(Of tblFamilyInfo)()
        End Get
    End Property

    ''' <summary>
    ''' ExecuteCommand and ExecuteQuery send raw SQL that the change tracker does not see. Objects
    ''' already tracked from this table keep their old in-memory values after such a command until
    ''' Refresh is called on them.
    ''' </summary>
    Public ReadOnly Property tblInvoices As System.Data.Linq.Table(Of tblInvoice)
        Get
            Return Me.GetTable(Of tblInvoice)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceDepartmentDescriptions As System.Data.Linq.Table(Of tblInvoiceDepartmentDescription)
        Get
            Return Me.GetTable(Of tblInvoiceDepartmentDescription)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceFlatRates As System.Data.Linq.Table(Of tblInvoiceFlatRate)
        Get
            Return Me.GetTable(Of tblInvoiceFlatRate)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceGroupDescriptions As System.Data.Linq.Table(Of tblInvoiceGroupDescription)
        Get
            Return Me.GetTable(Of tblInvoiceGroupDescription)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceProjectDescriptions As System.Data.Linq.Table(Of tblInvoiceProjectDescription)
        Get
            Return Me.GetTable(Of tblInvoiceProjectDescription)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceStaffDescriptions As System.Data.Linq.Table(Of tblInvoiceStaffDescription)
        Get
            Return Me.GetTable(Of tblInvoiceStaffDescription)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceWorkCodeDescriptions As System.Data.Linq.Table(Of tblInvoiceWorkCodeDescription)
        Get
            Return Me.GetTable(Of tblInvoiceWorkCodeDescription)()
        End Get
    End Property

    Public ReadOnly Property tblMessengerLogs As System.Data.Linq.Table(Of tblMessengerLog)
        Get
            Return Me.GetTable(Of tblMessengerLog)()
        End Get
    End Property

    Public ReadOnly Property tblMyCompanyInfos As System.Data.Linq.Table(Of tblMyCompanyInfo)
        Get
            Return Me.GetTable(Of tblMyCompanyInfo)()
        End Get
    End Property

    Public ReadOnly Property tblMyCompanyInfo2s As System.Data.Linq.Table(Of tblMyCompanyInfo2)
        Get
            Return Me.GetTable(Of tblMyCompanyInfo2)()
        End Get
    End Property

    ''' <summary>
    ''' DeleteAllOnSubmit still works row by row. It queues one DELETE per entity, and the entities
    ''' must first be loaded by a query.
    ''' </summary>
    Public ReadOnly Property tblNotes As System.Data.Linq.Table(Of tblNote)
        Get
            Return Me.GetTable(Of tblNote)()
        End Get
    End Property

    Public ReadOnly Property tblPayments As System.Data.Linq.Table(Of tblPayment)
        Get
            Return Me.GetTable(Of tblPayment)()
        End Get
    End Property

    Public ReadOnly Property tblPaymentInvoices As System.Data.Linq.Table(Of tblPaymentInvoice)
        Get
            Return Me.GetTable(Of tblPaymentInvoice)()
        End Get
    End Property

    ''' <summary>
    ''' Refresh with RefreshMode.OverwriteCurrentValues reloads a tracked row and discards its
    ''' unsaved edits. KeepChanges keeps the edited members and updates only the others.
    ''' </summary>
    Public ReadOnly Property tblProjects As System.Data.Linq.Table(Of tblProject)
        Get
            Return Me.GetTable(Of tblProject)()
        End Get
    End Property

    ''' <summary>
    ''' Keyed on tblProjectDescription, a different entity class from valTblProjectDescription
    ''' behind valTblProjectDescriptions. Each has its own Table, so a query on one never returns
    ''' objects of the other.
    ''' </summary>
    Public ReadOnly Property tblProjectDescriptions As System.Data.Linq.Table(Of tblProjectDescription)
        Get
            Return Me.GetTable(Of tblProjectDescription)()
        End Get
    End Property

    Public ReadOnly Property tblProjectNotes As System.Data.Linq.Table(Of tblProjectNote)
        Get
            Return Me.GetTable(Of tblProjectNote)()
        End Get
    End Property

    Public ReadOnly Property tblProjectRates As System.Data.Linq.Table(Of tblProjectRate)
        Get
            Return Me.GetTable(Of tblProjectRate)()
        End Get
    End Property

    Public ReadOnly Property tblProjectSessions As System.Data.Linq.Table(Of tblProjectSession)
        Get
            Return Me.GetTable(Of tblProjectSession)()
        End Get
    End Property

    ''' <summary>
    ''' The property and its entity class share the name tblProjectStatus. In the type argument the
    ''' name is read as the class. Outside this class, context.tblProjectStatus is the table and
    ''' tblProjectStatus alone is the class. The other properties named after their class, such as
    ''' tblReports and VOIPSettings, behave the same way.
    ''' </summary>
    Public ReadOnly Property tblProjectStatus As System.Data.Linq.Table(Of tblProjectStatus)
        Get
            Return Me.GetTable(Of tblProjectStatus)()
        End Get
    End Property

    Public ReadOnly Property tblProjectStatusRelations As System.Data.Linq.Table(Of tblProjectStatusRelation)
        Get
            Return Me.GetTable(Of tblProjectStatusRelation)()
        End Get
    End Property

    Public ReadOnly Property tblSchedules As System.Data.Linq.Table(Of tblSchedule)
        Get
            Return Me.GetTable(Of tblSchedule)()
        End Get
    End Property

    Public ReadOnly Property tblTimeCards As System.Data.Linq.Table(Of tblTimeCard)
        Get
            Return Me.GetTable(Of tblTimeCard)()
        End Get
    End Property

    Public ReadOnly Property tblTimeCardExpenses As System.Data.Linq.Table(Of tblTimeCardExpense)
        Get
            Return Me.GetTable(Of tblTimeCardExpense)()
        End Get
    End Property

    Public ReadOnly Property tblTimeCardMileages As System.Data.Linq.Table(Of tblTimeCardMileage)
        Get
            Return Me.GetTable(Of tblTimeCardMileage)()
        End Get
    End Property

    Public ReadOnly Property tblToDos As System.Data.Linq.Table(Of tblToDo)
        Get
            Return Me.GetTable(Of tblToDo)()
        End Get
    End Property

    Public ReadOnly Property valTblEntityTypes As System.Data.Linq.Table(Of valTblEntityType)
        Get
            Return Me.GetTable(Of valTblEntityType)()
        End Get
    End Property

    Public ReadOnly Property valTblProfessions As System.Data.Linq.Table(Of valTblProfession)
        Get
            Return Me.GetTable(Of valTblProfession)()
        End Get
    End Property

    Public ReadOnly Property valTblProjectDescriptions As System.Data.Linq.Table(Of valTblProjectDescription)
        Get
            Return Me.GetTable(Of valTblProjectDescription)()
        End Get
    End Property

    Public ReadOnly Property valTblScheduleColors As System.Data.Linq.Table(Of valTblScheduleColor)
        Get
            Return Me.GetTable(Of valTblScheduleColor)()
        End Get
    End Property

    Public ReadOnly Property valTblStates As System.Data.Linq.Table(Of valTblState)
        Get
            Return Me.GetTable(Of valTblState)()
        End Get
    End Property

    Public ReadOnly Property valTblWorkCodes As System.Data.Linq.Table(Of valTblWorkCode)
        Get
            Return Me.GetTable(Of valTblWorkCode)()
        End Get
    End Property

    Public ReadOnly Property valTblContactCustom1s As System.Data.Linq.Table(Of valTblContactCustom1)
        Get
            Return Me.GetTable(Of valTblContactCustom1)()
        End Get
    End Property

    Public ReadOnly Property valTblContactCustom2s As System.Data.Linq.Table(Of valTblContactCustom2)
        Get
            Return Me.GetTable(Of valTblContactCustom2)()
        End Get
    End Property

    Public ReadOnly Property valtblContactCustom5s As System.Data.Linq.Table(Of valtblContactCustom5)
        Get
            Return Me.GetTable(Of valtblContactCustom5)()
        End Get
    End Property

    Public ReadOnly Property valTblContactTypes As System.Data.Linq.Table(Of valTblContactType)
        Get
            Return Me.GetTable(Of valTblContactType)()
        End Get
    End Property

    Public ReadOnly Property valTblCountries As System.Data.Linq.Table(Of valTblCountry)
        Get
            Return Me.GetTable(Of valTblCountry)()
        End Get
    End Property

    ''' <summary>
    ''' Joins between tables of this context, such as this one and tblProjectAssignStaffs, run as
    ''' one SQL statement. A join with a table from another context throws when enumerated, and so
    ''' does a join with an in-memory list, which only works through Contains.
    ''' </summary>
    Public ReadOnly Property tblEmployees As System.Data.Linq.Table(Of tblEmployee)
        Get
            Return Me.GetTable(Of tblEmployee)()
        End Get
    End Property

    Public ReadOnly Property tblProjectAssignStaffs As System.Data.Linq.Table(Of tblProjectAssignStaff)
        Get
            Return Me.GetTable(Of tblProjectAssignStaff)()
        End Get
    End Property

    ''' <summary>
    ''' The entity class is valTblProjectStatuse, separate from tblProjectStatus. Objects of the two
    ''' are tracked and saved independently.
    ''' </summary>
    Public ReadOnly Property valTblProjectStatuses As System.Data.Linq.Table(Of valTblProjectStatuse)
        Get
            Return Me.GetTable(Of valTblProjectStatuse)()
        End Get
    End Property

    Public ReadOnly Property valTblHolidays As System.Data.Linq.Table(Of valTblHoliday)
        Get
            Return Me.GetTable(Of valTblHoliday)()
        End Get
    End Property

    Public ReadOnly Property tblContacts As System.Data.Linq.Table(Of tblContact)
        Get
            Return Me.GetTable(Of tblContact)()
        End Get
    End Property

    Public ReadOnly Property tblRelationships As System.Data.Linq.Table(Of tblRelationship)
        Get
            Return Me.GetTable(Of tblRelationship)()
        End Get
    End Property

    Public ReadOnly Property valTblBusinessRelationships As System.Data.Linq.Table(Of valTblBusinessRelationship)
        Get
            Return Me.GetTable(Of valTblBusinessRelationship)()
        End Get
    End Property

    Public ReadOnly Property PortConfigs As System.Data.Linq.Table(Of PortConfig)
        Get
            Return Me.GetTable(Of PortConfig)()
        End Get
    End Property

    Public ReadOnly Property valTblFileTypes As System.Data.Linq.Table(Of valTblFileType)
        Get
            Return Me.GetTable(Of valTblFileType)()
        End Get
    End Property

    Public ReadOnly Property valTblTimeCardExpenseCodes As System.Data.Linq.Table(Of valTblTimeCardExpenseCode)
        Get
            Return Me.GetTable(Of valTblTimeCardExpenseCode)()
        End Get
    End Property

    Public ReadOnly Property valTblPayPeriods As System.Data.Linq.Table(Of valTblPayPeriod)
        Get
            Return Me.GetTable(Of valTblPayPeriod)()
        End Get
    End Property

    Public ReadOnly Property OLMappings As System.Data.Linq.Table(Of OLMapping)
        Get
            Return Me.GetTable(Of OLMapping)()
        End Get
    End Property

    Public ReadOnly Property valTblInvoiceStatus As System.Data.Linq.Table(Of valTblInvoiceStatus)
        Get
            Return Me.GetTable(Of valTblInvoiceStatus)()
        End Get
    End Property

    Public ReadOnly Property valTblInvoiceCodes As System.Data.Linq.Table(Of valTblInvoiceCode)
        Get
            Return Me.GetTable(Of valTblInvoiceCode)()
        End Get
    End Property

    Public ReadOnly Property valTblInvoiceClosings As System.Data.Linq.Table(Of valTblInvoiceClosing)
        Get
            Return Me.GetTable(Of valTblInvoiceClosing)()
        End Get
    End Property

    Public ReadOnly Property valTblInvoiceHeadings As System.Data.Linq.Table(Of valTblInvoiceHeading)
        Get
            Return Me.GetTable(Of valTblInvoiceHeading)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceDSDescs As System.Data.Linq.Table(Of tblInvoiceDSDesc)
        Get
            Return Me.GetTable(Of tblInvoiceDSDesc)()
        End Get
    End Property

    Public ReadOnly Property valTblReminderUnits As System.Data.Linq.Table(Of valTblReminderUnit)
        Get
            Return Me.GetTable(Of valTblReminderUnit)()
        End Get
    End Property

    Public ReadOnly Property valtblEventStatuses As System.Data.Linq.Table(Of valtblEventStatuse)
        Get
            Return Me.GetTable(Of valtblEventStatuse)()
        End Get
    End Property

    Public ReadOnly Property tblAvailabilities As System.Data.Linq.Table(Of tblAvailability)
        Get
            Return Me.GetTable(Of tblAvailability)()
        End Get
    End Property

    Public ReadOnly Property tblFormLetters As System.Data.Linq.Table(Of tblFormLetter)
        Get
            Return Me.GetTable(Of tblFormLetter)()
        End Get
    End Property

    Public ReadOnly Property tblProjectDescriptionStatusRelationships As System.Data.Linq.Table(Of tblProjectDescriptionStatusRelationship)
        Get
            Return Me.GetTable(Of tblProjectDescriptionStatusRelationship)()
        End Get
    End Property

    Public ReadOnly Property valTblLocations As System.Data.Linq.Table(Of valTblLocation)
        Get
            Return Me.GetTable(Of valTblLocation)()
        End Get
    End Property

    Public ReadOnly Property valTblGLAccounts As System.Data.Linq.Table(Of valTblGLAccount)
        Get
            Return Me.GetTable(Of valTblGLAccount)()
        End Get
    End Property

    Public ReadOnly Property valTblWorkCodeDepts As System.Data.Linq.Table(Of valTblWorkCodeDept)
        Get
            Return Me.GetTable(Of valTblWorkCodeDept)()
        End Get
    End Property

    ''' <summary>
    ''' For read-only use, setting ObjectTrackingEnabled to False before the first query skips the
    ''' identity cache and change tracking. SubmitChanges then throws, and associations no longer
    ''' load lazily.
    ''' </summary>
    Public ReadOnly Property valtblWorkCodeGroups As System.Data.Linq.Table(Of valtblWorkCodeGroup)
        Get
            Return Me.GetTable(Of valtblWorkCodeGroup)()
        End Get
    End Property

    Public ReadOnly Property tblWorkCodeDeptRelationships As System.Data.Linq.Table(Of tblWorkCodeDeptRelationship)
        Get
            Return Me.GetTable(Of tblWorkCodeDeptRelationship)()
        End Get
    End Property

    Public ReadOnly Property tblWorkCodeGroupRelationships As System.Data.Linq.Table(Of tblWorkCodeGroupRelationship)
        Get
            Return Me.GetTable(Of tblWorkCodeGroupRelationship)()
        End Get
    End Property

    Public ReadOnly Property valTblPaymentTypes As System.Data.Linq.Table(Of valTblPaymentType)
        Get
            Return Me.GetTable(Of valTblPaymentType)()
        End Get
    End Property

    Public ReadOnly Property valTblFamilyRelationships As System.Data.Linq.Table(Of valTblFamilyRelationship)
        Get
            Return Me.GetTable(Of valTblFamilyRelationship)()
        End Get
    End Property

    Public ReadOnly Property valTblIndustries As System.Data.Linq.Table(Of valTblIndustry)
        Get
            Return Me.GetTable(Of valTblIndustry)()
        End Get
    End Property

    ''' <summary>
    ''' Line items here and in InvoiceLineItemsArchives are separate entity classes, so an object of
    ''' one can never be inserted into the other's table.
    ''' </summary>
    Public ReadOnly Property InvoiceLineItems As System.Data.Linq.Table(Of InvoiceLineItem)
        Get
            Return Me.GetTable(Of InvoiceLineItem)()
        End Get
    End Property

    Public ReadOnly Property ProjectMissingInfos As System.Data.Linq.Table(Of ProjectMissingInfo)
        Get
            Return Me.GetTable(Of ProjectMissingInfo)()
        End Get
    End Property

    Public ReadOnly Property MissingInfoItems As System.Data.Linq.Table(Of MissingInfoItem)
        Get
            Return Me.GetTable(Of MissingInfoItem)()
        End Get
    End Property

    Public ReadOnly Property MissingInfoIssuers As System.Data.Linq.Table(Of MissingInfoIssuer)
        Get
            Return Me.GetTable(Of MissingInfoIssuer)()
        End Get
    End Property

    Public ReadOnly Property valTblShippingMethods As System.Data.Linq.Table(Of valTblShippingMethod)
        Get
            Return Me.GetTable(Of valTblShippingMethod)()
        End Get
    End Property

    Public ReadOnly Property valtblBillingTiers As System.Data.Linq.Table(Of valtblBillingTier)
        Get
            Return Me.GetTable(Of valtblBillingTier)()
        End Get
    End Property

    Public ReadOnly Property valTblProductLines As System.Data.Linq.Table(Of valTblProductLine)
        Get
            Return Me.GetTable(Of valTblProductLine)()
        End Get
    End Property

    Public ReadOnly Property valTblTitles As System.Data.Linq.Table(Of valTblTitle)
        Get
            Return Me.GetTable(Of valTblTitle)()
        End Get
    End Property

    ''' <summary>
    ''' valTblStorageLocation2 is a distinct class from valTblStorageLocation21 behind
    ''' valTblStorageLocation21s. Each type has its own identity cache.
    ''' </summary>
    Public ReadOnly Property valTblStorageLocation2s As System.Data.Linq.Table(Of valTblStorageLocation2)
        Get
            Return Me.GetTable(Of valTblStorageLocation2)()
        End Get
    End Property

    Public ReadOnly Property ContactInformations As System.Data.Linq.Table(Of ContactInformation)
        Get
            Return Me.GetTable(Of ContactInformation)()
        End Get
    End Property

    Public ReadOnly Property tblDeposits As System.Data.Linq.Table(Of tblDeposit)
        Get
            Return Me.GetTable(Of tblDeposit)()
        End Get
    End Property

    Public ReadOnly Property tblDepositPayments As System.Data.Linq.Table(Of tblDepositPayment)
        Get
            Return Me.GetTable(Of tblDepositPayment)()
        End Get
    End Property

    Public ReadOnly Property tblReports As System.Data.Linq.Table(Of tblReports)
        Get
            Return Me.GetTable(Of tblReports)()
        End Get
    End Property

    Public ReadOnly Property ReportsCustoms As System.Data.Linq.Table(Of ReportsCustom)
        Get
            Return Me.GetTable(Of ReportsCustom)()
        End Get
    End Property

    Public ReadOnly Property tblScheduleRepeats As System.Data.Linq.Table(Of tblScheduleRepeat)
        Get
            Return Me.GetTable(Of tblScheduleRepeat)()
        End Get
    End Property

    Public ReadOnly Property tblScheduleMultipleStaffs As System.Data.Linq.Table(Of tblScheduleMultipleStaff)
        Get
            Return Me.GetTable(Of tblScheduleMultipleStaff)()
        End Get
    End Property

    Public ReadOnly Property tblScheduleMultiples As System.Data.Linq.Table(Of tblScheduleMultiple)
        Get
            Return Me.GetTable(Of tblScheduleMultiple)()
        End Get
    End Property

    Public ReadOnly Property valtblProjectGroups As System.Data.Linq.Table(Of valtblProjectGroup)
        Get
            Return Me.GetTable(Of valtblProjectGroup)()
        End Get
    End Property

    Public ReadOnly Property tblProjectGroupRelationships As System.Data.Linq.Table(Of tblProjectGroupRelationship)
        Get
            Return Me.GetTable(Of tblProjectGroupRelationship)()
        End Get
    End Property

    Public ReadOnly Property DocumentReviewRelationships As System.Data.Linq.Table(Of DocumentReviewRelationship)
        Get
            Return Me.GetTable(Of DocumentReviewRelationship)()
        End Get
    End Property

    Public ReadOnly Property EmployeeInformations As System.Data.Linq.Table(Of EmployeeInformation)
        Get
            Return Me.GetTable(Of EmployeeInformation)()
        End Get
    End Property

    Public ReadOnly Property tblEmployeePayHistories As System.Data.Linq.Table(Of tblEmployeePayHistory)
        Get
            Return Me.GetTable(Of tblEmployeePayHistory)()
        End Get
    End Property

    ''' <summary>
    ''' Sum over an empty result on a non-nullable column throws InvalidOperationException, because
    ''' SQL returns NULL for it. Casting the selected value to a nullable type before Sum yields
    ''' Nothing instead.
    ''' </summary>
    Public ReadOnly Property ProjectBudgets As System.Data.Linq.Table(Of ProjectBudget)
        Get
            Return Me.GetTable(Of ProjectBudget)()
        End Get
    End Property

    Public ReadOnly Property tblLabelConfigs As System.Data.Linq.Table(Of tblLabelConfigs)
        Get
            Return Me.GetTable(Of tblLabelConfigs)()
        End Get
    End Property

    Public ReadOnly Property AutoTextDefinitions As System.Data.Linq.Table(Of AutoTextDefinition)
        Get
            Return Me.GetTable(Of AutoTextDefinition)()
        End Get
    End Property

    Public ReadOnly Property tblStorages As System.Data.Linq.Table(Of tblStorage)
        Get
            Return Me.GetTable(Of tblStorage)()
        End Get
    End Property

    Public ReadOnly Property tblStorageHistories As System.Data.Linq.Table(Of tblStorageHistory)
        Get
            Return Me.GetTable(Of tblStorageHistory)()
        End Get
    End Property

    Public ReadOnly Property tblStorageCheckouts As System.Data.Linq.Table(Of tblStorageCheckout)
        Get
            Return Me.GetTable(Of tblStorageCheckout)()
        End Get
    End Property

    Public ReadOnly Property tblStorageGroups As System.Data.Linq.Table(Of tblStorageGroup)
        Get
            Return Me.GetTable(Of tblStorageGroup)()
        End Get
    End Property

    Public ReadOnly Property valTblStorageLocation21s As System.Data.Linq.Table(Of valTblStorageLocation21)
        Get
            Return Me.GetTable(Of valTblStorageLocation21)()
        End Get
    End Property

    Public ReadOnly Property valtblStorageStatus As System.Data.Linq.Table(Of valtblStorageStatus)
        Get
            Return Me.GetTable(Of valtblStorageStatus)()
        End Get
    End Property

    ''' <summary>
    ''' Moving a row between InvoiceLineItems and this table means building a new object, calling
    ''' InsertOnSubmit here and DeleteOnSubmit on the source. With both queued before one
    ''' SubmitChanges, the copy and the delete succeed or fail together.
    ''' </summary>
    Public ReadOnly Property InvoiceLineItemsArchives As System.Data.Linq.Table(Of InvoiceLineItemsArchive)
        Get
            Return Me.GetTable(Of InvoiceLineItemsArchive)()
        End Get
    End Property

    Public ReadOnly Property tblDocumentEventRelationships As System.Data.Linq.Table(Of tblDocumentEventRelationship)
        Get
            Return Me.GetTable(Of tblDocumentEventRelationship)()
        End Get
    End Property

    Public ReadOnly Property ProgressBillings As System.Data.Linq.Table(Of ProgressBilling)
        Get
            Return Me.GetTable(Of ProgressBilling)()
        End Get
    End Property

    Public ReadOnly Property ProgressBillingInvoices As System.Data.Linq.Table(Of ProgressBillingInvoice)
        Get
            Return Me.GetTable(Of ProgressBillingInvoice)()
        End Get
    End Property

    Public ReadOnly Property ProgressBillingHeadings As System.Data.Linq.Table(Of ProgressBillingHeading)
        Get
            Return Me.GetTable(Of ProgressBillingHeading)()
        End Get
    End Property

    Public ReadOnly Property StaffBudgetRows As System.Data.Linq.Table(Of StaffBudgetRow)
        Get
            Return Me.GetTable(Of StaffBudgetRow)()
        End Get
    End Property

    Public ReadOnly Property ClientHistories As System.Data.Linq.Table(Of ClientHistory)
        Get
            Return Me.GetTable(Of ClientHistory)()
        End Get
    End Property

    Public ReadOnly Property ContactGroups As System.Data.Linq.Table(Of ContactGroups)
        Get
            Return Me.GetTable(Of ContactGroups)()
        End Get
    End Property

    Public ReadOnly Property ContactGroupContacts As System.Data.Linq.Table(Of ContactGroupContact)
        Get
            Return Me.GetTable(Of ContactGroupContact)()
        End Get
    End Property

    Public ReadOnly Property EmployeeReviewRatings As System.Data.Linq.Table(Of EmployeeReviewRatings)
        Get
            Return Me.GetTable(Of EmployeeReviewRatings)()
        End Get
    End Property

    Public ReadOnly Property tblFileNames As System.Data.Linq.Table(Of tblFileNames)
        Get
            Return Me.GetTable(Of tblFileNames)()
        End Get
    End Property

    Public ReadOnly Property AssignmentCheckLists As System.Data.Linq.Table(Of AssignmentCheckList)
        Get
            Return Me.GetTable(Of AssignmentCheckList)()
        End Get
    End Property

    Public ReadOnly Property AssignmentCheckListItemGroups As System.Data.Linq.Table(Of AssignmentCheckListItemGroup)
        Get
            Return Me.GetTable(Of AssignmentCheckListItemGroup)()
        End Get
    End Property

    Public ReadOnly Property CheckListItems As System.Data.Linq.Table(Of CheckListItems)
        Get
            Return Me.GetTable(Of CheckListItems)()
        End Get
    End Property

    Public ReadOnly Property valtblTaxRegions As System.Data.Linq.Table(Of valtblTaxRegions)
        Get
            Return Me.GetTable(Of valtblTaxRegions)()
        End Get
    End Property

    ''' <summary>
    ''' StartsWith, EndsWith and Contains on string columns become LIKE comparisons. Case
    ''' sensitivity therefore follows the database collation, not .NET string rules.
    ''' </summary>
    Public ReadOnly Property DemandForceLogs As System.Data.Linq.Table(Of DemandForceLog)
        Get
            Return Me.GetTable(Of DemandForceLog)()
        End Get
    End Property

    Public ReadOnly Property tblDeletedContactsLogs As System.Data.Linq.Table(Of tblDeletedContactsLog)
        Get
            Return Me.GetTable(Of tblDeletedContactsLog)()
        End Get
    End Property

    Public ReadOnly Property DocAccessRelations As System.Data.Linq.Table(Of DocAccessRelation)
        Get
            Return Me.GetTable(Of DocAccessRelation)()
        End Get
    End Property

    Public ReadOnly Property FileAccessTypes As System.Data.Linq.Table(Of FileAccessTypes)
        Get
            Return Me.GetTable(Of FileAccessTypes)()
        End Get
    End Property

    Public ReadOnly Property EmployeeReviewDatas As System.Data.Linq.Table(Of EmployeeReviewData)
        Get
            Return Me.GetTable(Of EmployeeReviewData)()
        End Get
    End Property

    Public ReadOnly Property LacerteFileLocations As System.Data.Linq.Table(Of LacerteFileLocation)
        Get
            Return Me.GetTable(Of LacerteFileLocation)()
        End Get
    End Property

    Public ReadOnly Property tblEmailTemplates As System.Data.Linq.Table(Of tblEmailTemplates)
        Get
            Return Me.GetTable(Of tblEmailTemplates)()
        End Get
    End Property

    Public ReadOnly Property Emails As System.Data.Linq.Table(Of Emails)
        Get
            Return Me.GetTable(Of Emails)()
        End Get
    End Property

    Public ReadOnly Property QuickBooksItemsTables As System.Data.Linq.Table(Of QuickBooksItemsTable)
        Get
            Return Me.GetTable(Of QuickBooksItemsTable)()
        End Get
    End Property

    Public ReadOnly Property ProFileFileLocations As System.Data.Linq.Table(Of ProFileFileLocation)
        Get
            Return Me.GetTable(Of ProFileFileLocation)()
        End Get
    End Property

    Public ReadOnly Property XeroMappings As System.Data.Linq.Table(Of XeroMappings)
        Get
            Return Me.GetTable(Of XeroMappings)()
        End Get
    End Property

    Public ReadOnly Property NotificationSettings As System.Data.Linq.Table(Of NotificationSettings)
        Get
            Return Me.GetTable(Of NotificationSettings)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceNumberRanges As System.Data.Linq.Table(Of tblInvoiceNumberRanges)
        Get
            Return Me.GetTable(Of tblInvoiceNumberRanges)()
        End Get
    End Property

    ''' <summary>
    ''' With tracking on, every entity a query returns stays in the context's identity cache until
    ''' disposal. A long-lived context that reads large tables keeps all those rows in memory.
    ''' </summary>
    Public ReadOnly Property StaffAvailabilityTables As System.Data.Linq.Table(Of StaffAvailabilityTable)
        Get
            Return Me.GetTable(Of StaffAvailabilityTable)()
        End Get
    End Property

    Public ReadOnly Property StaffAvailabilityExceptionsTables As System.Data.Linq.Table(Of StaffAvailabilityExceptionsTable)
        Get
            Return Me.GetTable(Of StaffAvailabilityExceptionsTable)()
        End Get
    End Property

    Public ReadOnly Property tblContactUpdateQueues As System.Data.Linq.Table(Of tblContactUpdateQueue)
        Get
            Return Me.GetTable(Of tblContactUpdateQueue)()
        End Get
    End Property

    Public ReadOnly Property PortalQuestionnaires As System.Data.Linq.Table(Of PortalQuestionnaire)
        Get
            Return Me.GetTable(Of PortalQuestionnaire)()
        End Get
    End Property

    Public ReadOnly Property PortalQuestionnaireQuestions As System.Data.Linq.Table(Of PortalQuestionnaireQuestion)
        Get
            Return Me.GetTable(Of PortalQuestionnaireQuestion)()
        End Get
    End Property

    Public ReadOnly Property PortalQuestionnaireChoices As System.Data.Linq.Table(Of PortalQuestionnaireChoice)
        Get
            Return Me.GetTable(Of PortalQuestionnaireChoice)()
        End Get
    End Property

    Public ReadOnly Property tblAutoReminderIntervals As System.Data.Linq.Table(Of tblAutoReminderIntervals)
        Get
            Return Me.GetTable(Of tblAutoReminderIntervals)()
        End Get
    End Property

    ''' <summary>
    ''' A query that projects single columns or an anonymous type from this table returns untracked
    ''' values. Only whole entity objects take part in change tracking and SubmitChanges.
    ''' </summary>
    Public ReadOnly Property tblEmailLogs As System.Data.Linq.Table(Of tblEmailLog)
        Get
            Return Me.GetTable(Of tblEmailLog)()
        End Get
    End Property

    Public ReadOnly Property LinkedQuestionnaires As System.Data.Linq.Table(Of LinkedQuestionnaire)
        Get
            Return Me.GetTable(Of LinkedQuestionnaire)()
        End Get
    End Property

    Public ReadOnly Property CompanyGroups As System.Data.Linq.Table(Of CompanyGroup)
        Get
            Return Me.GetTable(Of CompanyGroup)()
        End Get
    End Property

    Public ReadOnly Property ESignTemplates As System.Data.Linq.Table(Of ESignTemplate)
        Get
            Return Me.GetTable(Of ESignTemplate)()
        End Get
    End Property

    Public ReadOnly Property ESignatureInfos As System.Data.Linq.Table(Of ESignatureInfo)
        Get
            Return Me.GetTable(Of ESignatureInfo)()
        End Get
    End Property

    Public ReadOnly Property tblBankInfos As System.Data.Linq.Table(Of tblBankInfo)
        Get
            Return Me.GetTable(Of tblBankInfo)()
        End Get
    End Property

    Public ReadOnly Property ESignatureFormLetters As System.Data.Linq.Table(Of ESignatureFormLetters)
        Get
            Return Me.GetTable(Of ESignatureFormLetters)()
        End Get
    End Property

    Public ReadOnly Property ESignatureSettings As System.Data.Linq.Table(Of ESignatureSettings)
        Get
            Return Me.GetTable(Of ESignatureSettings)()
        End Get
    End Property

    Public ReadOnly Property tblInvoiceLateCharges As System.Data.Linq.Table(Of tblInvoiceLateCharge)
        Get
            Return Me.GetTable(Of tblInvoiceLateCharge)()
        End Get
    End Property

    Public ReadOnly Property VOIPSettings As System.Data.Linq.Table(Of VOIPSettings)
        Get
            Return Me.GetTable(Of VOIPSettings)()
        End Get
    End Property


    ''' <summary>
    ''' Columns mapped as database-generated, such as identity keys, are read back into each
    ''' inserted object after SubmitChanges succeeds. A key read before that still holds its default
    ''' value.
    ''' </summary>
    Public ReadOnly Property tblAPXPayments As System.Data.Linq.Table(Of tblAPXPayment)
        Get
            Return Me.GetTable(Of tblAPXPayment)()
        End Get
    End Property

    Public ReadOnly Property tblPortalPaymentConflicts As System.Data.Linq.Table(Of tblPortalPaymentConflicts)
        Get
            Return Me.GetTable(Of tblPortalPaymentConflicts)()
        End Get
    End Property

    Public ReadOnly Property tblContactCreateQueues As System.Data.Linq.Table(Of tblContactCreateQueue)
        Get
            Return Me.GetTable(Of tblContactCreateQueue)()
        End Get
    End Property

    Public ReadOnly Property tblEmployeeDeptRelationships As System.Data.Linq.Table(Of tblEmployeeDeptRelationships)
        Get
            Return Me.GetTable(Of tblEmployeeDeptRelationships)()
        End Get
    End Property

    Public ReadOnly Property tblADMappings As System.Data.Linq.Table(Of tblADMapping)
        Get
            Return Me.GetTable(Of tblADMapping)()
        End Get
    End Property

    Public ReadOnly Property tblAPXRecurringPaymentSchedules As System.Data.Linq.Table(Of tblAPXRecurringPaymentSchedule)
        Get
            Return Me.GetTable(Of tblAPXRecurringPaymentSchedule)()
        End Get
    End Property

    Public ReadOnly Property tblAPXMerchantBankAccounts As System.Data.Linq.Table(Of tblAPXMerchantBankAccount)
        Get
            Return Me.GetTable(Of tblAPXMerchantBankAccount)()
        End Get
    End Property

    ''' <summary>
    ''' An entity created with New is saved only if it is passed to InsertOnSubmit or attached to an
    ''' association of an object this context already tracks. Otherwise SubmitChanges ignores it.
    ''' </summary>
    Public ReadOnly Property tblRetainerRequests As System.Data.Linq.Table(Of tblRetainerRequest)
        Get
            Return Me.GetTable(Of tblRetainerRequest)()
        End Get
    End Property

End Class
