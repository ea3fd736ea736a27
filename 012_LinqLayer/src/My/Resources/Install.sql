/* Install: the database and index maintenance routines (DatabaseUpdate.InstallHollingren runs them once,
   when DatabaseIntegrityCheck does not exist yet). */
CREATE PROCEDURE [dbo].[DatabaseIntegrityCheck]
AS
DBCC CHECKDB WITH NO_INFOMSGS
GO
CREATE PROCEDURE [dbo].[IndexOptimize]
AS
EXEC sp_updatestats
GO
