' Loads rows of valTblStates into a list of State wrappers, saves or deletes them through the
' shared data context, and raises add, modify, delete and refresh notifications. Each constructor
' calls one Load overload, which stores a loader function and runs it at once to fill the list.
' Every run of a loader after the first calls RefreshDataContext before it queries. Save and
' Delete treat an item with StateID 0 as new. Abbreviate does not touch the list; it maps a state
' name to a two-letter code.
Imports OTSharedModel
''' <summary>
''' Keeps State items in a list backed by valTblStates. Each Load overload stores its query in
''' client, so a later reload repeats the same filter or order.
''' </summary>
Public Class StateManager
   Inherits IRefreshableList(Of State)

   Public Sub New()
       Load()
   End Sub

   Public Sub New(query As Func(Of PelriNorDataContext, IQueryable(Of valTblState)))
       Load(query)
   End Sub

   Public Sub New(orderBy As OrderStatesBy)
       Load(orderBy)
   End Sub

   Public Overloads Sub Load()
       client = Function()
                   If Not InitialLoad Then
                       RefreshDataContext()
                   End If
                   ' The flag is cleared after the check, and all three loaders share it, so only
                   ' the very first invocation skips RefreshDataContext.
                   InitialLoad = False
                   Dim _result = From x In db.valTblStates
                                 Select New State(x)
                   Return _result.ToList
               End Function
       ' Clear runs before the loader is invoked, so Load replaces the list contents rather than
       ' appending to them.
       Clear()
       AddRange(client.Invoke)
   End Sub
   Public Overloads Sub Load(query As Func(Of PelriNorDataContext, IQueryable(Of valTblState)))
       client = Function()
                   If Not InitialLoad Then
                       RefreshDataContext()
                   End If
                   InitialLoad = False
                   ' The caller's query gets the current db on every run, so a reload evaluates it
                   ' again. For example, Function(d) d.valTblStates.Where(Function(s)
                   ' s.StateName.StartsWith("N")) keeps only the names starting with N on each
                   ' reload.
                   Dim _result = From x In query(db)
                                 Select New State(x)
                   Return _result.ToList
               End Function
       Clear()
       AddRange(client.Invoke)
   End Sub

   Public Overloads Sub Load(orderBy As OrderStatesBy)
       client = Function()
                   If Not InitialLoad Then
                       RefreshDataContext()
                   End If
                   InitialLoad = False
                   Dim _result As List(Of LinqLayer.State) = Nothing
                   ' The lambda captures orderBy, so a reload through client keeps the same sort.
                   ' The sort is applied in the database query before each row is wrapped in a
                   ' State.
                   Select Case orderBy
                       Case OrderStatesBy.StateNameAscending
                           _result = (From x In db.valTblStates
                                      Order By x.StateName
                                     Select New State(x)).ToList
                       Case OrderStatesBy.StateNameDescending
                           _result = (From x In db.valTblStates
                                      Order By x.StateName Descending
                                     Select New State(x)).ToList
                       Case OrderStatesBy.StateProvinceAscending
                           _result = (From x In db.valTblStates
                                      Order By x.State_Province
                                 Select New State(x)).ToList
                       Case OrderStatesBy.StateProvinceDescending
                           _result = (From x In db.valTblStates
                                      Order By x.State_Province Descending
                                 Select New State(x)).ToList
                   End Select

                   Return _result
               End Function
       Clear()
       AddRange(client.Invoke)
   End Sub

   Public Overloads Overrides Function AddNew() As State
       ' The new State is only added to the list. Save later sees its StateID of 0 and queues its
       ' StateTable for insertion.
       Dim _result = New State()

       Add(_result)
       Return _result
   End Function
   Public Overloads Overrides Sub Save()
       ' Each item is saved on its own, so SubmitChanges runs once per item and each item raises
       ' its own Added or Modified event.
       For Each itm In Me
           Save(itm)
       Next
   End Sub

   Public Overloads Overrides Sub Save(c As State)
       ' This is read before SubmitChanges, so the choice between RaiseAdded and RaiseModified
       ' reflects the item as it was before the submit.
       Dim wasAdded As Boolean = (c.StateID = 0)
       If wasAdded Then
           db.valTblStates.InsertOnSubmit(c.StateTable)
       End If
       SubmitChanges(db)
       If wasAdded Then
           RaiseAdded(c)
       Else
           RaiseModified(c)
       End If
   End Sub
   Public Overloads Overrides Sub Delete(c As State)
       ' An item with StateID 0 was never stored, so it is only removed from the list. A stored
       ' item raises Deleted before the delete is submitted, while its row still exists.
       If Not c.StateID = 0 Then
           RaiseDeleted(c)
           db.valTblStates.DeleteOnSubmit(c.StateTable)
           SubmitChanges(db)
       End If
       Remove(c)
   End Sub

   Public Function Abbreviate(State As String) As String
       ' Matching ignores case through ToLower, so "New York" becomes "new york" and returns "NY".
       ' Any name not listed, including an abbreviation passed in, returns an empty string.
       Select Case State.ToLower
           Case "alabama"
               Return "AL"
           Case "alaska"
               Return "AK"
           Case "arizona"
               Return "AZ"
           Case "arkansas"
               Return "AR"
           Case "california"
               Return "CA"
           Case "colorado"
               Return "CO"
           Case "connecticut"
               Return "CT"
           Case "delaware"
               Return "DE"
           Case "district of columbia"
               Return "DC"
           Case "florida"
               Return "FL"
           Case "georgia"
               Return "GA"
           Case "hawaii"
               Return "HI"
           Case "idaho"
               Return "ID"
           Case "illinois"
               Return "IL"
           Case "indiana"
               Return "IN"
           Case "iowa"
               Return "IA"
           Case "kansas"
               Return "KS"
           Case "kentucky"
               Return "KY"
           Case "louisiana"
               Return "LA"
           Case "maine"
               Return "ME"
           Case "montana"
               Return "MT"
           Case "nebraska"
               Return "NE"
           Case "nevada"
               Return "NV"
           Case "new hampshire"
               Return "NH"
           Case "new jersey"
               Return "NJ"
           Case "new mexico"
               Return "NM"
           Case "new york"
               Return "NY"
           Case "north carolina"
               Return "NC"
           Case "north dakota"
               Return "ND"
           Case "ohio"
               Return "OH"
           Case "oklahoma"
               Return "OK"
           Case "oregon"
               Return "OR"
           Case "maryland"
               Return "MD"
           Case "massachusetts"
               Return "MA"
           Case "michigan"
               Return "MI"
           Case "minnesota"
               Return "MN"
           Case "mississippi"
               Return "MS"
           Case "missouri"
               Return "MO"
           Case "pennsylvania"
               Return "PA"
           Case "rhode island"
               Return "RI"
           Case "south carolina"
               Return "SC"
           Case "south dakota"
               Return "SD"
           Case "tennessee"
               Return "TN"
           Case "texas"
               Return "TX"
           Case "utah"
               Return "UT"
           Case "vermont"
               Return "VT"
           Case "virginia"
               Return "VA"
           Case "washington"
               Return "WA"
           Case "west virginia"
               Return "WV"
           Case "wisconsin"
               Return "WI"
           Case "wyoming"
               Return "WY"
           Case Else
               Return ""
       End Select
   End Function

   Public Overloads Sub Refresh(Optional Reload As Boolean = False)
       ' Unlike Load, this does not change client. It always orders by State_Province, whichever
       ' overload filled the list.
       Clear()
       If Reload Then
           ' KeepChanges keeps values edited in memory and takes database values for unchanged
           ' fields. Without Reload, rows are read from the context as it stands.
           db.Refresh(Data.Linq.RefreshMode.KeepChanges, db.valTblStates)
       End If
       For Each dbItm In (From x In db.valTblStates Order By x.State_Province)
           Dim ItmData = New State(dbItm)
           Add(ItmData)
       Next
       ' This is raised only after the list is filled again, and it passes the runtime type of
       ' this manager.
       RaiseListRefreshed(Me.GetType())
   End Sub

   Public Overloads Overrides Sub RefreshItem(itemID As Integer)
       Dim _state = Me.FirstOrDefault(itemID)
       ' An id that is not in the list is looked up in valTblStates and appended if found. An id
       ' found in neither place leaves the list unchanged.
       If _state Is Nothing Then
           Dim _table = db.valTblStates.FirstOrDefault(Function(x) x.StateID = itemID)
           If _table IsNot Nothing Then
               Add(New State(_table))
           End If
       Else
           RefreshItem(_state)
       End If

   End Sub

   Public Overloads Overrides Sub RefreshItem(itm As State)
       ' OverwriteCurrentValues replaces the row's in-memory values with the database values and
       ' discards unsaved edits to this item. The State object itself stays in the list.
       db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.StateTable)
   End Sub

End Class
