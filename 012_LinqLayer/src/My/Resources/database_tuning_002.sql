/* database_tuning_002: indexes for the lookups of projects. */
CREATE NONCLUSTERED INDEX [IX_tblProject_fldProjectContactID] ON [dbo].[tblProject] ([fldProjectContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblProject_fldProjectDescriptionID] ON [dbo].[tblProject] ([fldProjectDescriptionID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblProjectStatusRelation_fldProjectID] ON [dbo].[tblProjectStatusRelation] ([fldProjectID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblProjectStatusRelation_fldProjectStatusID] ON [dbo].[tblProjectStatusRelation] ([fldProjectStatusID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblProjectNotes_fldProjectNoteProjectID] ON [dbo].[tblProjectNotes] ([fldProjectNoteProjectID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblProjectDescriptions_fldProjectID] ON [dbo].[tblProjectDescriptions] ([fldProjectID] ASC)
GO
