/* database_tuning_005: indexes for the lookups of calendar, calls, to-dos and the activity list. */
CREATE NONCLUSTERED INDEX [IX_tblSchedule_fldScheduleEmployeeID_fldScheduleDate] ON [dbo].[tblSchedule] ([fldScheduleEmployeeID] ASC, [fldScheduleDate] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblSchedule_fldScheduleContactID] ON [dbo].[tblSchedule] ([fldScheduleContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblSchedule_fldScheduleMultipleID] ON [dbo].[tblSchedule] ([fldScheduleMultipleID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblCalls_fldContactID] ON [dbo].[tblCalls] ([fldContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblToDos_fldToDoContactID] ON [dbo].[tblToDos] ([fldToDoContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblNotes_fldContactID] ON [dbo].[tblNotes] ([fldContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblCurrentEvents_fldEmployeeID_fldDone] ON [dbo].[tblCurrentEvents] ([fldEmployeeID] ASC, [fldDone] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblCurrentEvents_fldContactID] ON [dbo].[tblCurrentEvents] ([fldContactID] ASC)
GO
