''' <summary>
''' Used in the Add New Document screen for setting projectfilter property of tblFiles object 
''' </summary>
Public Class DocumentProjectFilter
    Public Property ID As Integer
    Public Property ProjectDesc As String
    ''' <summary>
    ''' ProjectDescriptionID
    ''' </summary>
    Public Property DescID As Integer
    Public Property ProjectAlias As String
    ''' <summary>
    ''' The arguments map in order to ID, ProjectDesc, DescID and ProjectAlias, and there is no
    ''' parameterless constructor.
    ''' </summary>
    Sub New(ByVal i As Integer, ByVal d As String, ByVal dID As Integer, ByVal a As String)
        ID = i
        ProjectDesc = d
        DescID = dID
        ProjectAlias = a
    End Sub
End Class
