Imports PortalServiceModel

''' <summary>
''' Bundles a project with its first description record, its status options and two budget settings
''' read from the cache. Dispose releases the description manager it opens.
''' </summary>
public class ProjectInfo
    Implements IDisposable

    Private _p As Project
    Private _pd As ProjectDescription
    Private _typeOptions As ProjectStatusOptions
    Private _copyBudgetInfo As Boolean
    Private _BudgetRollOverOption As Integer
    ''' <summary>
    ''' Kept as a field so Dispose can release it after pd has been taken from it.
    ''' </summary>
    Private pdm As ProjectDescriptionManager
#Region "Properties"
    Public Property p() As Project
        Get
            Return _p
        End Get
        Set(ByVal Value As Project)
            _p = Value
        End Set
    End Property

    Public Property pd() As ProjectDescription
        Get
            Return _pd
        End Get
        Set(value As ProjectDescription)
            _pd = value
        End Set
    End Property

    Public Property typeOptions() As ProjectStatusOptions
        Get
            Return _typeOptions
        End Get
        Set(value As ProjectStatusOptions)
            _typeOptions = value
        End Set
    End Property

    Public Property copyBudgetInfo() As Boolean
        Get
            Return _copyBudgetInfo
        End Get
        Set(ByVal Value As Boolean)
            _copyBudgetInfo = Value
        End Set
    End Property
    Public Property BudgetRollOverOption() As Integer
        Get
            Return _BudgetRollOverOption
        End Get
        Set(ByVal Value As Integer)
            _BudgetRollOverOption = Value
        End Set
    End Property
#End Region

    Public Sub New(ByVal proj As Project)
        p = proj
        ' Reads p.DescriptionID, so proj must not be Nothing or construction fails here.
        pdm = New ProjectDescriptionManager(p.DescriptionID)
        ' pd stays Nothing when no description matches.
        If pdm.Count > 0 Then pd = pdm(0)
        typeOptions = New ProjectStatusOptions(p.DescriptionID)
        ' Both cache values are copied once at construction; later cache changes do not reach this
        ' instance.
        copyBudgetInfo = MyCompany.Cache.MyCompany2.CopyBudgetInfo
        BudgetRollOverOption = MyCompany.Cache.MyCompany2.BudgetRollOverOption
    End Sub

    ''' <summary>
    ''' Releases only the description manager; the project and options are left as they are.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        pdm.Dispose()
    End Sub
End class
